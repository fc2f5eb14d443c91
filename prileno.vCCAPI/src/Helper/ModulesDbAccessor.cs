/*
 * Keeps one shared IModulesDbHelper reference, readable from anywhere through a static property.
 */
namespace prileno.vCCAPI.Helper
{
    /// <summary>
    /// Accessor for the Modules DB interface.
    /// </summary>
    public static class ModulesDbAccessor
    {
        /// <summary>
        /// Null until assigned, so the getter returns null to any caller before setup.
        /// </summary>
        private static IModulesDbHelper m_ModulesDb;

        #region public property

        public static IModulesDbHelper ModulesDb
        {
            get
            {
                return ModulesDbAccessor.m_ModulesDb;
            }
            set
            {
                // Once a value is held, further assignments are ignored silently, even different
                // instances.
                if (ModulesDbAccessor.m_ModulesDb == null)
                    ModulesDbAccessor.m_ModulesDb = value;
            }
        }
        #endregion
    }
}
