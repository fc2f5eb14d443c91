namespace prileno.vRDCommonLib.Dialogs
{
    /// <summary>
    /// The list of organizational units a directory synchronisation leaves out: the dialog of the
    /// directory synchronisation plug-in.
    /// </summary>
    public class SynchADExcludesDialog : PlugInSync.Dialogs.SynchADExcludesDialog
    {
    }
}
