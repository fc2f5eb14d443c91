/*
 * Holds the settings for starting an external application item: file, working directory and
 * arguments, plus flags and wait times read by the code that starts it.
 */
namespace CloudAdminCommon.DataObjects
{
    /// <summary>
    /// Properties of an external application item.
    /// </summary>
    public class ExtAppProperties
    {
        public string Filename = string.Empty;
        public string WorkingDir = string.Empty;
        public string Arguments = string.Empty;
        public bool WaitForExit;
        public bool TryToIntegrate;
        public bool StartAsShellProcess;
        public int MaxWaitTimeExit;
        public int MinWaitTimeIntegrate;
        public int MaxWaitTimeIntegrate;
    }
}
