/*
 * Marks a tree node with a name and a tab page type, and tracks whether its content is loaded and
 * an optional parameter. Name and type are fixed by the constructor and have no setters. Loaded
 * and Parameter can change later.
 */
using System;

namespace prileno.vCCCommonLib.Factory
{
	[Serializable]
	public class TreeNodeItemAttribute
	{
		private string m_Name;
		public string Name
		{
			get { return m_Name; }
		}

		private vCCAPI.TabPage.TabPageTypes m_TabPageType;
		public vCCAPI.TabPage.TabPageTypes TabPageType
		{
			get { return m_TabPageType; }
		}

		private bool m_Loaded;
		public bool Loaded
		{
			get { return m_Loaded; }
			set { m_Loaded = value; }
		}

		private object m_Parameter;
		public object Parameter
		{
			get { return m_Parameter; }
			set { m_Parameter = value; }
		}

		public TreeNodeItemAttribute(string name, vCCAPI.TabPage.TabPageTypes tabPageType)
		{
			m_Name = name;
			m_TabPageType = tabPageType;
		}

		/// <summary>
		/// Two attributes are equal when their names match, even if their TabPageType, Loaded flag
		/// or Parameter differ.
		/// </summary>
		public override bool Equals(object obj)
		{
			if (!typeof(TreeNodeItemAttribute).IsInstanceOfType(obj))
				return false;
			if (((TreeNodeItemAttribute)obj).Name == this.Name)
				return true;
			return false;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
