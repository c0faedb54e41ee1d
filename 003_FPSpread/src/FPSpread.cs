/*
 * Declares the managed view of a COM spreadsheet control's type library: option enums whose
 * integer values pass to and from the control, and the dispatch event interface the control calls
 * back on. No managed logic runs here; each member only describes a shape for COM interop to
 * marshal. A client hooks _DSpreadEvents, the control raises each event through IDispatch by
 * DISPID, and the runtime routes the call to the method with that DispId, turning BSTR arguments
 * into strings and handing ref arguments back to the control once the handler returns. Enum
 * numbers and DISPIDs are the values actually exchanged, so they must stay exactly as declared.
 */
using Runtime = System.Runtime;

namespace FPSpread {
    /// <summary>
    /// TypeLibTypeAttribute value 16 is TypeLibTypeFlags.FHidden, which marks the type hidden in
    /// the type library; every enum in this namespace carries the same flag. Members are numbered
    /// explicitly because the control compares raw integers, so renaming a member is harmless but
    /// renumbering one changes what the control receives.
    /// </summary>
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum BackColorStyleConstants {
        
        /// <summary>
        /// Four styles numbered 0 to 3 with no gaps; any other integer cast to this type still
        /// compiles but matches none of the declared styles.
        /// </summary>
        BackColorStyleOverGrid = 0,
        
        BackColorStyleUnderGrid = 1,
        
        BackColorStyleOverHorzGridOnly = 2,
        
        BackColorStyleOverVertGridOnly = 3,
    }
    
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum DAutoSizeColsConstants {
        
        DAutoSizeColsNone = 0,
        
        DAutoSizeColsMax = 1,
        
        DAutoSizeColsBest = 2,
    }
    
    /// <summary>
    /// Nine actions numbered 0 through 8. EditEnterActionNone sits at 0, so a field of this type
    /// left at its default value reads as None.
    /// </summary>
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum EditEnterActionConstants {
        
        EditEnterActionNone = 0,
        
        EditEnterActionUp = 1,
        
        EditEnterActionDown = 2,
        
        EditEnterActionLeft = 3,
        
        EditEnterActionRight = 4,
        
        EditEnterActionNext = 5,
        
        EditEnterActionPrevious = 6,
        
        EditEnterActionSame = 7,
        
        EditEnterActionNextRow = 8,
    }
    
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum HeaderDisplayConstants {
        
        DispBlank = 0,
        
        DispNumbers = 1,
        
        DispLetters = 2,
    }
    
    /// <summary>
    /// Six modes, 0 to 5; default(OperationModeConstants) is OperationModeNormal because it holds
    /// 0.
    /// </summary>
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum OperationModeConstants {
        
        OperationModeNormal = 0,
        
        OperationModeRead = 1,
        
        OperationModeRow = 2,
        
        OperationModeSingle = 3,
        
        OperationModeMulti = 4,
        
        OperationModeExtended = 5,
    }
    
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum PositionConstants {
        
        /// <summary>
        /// The nine values run row by row across a 3 by 3 grid, so value = row * 3 + column with
        /// rows upper, center, bottom and columns left, center, right; for example,
        /// PositionCenterRight is row 1, column 2, giving 1 * 3 + 2 = 5.
        /// </summary>
        PositionUpperLeft = 0,
        
        PositionUpperCenter = 1,
        
        PositionUpperRight = 2,
        
        PositionCenterLeft = 3,
        
        PositionCenter = 4,
        
        PositionCenterRight = 5,
        
        PositionBottomLeft = 6,
        
        PositionBottomCenter = 7,
        
        PositionBottomRight = 8,
    }
    
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum ScrollBarsConstants {
        
        ScrollBarsNone = 0,
        
        ScrollBarsHorizontal = 1,
        
        ScrollBarsVertical = 2,
        
        /// <summary>
        /// Numerically 3 equals ScrollBarsHorizontal | ScrollBarsVertical (1 | 2), although the
        /// type has no Flags attribute.
        /// </summary>
        ScrollBarsBoth = 3,
    }
    
    [Runtime.InteropServices.TypeLibTypeAttribute((short)16)]
    public enum UnitTypeConstants {
        
        UnitTypeNormal = 0,
        
        UnitTypeVGABase = 1,
        
        UnitTypeTwips = 2,
    }
    
    /// <summary>
    /// ComImport with the GUID tells the runtime this interface is defined in COM rather than in
    /// managed code. TypeLibTypeAttribute 4096 is TypeLibTypeFlags.FDispatchable, and InterfaceType
    /// 2 is ComInterfaceType.InterfaceIsIDispatch, so calls arrive through IDispatch.Invoke keyed
    /// by DISPID, not through vtable slots; the order of the methods below therefore does not
    /// matter, but each DispId does.
    /// </summary>
    [Runtime.InteropServices.ComImportAttribute()]
    [Runtime.InteropServices.TypeLibTypeAttribute((short)4096)]
    [Runtime.InteropServices.InterfaceTypeAttribute((short)2)]
    [Runtime.InteropServices.GuidAttribute("C75C4FE3-848D-11CE-AF28-861BF46909CC")]
    public interface _DSpreadEvents {
        
