// Stands in for the enumerations of the Lassalle.Flow diagram library (AddFlow for .NET): the members
// 040_SelvetoALB writes. Values the code casts from integers keep the numbering those casts expect;
// names the code writes for the same look share a value.
namespace Lassalle.Flow
{
    /// <summary>Outline drawn for a node. Integers that name no member draw as a rectangle.</summary>
    public enum ShapeStyle
    {
        Ellipse = 0, shpEllipse = 0, ShapeStyleOval = 0,
        Rectangle = 1, shapeRectangle = 1, Rectangle3 = 1, UserDefined = 1,
        RoundRect = 2, RoundBox = 2, RoundRectangle = 2, RoundRectangle3 = 2, RoundRectangle4 = 2, C4x3RoundRect = 2,
        RoundFullRect = 3,
        Rectangle3D = 4, shapeRectangle3D = 4,
        shapeRectangle3DDoubleRaised = 5,
        shapeRoundCorners3D = 6,
        shapeHexagon3D = 7,
        Arrow = 8,
        NoShape = 9,
    }

    /// <summary>Turn of a node's shape in quarter turns, counter-clockwise (0, the default, is unturned).</summary>
    public enum ShapeOrientation
    {
        so_90 = 1,
        so_270 = 3, Orient3 = 3,
    }

    /// <summary>Place of a node's text, 0 to 8 in rows of three (left 0-2, right 3-5, center 6-8),
    /// each top, middle, bottom; the code also casts these numbers.</summary>
    public enum Alignment
    {
        LeftJustifyMIDDLE = 1, MiddleLeft = 1,
        MiddleRight = 4,
        aBottomRight = 5,
        CenterTOP = 6,
        CenterMIDDLE = 7, MiddleCenter = 7,
        CenterBOTTOM = 8, BottomCenter = 8,
    }

    /// <summary>Head drawn at a link end.</summary>
    public enum ArrowStyle
    {
        None = 0, astNone = 0,
        Simple = 1,
        Arrow = 2, Head = 2, astSharpFill = 2,
        OpenArrow = 3,
    }

    /// <summary>Size of an arrow head.</summary>
    public enum ArrowSize
    {
        Default = 0,
        Normal = 1,
        Big = 2,
    }

    /// <summary>How a link runs between its nodes (no link holds bend points here, so both run straight).</summary>
    public enum LineStyle
    {
        Solid = 0, LineSolid = 0,
        Polyline = 1,
    }

    /// <summary>How a node fits its picture and text (0, the default, draws both at their own size);
    /// the node's own size never changes.</summary>
    public enum AutoSize
    {
        UseFontAndBitmap = 1,
        FitToContents = 2,
        msoAutoSizeTextToFit = 3,
    }

    /// <summary>Place of a node's picture.</summary>
    public enum ImagePosition
    {
        CenteredOnText = 0,
        ImageOnText = 1,
        ImagePreceedingText = 2,
        ImageFollowingText = 3,
        INAREA_ORPHAN_TOP_LEFT = 4,
        INAREA_ORPHAN_RIGHT_CENTER = 5,
        INAREA_ORPHAN_RIGHT_BOTTOM = 6,
    }

    /// <summary>When the control shows scroll bars.</summary>
    public enum ScrollbarsDisplayMode
    {
        None = 0,
        Auto = 1,
        Visible = 2,
        BindingScrollbarsToContentSize = 3,
    }

    /// <summary>Look of the grid.</summary>
    public enum GridStyle
    {
        Lines = 0,
    }

    /// <summary>Items a hit test looks at.</summary>
    public enum ItemSet
    {
        All = 0,
    }
}
