namespace INVmat2SEMat
{
    /// <summary>
    /// Outcome of each step of the migration; ShowErrorMessages prints the message of each.
    /// </summary>
    public enum ErrorCode
    {
        Success,
        Exception,
        InvalidArg,
        InvAppLoadFail,
        INVLibLoadFail,
        SELibWriteFail,
        SELibCreateFail,
        SEAppLoadFail,
        InvProcExists,
        SEProcExists,
        SEMatFilePresent,
        BothprocExists
    }
}
