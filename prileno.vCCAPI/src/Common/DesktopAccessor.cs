/*
 * Keeps one shared IDesktop reference that any code can read through a static property.
 */
namespace prileno.vCCAPI.Common
{
    /// <summary>
    /// Accessor for the IDesktop interface.
    /// </summary>
    public static class DesktopAccessor
    {
        private static IDesktop m_Desktop;

        #region public property

        public static IDesktop DesktopInterface
        {
            get
            {
                return DesktopAccessor.m_Desktop;
            }
            set
            {
                // First non-null assignment wins; later sets are ignored, and setting null while
                // empty changes nothing.
                if (DesktopAccessor.m_Desktop == null)
                    DesktopAccessor.m_Desktop = value;
            }
        }
        #endregion
    }
}
