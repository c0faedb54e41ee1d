namespace com.quavanex.catjwsinfra.transport.soap
{
/// <summary>
/// One method invocation: the WSDL method and its arguments in declaration order, as carried in a
/// request body.
/// </summary>
public class Call
{
    private com.quavanex.catjwsinfra.catjwsitools.model.IMethod _method;
    private object[] _params;

    // Constructors.
    public Call(com.quavanex.catjwsinfra.catjwsitools.model.IMethod iMethod, object[] iParams)
    {
        _method = iMethod;
        _params = iParams;
    }

    // Public methods.
    /** @exclude This member is not intended for public use. */
    public virtual com.quavanex.catjwsinfra.catjwsitools.model.IMethod getMethod()
    {
        return _method;
    }

    /** @exclude This member is not intended for public use. */
    public virtual object[] getParams()
    {
        return _params;
    }
}
}
