namespace prileno.vRDControls.TabPages
{
    /// <summary>
    /// What the desktop calls in this module by name: the web links of the console and the state
    /// of video recording.
    /// </summary>
    public class PublicCaller
    {
        public void CallWeblinkFromConsole(string url, string displayName)
        {
            MenuHandler.CallWeblinkFromConsoleStatic(url, displayName);
        }

        /// <summary>
        /// The module records no video, so it neither records nor renders one.
        /// </summary>
        public bool IsRecordingVideo()
        {
            return false;
        }

        public bool IsRenderingVideo()
        {
            return false;
        }
    }
}
