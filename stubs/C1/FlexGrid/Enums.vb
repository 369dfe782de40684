' Stand-in for the C1 FlexGrid enumerations (C1.Win.C1FlexGrid): only the members the callers use.

Namespace C1.Win.C1FlexGrid

    ''' <summary>Aggregate that Subtotal computes; Clear removes the subtotal rows.</summary>
    Public Enum AggregateEnum
        None = 0
        Clear = 1
        Sum = 2
        Min = 3
    End Enum

    ''' <summary>Dragging of rows and columns by the user (none is offered).</summary>
    Public Enum AllowDraggingEnum
        None = 0
    End Enum

    ''' <summary>Freezing of rows and columns by the user.</summary>
    Public Enum AllowFreezingEnum
        None = 0
        Both = 1
    End Enum

    ''' <summary>How cells with equal contents merge.</summary>
    Public Enum AllowMergingEnum
        None = 0
        Free = 1
        RestrictRows = 2
        RestrictCols = 3
        Spill = 4
        Custom = 5
        FixedOnly = 6
    End Enum

    ''' <summary>Resizing of rows and columns by the user.</summary>
    Public Enum AllowResizingEnum
        None = 0
        Both = 1
    End Enum

    ''' <summary>Sorting by a click on a column header.</summary>
    Public Enum AllowSortingEnum
        None = 0
        SingleColumn = 1
    End Enum

    ''' <summary>Typing in a column searches its cells.</summary>
    Public Enum AutoSearchEnum
        None = 0
        FromTop = 1
        FromCursor = 2
    End Enum

    ''' <summary>Options of AutoSizeCols.</summary>
    <Flags>
    Public Enum AutoSizeFlags
        None = 0
        IgnoreHidden = 1
    End Enum

    ''' <summary>What the clipboard copy of the selection includes.</summary>
    Public Enum ClipboardCopyModeEnum
        DataOnly = 0
        DataAndColumnHeaders = 1
        DataAndAllHeaders = 2
    End Enum

    ''' <summary>Options of the grid's file output.</summary>
    <Flags>
    Public Enum FileFlags
        IncludeFixedCells = 1
        VisibleOnly = 2
        SaveMergedRanges = 4
        ExcludeEmptyRows = 8
        IncludeMergedRanges = 16
        AsDisplayed = 32
        IncludeColumnHeaders = 64
        LoadMergedRanges = 128
    End Enum

    ''' <summary>Options of PrintGrid.</summary>
    <Flags>
    Public Enum PrintGridFlags
        FitToPageWidth = 1
        FitToPage = 2
        ShowPreviewDialog = 4
        ShowPrintDialog = 8
    End Enum

    ''' <summary>Scroll bar behaviour.</summary>
    <Flags>
    Public Enum ScrollFlags
        None = 0
        AlwaysVisible = 1
        DelayedScroll = 2
    End Enum

    ''' <summary>What a click selects.</summary>
    Public Enum SelectionModeEnum
        [Default] = 0
        Row = 1
    End Enum

    ''' <summary>Themed drawing of the headers.</summary>
    Public Enum ShowThemedHeadersEnum
        Rows = 1
        Columns = 2
        Both = 3
    End Enum

    ''' <summary>Whether subtotal rows come above or below the rows they total.</summary>
    Public Enum SubtotalPositionEnum
        AboveData = 0
        BelowData = 1
    End Enum

    ''' <summary>Text alignment in a cell; GeneralCenter aligns numbers right and text left.</summary>
    Public Enum TextAlignEnum
        GeneralCenter = 0
        CenterCenter = 1
    End Enum

    ''' <summary>Colour scheme of the grid.</summary>
    Public Enum VisualStyle
        Custom = 0
        Office2010Blue = 1
        Office2010Silver = 2
    End Enum

    ''' <summary>Normal drawing, or OwnerDrawCell raised for each cell.</summary>
    Public Enum DrawModeEnum
        Normal = 0
        OwnerDraw = 1
    End Enum

End Namespace

Namespace C1.Win.C1FlexGrid.Util.BaseControls

    ''' <summary>Border of the grid control.</summary>
    Public Enum BorderStyleEnum
        None = 0
        FixedSingle = 1
        Fixed3D = 2
    End Enum

End Namespace
