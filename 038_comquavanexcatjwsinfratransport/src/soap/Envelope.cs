namespace com.quavanex.catjwsinfra.transport.soap
{
/// <summary>
/// A SOAP envelope; the constructor always creates an empty header and body, so neither getter
/// returns null.
/// </summary>
public class Envelope
{
    private Header _header;
    private Body _body;

    // Constructors.
    public Envelope()
    {
        _header = new Header();
        _body = new Body();
    }

    // Public methods.

    /** @exclude This member is not intended for public use. */
    public virtual Body getBody()
    {
        return _body;
    }

    /** @exclude This member is not intended for public use. */
    public virtual Header getHeader()
    {
        return _header;
    }
}
}
