/*
 * Declares the event side of the control: one delegate per event, plus the source dispinterface
 * whose methods the COM object calls on a connected sink. Each of the twelve delegates has the
 * same parameters as the interface method of the same event, so a handler written against a
 * delegate matches the dispatch call. ComVisible(false) keeps the delegates out of what COM sees.
 * Parameters passed by ref are in/out, so a value a handler assigns goes back to the COM caller
 * when the handler returns.
 */
namespace AddFlow3Lib
{
    using System;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_ClickEventHandler();

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_DblClickEventHandler();

    /// <summary>
    /// Description and CancelDisplay are the only by-ref parameters here. Number, Scode, Source,
    /// HelpFile and HelpContext reach the handler as copies that cannot be passed back.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAddFlowEvents_ErrorEventHandler([In] short Number, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Description, [In] int Scode, [In, MarshalAs(UnmanagedType.BStr)] string Source, [In, MarshalAs(UnmanagedType.BStr)] string HelpFile, [In] int HelpContext, [In, Out] ref bool CancelDisplay);

    /// <summary>
    /// KeyCode is by ref while Shift is by value, so a handler can hand back a different key code
    /// but cannot change the modifier value.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAddFlowEvents_KeyDownEventHandler([In, Out] ref short KeyCode, [In] short Shift);

    /// <summary>
    /// KeyAscii is the only parameter, and it is in/out, so a value assigned to it in the handler
    /// is returned to the caller.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAddFlowEvents_KeyPressEventHandler([In, Out] ref short KeyAscii);

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_KeyUpEventHandler([In, Out] ref short KeyCode, [In] short Shift);

    /// <summary>
    /// x and y carry the stdole pixel-position aliases and arrive as whole int values. The hit-test
    /// methods on _DAddFlow take floats instead.
    /// </summary>
    [ComVisible(false)]
    public delegate void _DAddFlowEvents_MouseDownEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_MouseMoveEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_MouseUpEventHandler([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_ScrollEventHandler();

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_afGotFocusEventHandler();

    [ComVisible(false)]
    public delegate void _DAddFlowEvents_afLostFocusEventHandler();

    /// <summary>
    /// The COM object raises events by calling Invoke on this dispatch-only interface with these
    /// DispIds, so each id must match the control's event ids. The ids from -600 to -608 are the
    /// standard OLE stock ids for the click, key, mouse and error events.
    /// </summary>
    [Guid("A30CEB64-D0FA-11D2-BEDB-873D52052A5F"), ComImport, TypeLibType((short) 0x1000), InterfaceType((short) 2)]
    public interface _DAddFlowEvents
    {
        [DispId(-600), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void Click();
        [DispId(-601), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void DblClick();
        [DispId(-605), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void MouseDown([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [DispId(-606), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void MouseMove([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-607)]
        void MouseUp([In] short Button, [In] short Shift, [In, ComAliasName("stdole.OLE_XPOS_PIXELS")] int x, [In, ComAliasName("stdole.OLE_YPOS_PIXELS")] int y);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-602), PreserveSig]
        void KeyDown([In, Out] ref short KeyCode, [In] short Shift);
        [DispId(-603), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void KeyPress([In, Out] ref short KeyAscii);
        [DispId(-604), PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void KeyUp([In, Out] ref short KeyCode, [In] short Shift);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-608), PreserveSig]
        void Error([In] short Number, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Description, [In] int Scode, [In, MarshalAs(UnmanagedType.BStr)] string Source, [In, MarshalAs(UnmanagedType.BStr)] string HelpFile, [In] int HelpContext, [In, Out] ref bool CancelDisplay);
        /// <summary>
        /// Scroll and the two focus events use small positive ids, 1 to 3, which belong to the
        /// control itself and lie outside the stock range.
        /// </summary>
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void Scroll();
        [PreserveSig, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void afLostFocus();
        [DispId(3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), PreserveSig]
        void afGotFocus();
    }
}
