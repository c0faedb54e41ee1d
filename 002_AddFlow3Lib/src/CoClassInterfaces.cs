// The coclass interfaces of the AddFlow 3 interop assembly that the classes of this part implement
// but no file of the fragment declares (shape as tlbimp writes them: the default interface plus the
// event interface, GUID of the default interface).
namespace AddFlow3Lib
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("A30CEB63-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(AddFlowClass))]
    public interface AddFlow : _DAddFlow, _DAddFlowEvents_Event
    {
    }

    /// <summary>
    /// Event interface of the control; the fragment's AddFlowClass declares none of its events, so
    /// it stays empty here.
    /// </summary>
    [ComVisible(false)]
    public interface _DAddFlowEvents_Event
    {
    }

    [ComImport, Guid("A30CEB77-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(afNodeClass))]
    public interface afNode : INode
    {
    }

    [ComImport, Guid("A30CEB7A-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(afLinkClass))]
    public interface afLink : ILink
    {
    }

    /// <summary>
    /// Neither its class nor its default interface is in the fragment; ILinkPoints.Add returns it.
    /// </summary>
    public interface afLinkPoint
    {
    }

    [ComImport, Guid("A30CEB86-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(afLinkPointsClass))]
    public interface afLinkPoints : ILinkPoints
    {
    }

    [ComImport, Guid("A30CEB83-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(afLinksClass))]
    public interface afLinks : ILinks
    {
    }

    [ComImport, Guid("A30CEB80-D0FA-11D2-BEDB-873D52052A5F"), CoClass(typeof(afNodesClass))]
    public interface afNodes : INodes
    {
    }

    [ComImport, Guid("DCEA6180-FC8A-11D2-BEDB-D45037F0584F"), CoClass(typeof(afSelLinksClass))]
    public interface afSelLinks : ISelLinks
    {
    }

    [ComImport, Guid("8BB18200-FC38-11D2-BEDB-F87C32475FF1"), CoClass(typeof(afSelNodesClass))]
    public interface afSelNodes : ISelNodes
    {
    }
}
