#pragma warning disable 1591

namespace AddFlow3Lib
{
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <CodeGenerationSummary>
    /// <para>Class AddFlowClass</para>
    /// <para>Generated from .NET COM Coclass: AddFlow</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB65-D0FA-11D2-BEDB-873D52052A5F")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FLicensed | TypeLibTypeFlags.FControl)]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("AddFlow3Lib._DAddFlowEvents\0\0")]
    public class AddFlowClass : _DAddFlow, AddFlow, _DAddFlowEvents_Event
    {
        /// <summary>
        /// The class has no managed body: ComImport plus extern InternalCall members make the
        /// runtime forward each call to the COM object, and ComSourceInterfaces names the event
        /// source as a double-null-terminated list. FLicensed means the control may demand a
        /// license when it is created. Negative DispIds such as -550 here, -551 for DoClick and
        /// -552 for AboutBox lie in the range OLE Automation reserves for standard members, while
        /// the control's own methods use 67 to 84.
        /// </summary>
        [DispId(-550)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Refresh();

        [DispId(67)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SelectAll();

        /// <summary>
        /// Reads a changed flag kept inside the control, and SetChangedFlag below writes that same
        /// flag, so one caller can clear what another later tests.
        /// </summary>
        [DispId(68)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool IsChanged();

        /// <summary>
        /// Only sets the flag and saves nothing, so after clearing it IsChanged returns false until
        /// the control sets it again.
        /// </summary>
        [DispId(69)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetChangedFlag(bool Changed);

        [DispId(-551)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DoClick();

        /// <summary>
        /// The medium and format travel as the integer values of SaveImageMediumConstants and
        /// SaveImageFormatConstants, and the path is marshaled as a BSTR.
        /// </summary>
        [DispId(70)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SaveImage(AddFlow3Lib.SaveImageMediumConstants tymed, AddFlow3Lib.SaveImageFormatConstants format, [MarshalAs(UnmanagedType.BStr)] string file);

        /// <summary>
        /// Works like IsChanged, but for a separate selection-changed flag that SetSelChangedFlag
        /// writes.
        /// </summary>
        [DispId(71)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool IsSelChanged();

        [DispId(72)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SetSelChangedFlag(bool SelChanged);

        /// <summary>
        /// Both numbers come back through the ref parameters and nothing is returned, so C#
        /// requires the caller to initialize the two shorts before the call.
        /// </summary>
        [DispId(73)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void GetVersion(ref short major, ref short minor);

        /// <summary>
        /// DeleteSel and DeleteMarked act on the same two groups that ItemSetConstants names as
        /// afSelectedItems and afMarkedItems.
        /// </summary>
        [DispId(74)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DeleteSel();

        [DispId(75)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DeleteMarked();

        /// <summary>
        /// SaveFile and LoadFile take only a path marshaled as a BSTR, and reading and writing of
        /// the format is left to the native control.
        /// </summary>
        [DispId(76)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void SaveFile([MarshalAs(UnmanagedType.BStr)] string file);

        [DispId(77)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void LoadFile([MarshalAs(UnmanagedType.BStr)] string file);

        /// <summary>
        /// The coordinates go through unchanged as floats, and the result is marshaled back as a
        /// COM interface pointer wrapped as afNode.
        /// </summary>
        [DispId(78)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afNode GetNodeAtPoint(float x, float y);

        [DispId(79)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern afLink GetLinkAtPoint(float x, float y);

        /// <summary>
        /// Returns a stdole.StdPicture. ItemSet chooses all, selected or marked items, and the two
        /// flags say whether the background color and background picture are drawn into it.
        /// </summary>
        [DispId(80)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern stdole.StdPicture ExportPicture(AddFlow3Lib.ItemSetConstants ItemSet, bool IncludeBackColor, bool IncludeBackPic);

        [DispId(81)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void DisplayPropertyPage(short param);

        /// <summary>
        /// Copy takes an ItemSetConstants value, so the clipboard can hold all, selected or marked
        /// items, and Paste takes no item set because it inserts whatever is on the clipboard.
        /// </summary>
        [DispId(82)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Copy(AddFlow3Lib.ItemSetConstants ItemSet);

        [DispId(83)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void Paste(bool SelectPastedItems);

        /// <summary>
        /// Lets a caller test the clipboard contents before calling Paste.
        /// </summary>
        [DispId(84)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern bool CanPaste();

        [DispId(-552)]
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        public virtual extern void AboutBox();
    }

    /// <CodeGenerationSummary>
    /// <para>Enum AlignmentConstants</para>
    /// <para>Generated from VB6/.NET enumeration: AlignmentConstants</para>
    /// </CodeGenerationSummary>
    public enum AlignmentConstants
    {
        /// <summary>
        /// The nine values form a 3 by 3 grid, value = 3 × horizontal + vertical, where left is 0,
        /// right 1 and center 2, and top is 0, middle 1 and bottom 2. For example, right and bottom
        /// give 3 × 1 + 2 = 5, which is afRightJustifyBOTTOM.
        /// </summary>
        afLeftJustifyTOP = 0,
        afLeftJustifyMIDDLE = 1,
        afLeftJustifyBOTTOM = 2,
        afRightJustifyTOP = 3,
        afRightJustifyMIDDLE = 4,
        afRightJustifyBOTTOM = 5,
        afCenterTOP = 6,
        afCenterMIDDLE = 7,
        afCenterBOTTOM = 8,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum AppearanceConstants</para>
    /// <para>Generated from VB6/.NET enumeration: AppearanceConstants</para>
    /// </CodeGenerationSummary>
    public enum AppearanceConstants
    {
        afFlat = 0,
        af3D = 1,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum ArrowConstants</para>
    /// <para>Generated from VB6/.NET enumeration: ArrowConstants</para>
    /// </CodeGenerationSummary>
    public enum ArrowConstants
    {
        /// <summary>
        /// From 1 to 14 the shapes come in pairs, with the filled form at the odd value and the
        /// empty form at the next even one. For example, afFilledArrow30 is 5 and afEmptyArrow30 is
        /// 6.
        /// </summary>
        afNoArrow = 0,
        afFilledCircle = 1,
        afEmptyCircle = 2,
        afFilledArrow15 = 3,
        afEmptyArrow15 = 4,
        afFilledArrow30 = 5,
        afEmptyArrow30 = 6,
        afFilledArrow45 = 7,
        afEmptyArrow45 = 8,
        afFilledFork = 9,
        afEmptyFork = 10,
        afFilledClosedFork = 11,
        afEmptyClosedFork = 12,
        afFilledLosange = 13,
        afEmptyLosange = 14,
        afMany = 15,
        afManyOptional = 16,
        afOne = 17,
        afOneOptional = 18,
        afOneOrMany = 19,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum AutoSizeConstants</para>
    /// <para>Generated from VB6/.NET enumeration: AutoSizeConstants</para>
    /// </CodeGenerationSummary>
    public enum AutoSizeConstants
    {
        afNoAutoSize = 0,
        afAdjustPictureSizetoNode = 1,
        afAdjustNodeSizetoPicture = 2,
        afAdjustNodeSizetoText = 3,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum BorderStyleConstants</para>
    /// <para>Generated from VB6/.NET enumeration: BorderStyleConstants</para>
    /// </CodeGenerationSummary>
    public enum BorderStyleConstants
    {
        afNoBorder = 0,
        afFixedSingle = 1,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum DrawStyleConstants</para>
    /// <para>Generated from VB6/.NET enumeration: DrawStyleConstants</para>
    /// </CodeGenerationSummary>
    public enum DrawStyleConstants
    {
        afSolid = 0,
        afDash = 1,
        afDot = 2,
        afDashDot = 3,
        afDashDotDot = 4,
        afTransparent = 5,
        afInsideSolid = 6,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum GridStyleConstants</para>
    /// <para>Generated from VB6/.NET enumeration: GridStyleConstants</para>
    /// </CodeGenerationSummary>
    public enum GridStyleConstants
    {
        afPixels = 0,
        afLines = 1,
        afDottedLines = 2,
    }

    /// <CodeGenerationSummary>
    /// <para>Interface ILink</para>
    /// <para>Generated from .NET COM Interface: ILink</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB7A-D0FA-11D2-BEDB-873D52052A5F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface ILink
    {
        /// <summary>
        /// ILink is IDispatch-only, so each call is resolved at run time through its DispId, 30 or
        /// 31, rather than through a vtable slot.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(30)]
        void Reverse();

        /// <summary>
        /// Returns the control's bool result directly, with no HRESULT wrapping in the signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(31)]
        bool EnsureVisible();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface ILinkPoints</para>
    /// <para>Generated from .NET COM Interface: ILinkPoints</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB86-D0FA-11D2-BEDB-873D52052A5F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface ILinkPoints : System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Clear();

        /// <summary>
        /// Points are removed by int position, while Add below creates a point from x and y and
        /// returns it as an afLinkPoint.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Remove(int Index);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afLinkPoint Add(float x, float y);

        /// <summary>
        /// The new keyword hides IEnumerable.GetEnumerator so that foreach reaches the COM
        /// enumerator. DispId -4 is the standard enumerator ID, and the custom marshaler wraps the
        /// native IEnumVARIANT as an IEnumerator that yields items as object, which callers must
        /// cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface ILinks</para>
    /// <para>Generated from .NET COM Interface: ILinks</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB83-D0FA-11D2-BEDB-873D52052A5F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Item")]
    public interface ILinks : System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Clear();

        /// <summary>
        /// DispId 0, together with DefaultMember("Item"), makes Item the default member. The index
        /// is marshaled as a VARIANT, so its type is whatever the caller passes and the control
        /// must accept it.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afLink Item([MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// Creates a link from a single node argument and returns the new afLink.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afLink Add([MarshalAs(UnmanagedType.Interface)] afNode nodx);

        /// <summary>
        /// Like Item, Remove takes a VARIANT index, unlike the selection collections, whose Remove
        /// takes the link object itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// Enumerates through DispId -4 and the same custom marshaler as ILinkPoints, so items
        /// again arrive as object.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface INode</para>
    /// <para>Generated from .NET COM Interface: INode</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB77-D0FA-11D2-BEDB-873D52052A5F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface INode
    {
        /// <summary>
        /// Takes an afLink and returns an afNode, and both are marshaled as COM interface pointers.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(37)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afNode GetLinkedNode([MarshalAs(UnmanagedType.Interface)] afLink link);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(38)]
        bool EnsureVisible();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface INodes</para>
    /// <para>Generated from .NET COM Interface: INodes</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("A30CEB80-D0FA-11D2-BEDB-873D52052A5F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Item")]
    public interface INodes : System.Collections.IEnumerable
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Clear();

        /// <summary>
        /// Like ILinks.Item, it is the default member with a VARIANT index.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afNode Item([MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// A node is created from a rectangle given as left, top, width and height, and the new
        /// afNode is returned for further setup.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afNode Add(float Left, float Top, float Width, float Height);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Remove([MarshalAs(UnmanagedType.Struct)] object Index);

        /// <summary>
        /// Enumerates the nodes through DispId -4, and callers cast each object to afNode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface ISelLinks</para>
    /// <para>Generated from .NET COM Interface: ISelLinks</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("DCEA6180-FC8A-11D2-BEDB-D45037F0584F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Item")]
    public interface ISelLinks : System.Collections.IEnumerable
    {
        /// <summary>
        /// Unlike ILinks, whose TypeLibType includes FHidden, this selection interface is not
        /// hidden. Add and Remove take the link object rather than an index, so a link is selected
        /// by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Add([MarshalAs(UnmanagedType.Interface)] afLink link);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Clear();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Remove([MarshalAs(UnmanagedType.Interface)] afLink link);

        /// <summary>
        /// Item here accepts only an int position, not a VARIANT as in ILinks, and it is still the
        /// default member through DispId 0.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afLink Item(int Index);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <CodeGenerationSummary>
    /// <para>Interface ISelNodes</para>
    /// <para>Generated from .NET COM Interface: ISelNodes</para>
    /// </CodeGenerationSummary>
    [ComImport]
    [Guid("8BB18200-FC38-11D2-BEDB-F87C32475FF1")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [DefaultMember("Item")]
    public interface ISelNodes : System.Collections.IEnumerable
    {
        /// <summary>
        /// Mirrors ISelLinks for nodes: Add and Remove take the afNode itself, and Item is indexed
        /// by int.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Add([MarshalAs(UnmanagedType.Interface)] afNode node);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void Clear();

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(4)]
        void Remove([MarshalAs(UnmanagedType.Interface)] afNode node);

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        afNode Item(int Index);

        /// <summary>
        /// Same DispId -4 enumerator pattern, and items must be cast to afNode.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
    }

    /// <CodeGenerationSummary>
    /// <para>Enum ItemSetConstants</para>
    /// <para>Generated from VB6/.NET enumeration: ItemSetConstants</para>
    /// </CodeGenerationSummary>
    public enum ItemSetConstants
    {
        /// <summary>
        /// Passed to Copy and ExportPicture to choose which items take part.
        /// </summary>
        afAllItems = 0,
        afSelectedItems = 1,
        afMarkedItems = 2,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum LinkCreationModeConstants</para>
    /// <para>Generated from VB6/.NET enumeration: LinkCreationModeConstants</para>
    /// </CodeGenerationSummary>
    public enum LinkCreationModeConstants
    {
        afCenterNodeHandle = 0,
        afAllNodeArea = 1,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum LinkStyleConstants</para>
    /// <para>Generated from VB6/.NET enumeration: LinkStyleConstants</para>
    /// </CodeGenerationSummary>
    public enum LinkStyleConstants
    {
        /// <summary>
        /// Values from 2 upward follow the number of segment directions in the name, and each count
        /// has a vertical-first form at the even value and a horizontal-first form at the odd one.
        /// For example, afVHV is 4 and afHVH is 5.
        /// </summary>
        afPolyline = 0,
        afBezier = 1,
        afVH = 2,
        afHV = 3,
        afVHV = 4,
        afHVH = 5,
        afVHVH = 6,
        afHVHV = 7,
        afVHVHV = 8,
        afHVHVH = 9,
        afVHVHVH = 10,
        afHVHVHV = 11,
        afVHVHVHV = 12,
        afHVHVHVH = 13,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum MousePointerConstants</para>
    /// <para>Generated from VB6/.NET enumeration: MousePointerConstants</para>
    /// </CodeGenerationSummary>
    public enum MousePointerConstants
    {
        afDefault = 0,
        afArrow = 1,
        afCross = 2,
        afIBeam = 3,
        afIcon = 4,
        afSize = 5,
        afSizeNESW = 6,
        afSizeNS = 7,
        afSizeNWSE = 8,
        afSizeEW = 9,
        afUpArrow = 10,
        afHourglass = 11,
        afNoDrop = 12,
        afArrowHourglass = 13,
        afArrowQuestion = 14,
        afSizeAll = 15,
        /// <summary>
        /// The named cursors run from 0 to 15 without a gap, and afCustom jumps to 99, so code that
        /// loops over the range 0 to 15 never reaches it.
        /// </summary>
        afCustom = 99,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum OldLinkStyleConstants</para>
    /// <para>Generated from VB6/.NET enumeration: OldLinkStyleConstants</para>
    /// </CodeGenerationSummary>
    public enum OldLinkStyleConstants
    {
        /// <summary>
        /// These share the numbers 2 to 5 with afVH through afHVH in LinkStyleConstants, so the
        /// control receives the same integer whichever enum the value is cast from.
        /// </summary>
        afVerticalHorizontal = 2,
        afHorizontalVertical = 3,
        afVerticalHorizontalVertical = 4,
        afHorizontalVerticalHorizontal = 5,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum OldShapeConstants</para>
    /// <para>Generated from VB6/.NET enumeration: OldShapeConstants</para>
    /// </CodeGenerationSummary>
    public enum OldShapeConstants
    {
        /// <summary>
        /// Its value 3 equals afLosange in ShapeConstants, so the two are the same code at the COM
        /// boundary.
        /// </summary>
        afDiamond = 3,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum OldUserActionConstants</para>
    /// <para>Generated from VB6/.NET enumeration: OldUserActionConstants</para>
    /// </CodeGenerationSummary>
    public enum OldUserActionConstants
    {
        /// <summary>
        /// Its value 6 equals afSelection in UserActionConstants, so the control cannot tell which
        /// enum the value came from.
        /// </summary>
        afNodeSelection = 6,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum PicturePositionConstants</para>
    /// <para>Generated from VB6/.NET enumeration: PicturePositionConstants</para>
    /// </CodeGenerationSummary>
    public enum PicturePositionConstants
    {
        afPictureLeftTOP = 0,
        afPictureLeftMIDDLE = 1,
        afPictureLeftBOTTOM = 2,
        afPictureRightTOP = 3,
        afPictureRightMIDDLE = 4,
        afPictureRightBOTTOM = 5,
        afPictureCenterTOP = 6,
        afPictureCenterMIDDLE = 7,
        afPictureCenterBOTTOM = 8,
        /// <summary>
        /// The first nine values follow the same grid rule as AlignmentConstants, 3 × horizontal +
        /// vertical, and afRelativeToText at 9 lies outside that grid.
        /// </summary>
        afRelativeToText = 9,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum PointedAreaConstants</para>
    /// <para>Generated from VB6/.NET enumeration: PointedAreaConstants</para>
    /// </CodeGenerationSummary>
    public enum PointedAreaConstants
    {
        afNWSEsizeHandle = 0,
        afNSsizeHandle = 1,
        afNESWsizeHandle = 2,
        afWEsizeHandle = 3,
        afStretchingHandle = 4,
        afLinkingHandle = 5,
        afNodeArea = 6,
        afOutSide = 7,
        afLinkArea = 8,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum SaveImageFormatConstants</para>
    /// <para>Generated from VB6/.NET enumeration: SaveImageFormatConstants</para>
    /// </CodeGenerationSummary>
    public enum SaveImageFormatConstants
    {
        /// <summary>
        /// Used as SaveImage's format argument.
        /// </summary>
        afWMF = 0,
        afEMF = 1,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum SaveImageMediumConstants</para>
    /// <para>Generated from VB6/.NET enumeration: SaveImageMediumConstants</para>
    /// </CodeGenerationSummary>
    public enum SaveImageMediumConstants
    {
        /// <summary>
        /// Used as SaveImage's tymed argument.
        /// </summary>
        afTypeMediumFile = 0,
        afTypeMediumClipboard = 1,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum ScrollBarsConstants</para>
    /// <para>Generated from VB6/.NET enumeration: ScrollBarsConstants</para>
    /// </CodeGenerationSummary>
    public enum ScrollBarsConstants
    {
        afNoScroll = 0,
        afHorizontal = 1,
        afVertical = 2,
        /// <summary>
        /// Numerically afBoth equals afHorizontal | afVertical, 1 | 2 = 3, even though the enum is
        /// not marked [Flags].
        /// </summary>
        afBoth = 3,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum SelectActionConstants</para>
    /// <para>Generated from VB6/.NET enumeration: SelectActionConstants</para>
    /// </CodeGenerationSummary>
    public enum SelectActionConstants
    {
        afNoSelection = 0,
        afSelectItems = 1,
        afZoomRectangle = 2,
        afZoomRectIso = 3,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum ShapeConstants</para>
    /// <para>Generated from VB6/.NET enumeration: ShapeConstants</para>
    /// </CodeGenerationSummary>
    public enum ShapeConstants
    {
        afEllipse = 0,
        afRectangle = 1,
        afRoundRect = 2,
        afLosange = 3,
        afNorthTriangle = 4,
        afSouthTriangle = 5,
        afEastTriangle = 6,
        afWestTriangle = 7,
        afHexagon = 8,
        afRectEdgeBump = 9,
        afRectEdgeEtched = 10,
        afRectEdgeRaised = 11,
        afRectEdgeSunken = 12,
        afTriangleRectangle = 13,
        afPentagon = 14,
        afOctogon = 15,
        /// <summary>
        /// The codes jump from 15 to 50 here, so 16 to 49 have no name, and this second group is
        /// numbered without gaps from 50 to 79.
        /// </summary>
        afProcess = 50,
        afAlternateProcess = 51,
        afDecision = 52,
        afData = 53,
        afPredefinedProcess = 54,
        afInternalStorage = 55,
        afDocument = 56,
        afMultiDocument = 57,
        afTermination = 58,
        afPreparation = 59,
        afManualInput = 60,
        afManualOperation = 61,
        afConnector = 62,
        afOffPageConnection = 63,
        afCard = 64,
        afPunchedTape = 65,
        afSummingJunction = 66,
        afOr = 67,
        afCollate = 68,
        afSort = 69,
        afExtract = 70,
        afMerge = 71,
        afStoredData = 72,
        afDelay = 73,
        afSequentialAccessStorage = 74,
        afMagneticDisk = 75,
        afDirectAccessStorage = 76,
        afDisplay = 77,
        afTransport = 78,
        afProcessIso9000 = 79,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum ShapeOrientationConstants</para>
    /// <para>Generated from VB6/.NET enumeration: ShapeOrientationConstants</para>
    /// </CodeGenerationSummary>
    public enum ShapeOrientationConstants
    {
        /// <summary>
        /// Each value times 90 gives the angle in degrees. For example, afAngle270 is 3, and 3 × 90
        /// = 270.
        /// </summary>
        afAngle0 = 0,
        afAngle90 = 1,
        afAngle180 = 2,
        afAngle270 = 3,
    }

    /// <CodeGenerationSummary>
    /// <para>Enum UserActionConstants</para>
    /// <para>Generated from VB6/.NET enumeration: UserActionConstants</para>
    /// </CodeGenerationSummary>
    public enum UserActionConstants
    {
        afNoUserAction = 0,
        afNodeCreation = 1,
        afLinkCreation = 2,
        afNodeDragging = 3,
        afNodeResizing = 4,
        afLinkStretching = 5,
        /// <summary>
        /// Only the integer value is marshaled, so renumbering any member of these enums would
        /// change what the native control receives.
        /// </summary>
        afSelection = 6,
    }
}
#pragma warning restore 1591
