/*
 * Declares the managed view of the control's main COM dispatch interface, covering refresh,
 * selection, change flags, file load and save, image export, hit testing, the clipboard and the
 * about box. InterfaceType 2 marks it as dispatch-only, so each call goes through
 * IDispatch::Invoke using the DispId on the method rather than a vtable slot. The ids must
 * therefore stay matched to the COM side, while the order of the members here does not matter. No
 * method has a managed body, and the runtime forwards every call to the COM object.
 */
namespace AddFlow3Lib
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport with this Guid ties the interface to an existing COM interface identity. Changing
    /// the Guid or the InterfaceType value stops the cast from the COM object to this interface
    /// from working.
    /// </summary>
    [ComImport, TypeLibType((short) 4112), Guid("A30CEB63-D0FA-11D2-BEDB-873D52052A5F"), InterfaceType((short) 2)]
    public interface _DAddFlow
    {
        /// <summary>
        /// Refresh, DoClick and AboutBox use negative DispIds from the standard OLE stock range
        /// rather than ids of the control's own. Generic OLE containers can reach these methods by
        /// those well-known ids.
        /// </summary>
        [DispId(-550), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void Refresh();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x43)]
        void SelectAll();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x44)]
        bool IsChanged();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x45), PreserveSig]
        void SetChangedFlag([In] bool Changed);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-551)]
        void DoClick();
        /// <summary>
        /// The two enum arguments cross as their underlying integer values, and the path is
        /// converted to a BSTR for the call.
        /// </summary>
        [DispId(70), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void SaveImage([In] SaveImageMediumConstants tymed, [In] SaveImageFormatConstants format, [In, MarshalAs(UnmanagedType.BStr)] string file);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x47)]
        bool IsSelChanged();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x48)]
        void SetSelChangedFlag([In] bool SelChanged);
        /// <summary>
        /// Results come back through the two in/out shorts, not a return value. For example, with
        /// short major = 0, minor = 0, a call to GetVersion(ref major, ref minor) leaves in those
        /// variables whatever the COM object wrote.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x49)]
        void GetVersion([In, Out] ref short major, [In, Out] ref short minor);
        [DispId(0x4a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void DeleteSel();
        [DispId(0x4b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void DeleteMarked();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x4c)]
        void SaveFile([In, MarshalAs(UnmanagedType.BStr)] string file);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x4d)]
        void LoadFile([In, MarshalAs(UnmanagedType.BStr)] string file);
        /// <summary>
        /// The node comes back as a COM interface pointer. The coordinates are floats, unlike the
        /// int pixel positions in the mouse events, and this declaration does no unit conversion
        /// between the two.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig, DispId(0x4e)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afNode GetNodeAtPoint([In] float x, [In] float y);
        [DispId(0x4f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        [return: MarshalAs(UnmanagedType.Interface)]
        afLink GetLinkAtPoint([In] float x, [In] float y);
        /// <summary>
        /// The result is the stdole StdPicture COM type, so the caller receives a COM object
        /// reference and not a managed image.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(80), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        stdole.StdPicture ExportPicture([In] ItemSetConstants ItemSet, [In] bool IncludeBackColor, [In] bool IncludeBackPic);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x51), PreserveSig]
        void DisplayPropertyPage([In] short param);
        /// <summary>
        /// ItemSet crosses as the integer value of the enum, and the COM object chooses the items
        /// from that value.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x52)]
        void Copy([In] ItemSetConstants ItemSet);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x53)]
        void Paste([In] bool SelectPastedItems);
        [DispId(0x54), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        bool CanPaste();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-552), PreserveSig]
        void AboutBox();
    }
}
