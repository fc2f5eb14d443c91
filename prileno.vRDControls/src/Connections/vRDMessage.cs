using System;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// A message shown in the messages window.
    /// </summary>
    public class vRDMessage
    {
        public DateTime Date = DateTime.Now;
        public string Text = string.Empty;
    }
}
