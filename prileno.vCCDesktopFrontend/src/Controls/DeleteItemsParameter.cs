/*
 * Bundles the items to delete with their untyped delete options into one object, so both can be
 * handed along together; it holds no logic and checks nothing.
 */
using System.Collections.Generic;

using prileno.vCCAPI;

namespace prileno.vCCDesktopFrontend.Controls
{
    internal class DeleteItemsParameter
    {
        //-------------------------------------------------------------------------------------
       #region Properties

        //---------------------------------------------------------------------
        private List<ITreeNodeItem> m_DeleteList = null;
        /// <summary>
        /// Null until assigned; the setter keeps the caller's list reference, so later changes to
        /// that list show here.
        /// </summary>
        public List<ITreeNodeItem> DeleteList
        {
            set
            {
                m_DeleteList = value;
            }
            get
            {
                return m_DeleteList;
            }
        }
        //---------------------------------------------------------------------
        private System.Collections.Hashtable m_DeleteOptions;
        /// <summary>
        /// Also null until set, and its keys and values are untyped objects, so readers must cast
        /// them.
        /// </summary>
        public System.Collections.Hashtable DeleteOptions
        {
            set
            {
                m_DeleteOptions = value;
            }
            get
            {
                return m_DeleteOptions;
            }
        }
        #endregion
    }
}
