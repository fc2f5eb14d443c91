namespace prileno.vRDCommonLib.Controls
{
    /// <summary>
    /// Tells the dialog whether the entered credentials can be saved.
    /// </summary>
    public delegate void CredentialsControlCanOK(bool bCanOK);

    /// <summary>
    /// A form showing credentials that can be made public.
    /// </summary>
    public interface ICredentialsForm
    {
        void MakePublic();
    }
}
