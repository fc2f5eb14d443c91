/*
 * Keeps one shared IChangeLogHelper reference, readable from anywhere through a static property.
 */
namespace prileno.vCCAPI.Helper
{
    /// <summary>
    /// Accessor for the Change Log interface.
    /// </summary>
    public static class ChangeLogAccessor
    {
        /// <summary>
        /// Stays null until first set, so readers called earlier get null back.
        /// </summary>
        private static IChangeLogHelper m_ChangeLog;

        #region public property

        public static IChangeLogHelper ChangeLog
        {
            get
            {
                return ChangeLogAccessor.m_ChangeLog;
            }
            set
            {
                // Only the first non-null value is stored; later assignments are dropped without
                // error.
                if (ChangeLogAccessor.m_ChangeLog == null)
                    ChangeLogAccessor.m_ChangeLog = value;
            }
        }
        #endregion
    }
}