        /// <summary>
        /// Every event method repeats this MethodImpl pair beside its DispId. PreserveSig keeps the
        /// declared signature as the unmanaged one instead of wrapping it around an HRESULT, and
        /// InternalCall marks that the body is not managed IL.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(1)]
        void Advance(bool AdvanceNext);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(2)]
        void BlockSelected(int BlockCol, int BlockRow, int BlockCol2, int BlockRow2);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(3)]
        void ButtonClicked(int Col, int Row, short ButtonDown);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(4)]
        void Change(int Col, int Row);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(5)]
        void Click(int Col, int Row);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(6)]
        void ColWidthChange(int Col1, int Col2);
        
        /// <summary>
        /// FunctionName arrives as a BSTR marshaled to a string. Status is passed by reference, so
        /// whatever the handler assigns is what the control reads after the call returns.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(7)]
        void CustomFunction([Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)] string FunctionName, short ParameterCnt, int Col, int Row, ref short Status);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(8)]
        void DataAddNew();
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(9)]
        void DataColConfig(int Col, [Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)] string DataField, short DataType);
        
        /// <summary>
        /// Cancel here is a ref short rather than a ref bool, so a handler must assign a short
        /// value to it.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(10)]
        void DataFill(int Col, int Row, short DataType, short fGetData, ref short Cancel);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(11)]
        void DblClick(int Col, int Row);
        
        /// <summary>
        /// The first four integers give the corners of the source block, (Col, Row) to (Col2,
        /// Row2), and the next four give the corners of the target block. Overwrite is input only;
        /// Action, DataOnly and Cancel are by reference and can be changed by the handler before
        /// the control continues.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(12)]
        void DragDropBlock(int Col, int Row, int Col2, int Row2, int NewCol, int NewRow, int NewCol2, int NewRow2, bool Overwrite, ref short Action, ref bool DataOnly, ref bool Cancel);
        
        /// <summary>
        /// hDC is declared under the OLE_HANDLE alias and marshaled as a 32-bit int; Left, Top,
        /// Right and Bottom give the bounding rectangle passed with it.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(13)]
        void DrawItem(int Col, int Row, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_HANDLE")] int hDC, int Left, int Top, int Right, int Bottom, int Style);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(14)]
        void EditError(int Col, int Row, short EditError);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(15)]
        void EditMode(int Col, int Row, short Mode, bool ChangeMade);
        
        /// <summary>
        /// RowIsLast is typed int, while LeaveRow passes RowWasLast as bool, so handlers for the
        /// two events must use different parameter types.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(16)]
        void EnterRow(int Row, int RowIsLast);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(17)]
        void LeaveCell(int Col, int Row, int NewCol, int NewRow, ref bool Cancel);
        
        /// <summary>
        /// Of the seven parameters only Cancel is by reference; the row flags and NewRow are inputs
        /// the handler cannot change.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(18)]
        void LeaveRow(int Row, bool RowWasLast, bool RowChanged, bool AllCellsHaveData, int NewRow, int NewRowIsLast, ref bool Cancel);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(19)]
        void PrintAbort(ref bool Abort);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(20)]
        void QueryAdvance(bool AdvanceNext, ref bool Cancel);
        
        /// <summary>
        /// RowsNeeded and Direction are inputs, while RowsLoaded, AtTop and AtBottom are by
        /// reference, letting the handler report back how many rows it supplied and whether either
        /// end has been reached.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(21)]
        void QueryData(int Row, int RowsNeeded, ref int RowsLoaded, short Direction, ref bool AtTop, ref bool AtBottom);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(22)]
        void RightClick(short ClickType, int Col, int Row, int MouseX, int MouseY);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(23)]
        void RowHeightChange(int Row1, int Row2);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(24)]
        void SelChange(int BlockCol, int BlockRow, int BlockCol2, int BlockRow2, int CurCol, int CurRow);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(25)]
        void TopLeftChange(int OldLeft, int OldTop, int NewLeft, int NewTop);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(26)]
        void UserFormulaEntered(int Col, int Row);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(27)]
        void VirtualClearData(int Row, int RowsBeingCleared);
        
        /// <summary>
        /// Text is marshaled from a BSTR; Processed is by reference so the handler can report its
        /// result back to the control.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(28)]
        void PrintMsgBox([Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)] string Text, int PrintID, bool OpenMsgBox, ref bool Processed);
        
        /// <summary>
        /// DISPIDs -602 to -607 are the standard OLE stock-event IDs for KeyDown, KeyPress, KeyUp,
        /// MouseDown, MouseMove and MouseUp, so containers can treat these as stock events, whereas
        /// the control's own events use positive IDs 1 to 28. KeyCode is by reference, so the
        /// handler can replace the key code the control then sees.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-602)]
        void KeyDown(ref short KeyCode, short Shift);
        
        /// <summary>
        /// KeyAscii is a ref short, so a value the handler assigns replaces the character the
        /// control receives.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-603)]
        void KeyPress(ref short KeyAscii);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-604)]
        void KeyUp(ref short KeyCode, short Shift);
        
        /// <summary>
        /// x and y are declared under the OLE_XPOS_PIXELS and OLE_YPOS_PIXELS aliases, so they are
        /// pixel coordinates carried as 32-bit ints; Button and Shift arrive as shorts.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-605)]
        void MouseDown(short Button, short Shift, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_XPOS_PIXELS")] int x, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_YPOS_PIXELS")] int y);
        
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-606)]
        void MouseMove(short Button, short Shift, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_XPOS_PIXELS")] int x, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_YPOS_PIXELS")] int y);
        
        /// <summary>
        /// Same parameter shape as MouseDown and MouseMove, differing only in DispId -607, so one
        /// handler signature fits all three mouse events.
        /// </summary>
        [Runtime.CompilerServices.MethodImplAttribute((Runtime.CompilerServices.MethodImplOptions.PreserveSig | Runtime.CompilerServices.MethodImplOptions.InternalCall))]
        [Runtime.InteropServices.DispIdAttribute(-607)]
        void MouseUp(short Button, short Shift, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_XPOS_PIXELS")] int x, [Runtime.InteropServices.ComAliasNameAttribute("StdType.OLE_YPOS_PIXELS")] int y);
    }
}
