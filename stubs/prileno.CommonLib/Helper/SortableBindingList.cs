// Stand-in for the maker's shared library prileno.CommonLib (binding list that grids can sort); written from the callers in this program.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace prileno.CommonLib.Helper
{
    /// <summary>
    /// A BindingList on the given list whose items a bound grid sorts by clicking a column
    /// header; sorting reorders the list itself.
    /// </summary>
    public class SortableBindingList<T> : BindingList<T>
    {
        private PropertyDescriptor m_SortProperty;
        private ListSortDirection m_SortDirection;
        private bool m_IsSorted;

        public SortableBindingList(IList<T> list)
            : base(list)
        {
        }

        protected override bool SupportsSortingCore
        {
            get { return true; }
        }

        protected override bool IsSortedCore
        {
            get { return m_IsSorted; }
        }

        protected override PropertyDescriptor SortPropertyCore
        {
            get { return m_SortProperty; }
        }

        protected override ListSortDirection SortDirectionCore
        {
            get { return m_SortDirection; }
        }

        protected override void ApplySortCore(PropertyDescriptor prop, ListSortDirection direction)
        {
            Func<T, object> key = item => prop.GetValue(item);
            List<T> sorted = direction == ListSortDirection.Ascending
                ? Items.OrderBy(key, Comparer<object>.Create(CompareValues)).ToList()
                : Items.OrderByDescending(key, Comparer<object>.Create(CompareValues)).ToList();
            Items.Clear();
            foreach (T item in sorted)
            {
                Items.Add(item);
            }
            m_SortProperty = prop;
            m_SortDirection = direction;
            m_IsSorted = true;
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
        }

        protected override void RemoveSortCore()
        {
            m_IsSorted = false;
            m_SortProperty = null;
        }

        private static int CompareValues(object first, object second)
        {
            if (first == null || second == null)
            {
                return first == null ? (second == null ? 0 : -1) : 1;
            }
            IComparable comparable = first as IComparable;
            return comparable != null ? comparable.CompareTo(second) : string.Compare(first.ToString(), second.ToString(), StringComparison.CurrentCulture);
        }
    }
}
