namespace com.quavanex.catjwsinfra.transport.soap
{
/// <summary>
/// Holds the body entries of an envelope: a Call on requests, a Response or Fault on responses.
/// </summary>
public class Body
{
    private java.util.List _entries;

    // Constructors.
    public Body()
    {
        _entries = new java.util.ArrayList();
    }

    /** @exclude This member is not intended for public use. */
    public virtual java.util.List getEntries()
    {
        return _entries;
    }
}
}
