namespace prileno.vCCAPI.NewDialog
{
    /// <summary>
    /// Validates the data of a new item.
    /// </summary>
    /// <param name="data">the data to validate</param>
    /// <param name="showWarningMessage">shows a message if the data is not valid</param>
    /// <param name="showCancelButton">lets the user cancel the validation</param>
    /// <returns>the result of the validation</returns>
    public delegate ValidateResults ValidateNewDataDelegate(NewDialogData data, bool showWarningMessage, bool showCancelButton);

    /// <summary>
    /// Results of the validation of a new item or of a new item text.
    /// </summary>
    public enum ValidateResults
    {
        OK = 0,
        Ok = OK,
        VALIDATE_OK = OK,
        Valid = OK,
        CheckOkay = OK,
        Correct = OK,
        DataOk = OK,
        NoError = OK,

        // the user pressed cancel in the message
        CanceledByUser = 1,
        NoCheck = CanceledByUser,

        AlreadyExists = 2,
        ForbiddenCharacter = 3,
        InvalidLength_TooShort = 4,
        InvalidLength_TooLong = 5,
        RequiredCharacterMissing = 6,
        VALIDATE_INVALID = 7,
    }
}
