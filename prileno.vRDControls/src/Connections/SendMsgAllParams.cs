using System.Collections;

namespace prileno.vRDCommonLib
{
    /// <summary>
    /// What a log-off or message to all sessions carries through the session refresh: whether a
    /// message is sent, and the text of each connection id.
    /// </summary>
    public class SendMsgAllParams
    {
        public bool SendMsg;
        public Hashtable ConnTexts;

        public SendMsgAllParams(bool sendMsg, Hashtable connTexts)
        {
            SendMsg = sendMsg;
            ConnTexts = connTexts;
        }
    }
}
