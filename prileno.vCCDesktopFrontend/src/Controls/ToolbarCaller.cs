/*
 * Wraps a toolbar-customizing delegate supplied at construction and forwards each call to it with
 * unchanged arguments.
 */
namespace prileno.vCCDesktopFrontend.Controls
{
    public class ToolbarCaller
    {
        private CustomizeToolbar m_CustomizeToolbar;
        public ToolbarCaller(CustomizeToolbar select)
        {
            m_CustomizeToolbar = select;
        }
        public void CustomizeToolbar(ToolbarItems item, bool enable, object extraTag)
        {
            // Throws NullReferenceException if the constructor was given null.
            m_CustomizeToolbar(item, enable, extraTag);
        }

    }
}
