namespace com.quavanex.catjwsinfra.transport.soap
{
/// @exclude This class is not intended for public use.

public class Fault
{
    /// <summary>
    /// The code is one of the SOAP fault code names; the server passes Receiver when the service
    /// fails and Sender when the request cannot be parsed.
    /// </summary>
    private CATServiceException _exception;
    private string _code;
    private static java.util.Set _codeValues = codeValues();

    /// <summary> The SOAP fault codes (Constants.ELEM_FAULT_CODE_*). </summary>
    private static java.util.Set codeValues()
    {
        java.util.Set codes = new java.util.HashSet();
        codes.add(Constants.ELEM_FAULT_CODE_VERSION_MISMATCH);
        codes.add(Constants.ELEM_FAULT_CODE_MUST_UNDERSTAND);
        codes.add(Constants.ELEM_FAULT_CODE_DATA_ENCODING_UNKNOWN);
        codes.add(Constants.ELEM_FAULT_CODE_SENDER);
        codes.add(Constants.ELEM_FAULT_CODE_RECEIVER);
        return codes;
    }

    /// <summary>
    /// Leaves exception and code null.
    /// </summary>
    public Fault()
    {
    }

    // Constructors.
    public Fault(CATServiceException exception, string code)
    {
        _exception = exception;
        _code = code;
    }

    // Public methods.
    /** @exclude This member is not intended for public use. */
    public virtual CATServiceException getException()
    {
        return _exception;
    }

    /** @exclude This member is not intended for public use. */
    public virtual string getCode()
    {
        return _code;
    }

    /** @exclude This member is not intended for public use. */
    public virtual bool isValidCode(string code)
    {
        // Nothing shown fills this set, so this call depends on it being initialized elsewhere
        // before use.
        return _codeValues.contains(code);
    }
}
}
