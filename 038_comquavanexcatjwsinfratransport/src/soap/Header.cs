namespace com.quavanex.catjwsinfra.transport.soap
{
/// <summary>
/// Holds header entries of an envelope; always starts empty.
/// </summary>
public class Header
{
    private java.util.List _entries;

    // Constructors.
    public Header()
    {
        _entries = new java.util.ArrayList();
    }

    // Public methods.

    /** @exclude This member is not intended for public use. */
    public virtual java.util.List getEntries()
    {
        return _entries;
    }
}
}
