' Stand-in for the Syncfusion grid's small types (Syncfusion.Windows.Forms.Grid): enums, event arguments, ranges, cell styles.
Imports System.Runtime.Serialization

Namespace Syncfusion.Windows.Forms.Grid

#Region "Enums"
    ''' <summary>Line style of a cell border or of the grid lines.</summary>
    Public Enum GridBorderStyle
        None
        Solid
    End Enum

    ''' <summary>Vertical text alignment in a cell.</summary>
    Public Enum GridVerticalAlignment
        Top
        Middle
        Bottom
    End Enum

    ''' <summary>Horizontal text alignment in a cell.</summary>
    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum

    ''' <summary>When a scroll bar is shown.</summary>
    Public Enum GridScrollbarMode
        Automatic
        Disabled
        [Shared]
    End Enum

    ''' <summary>When the grid scrolls the current cell into view.</summary>
    Public Enum GridScrollCurrentCellReason
        None = 0
        Any = 255
    End Enum

    ''' <summary>Whether the user can resize rows or columns (None: off; any other value: on).</summary>
    <Flags()> Public Enum GridResizeCellsBehavior
        None = 0
    End Enum

    ''' <summary>Stage of a user resize.</summary>
    Public Enum GridResizeCellsReason
        MouseDown = 0
        MouseMove = 1
        MouseUp = 2
    End Enum

    ''' <summary>What the user may select.</summary>
    <Flags()> Public Enum GridSelectionFlags
        None = 0
        Row = 1
        Column = 2
        Table = 4
        Cell = 8
        Multiple = 16
        Shift = 32
    End Enum

    ''' <summary>Kind of a range.</summary>
    Public Enum GridRangeInfoType
        Empty
        Cells
        Rows
        Cols
        Table
    End Enum

    ''' <summary>Where the current cell moves on Enter.</summary>
    Public Enum GridDirectionType
        None
    End Enum

    ''' <summary>Controller options of the grid.</summary>
    <Flags()> Public Enum GridControllerOptions
        None = 0
        ClickCells = 1
    End Enum

    ''' <summary>When the current cell is activated.</summary>
    Public Enum GridCellActivateAction
        None
    End Enum

    ''' <summary>How the current cell's border is shown.</summary>
    Public Enum GridShowCurrentCellBorder
        GrayWhenLostFocus
    End Enum

    ''' <summary>Whether text floats over empty neighbour cells.</summary>
    Public Enum GridFloatCellsMode
        None
        OnDemandCalculation
    End Enum
#End Region

#Region "Ranges"
    ''' <summary>
    ''' A rectangular range of cells, whole rows, whole columns or the whole table; immutable.
    ''' </summary>
    Public Class GridRangeInfo

        ''' <summary>An empty range.</summary>
        Public Sub New()
        End Sub

        Private Sub New(ByVal iType As GridRangeInfoType, ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer)
            RangeType = iType
            Top = Math.Min(iTop, iBottom)
            Bottom = Math.Max(iTop, iBottom)
            Left = Math.Min(iLeft, iRight)
            Right = Math.Max(iLeft, iRight)
        End Sub

        ''' <summary>The cells from (iTop, iLeft) to (iBottom, iRight).</summary>
        Public Shared Function Cells(ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer) As GridRangeInfo
            Return New GridRangeInfo(GridRangeInfoType.Cells, iTop, iLeft, iBottom, iRight)
        End Function

        ''' <summary>Whole rows iTop to iBottom (Left = Right = 0).</summary>
        Public Shared Function Rows(ByVal iTop As Integer, ByVal iBottom As Integer) As GridRangeInfo
            Return New GridRangeInfo(GridRangeInfoType.Rows, iTop, 0, iBottom, 0)
        End Function

        ''' <summary>Whole columns iLeft to iRight (Top = Bottom = 0).</summary>
        Public Shared Function Cols(ByVal iLeft As Integer, ByVal iRight As Integer) As GridRangeInfo
            Return New GridRangeInfo(GridRangeInfoType.Cols, 0, iLeft, 0, iRight)
        End Function

        ''' <summary>The whole table (all bounds 0).</summary>
        Public Shared Function Table() As GridRangeInfo
            Return New GridRangeInfo(GridRangeInfoType.Table, 0, 0, 0, 0)
        End Function

        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Bottom As Integer
        Public ReadOnly Property Right As Integer
        ''' <summary>Kind of the range.</summary>
        Public ReadOnly Property RangeType As GridRangeInfoType = GridRangeInfoType.Empty

        Public ReadOnly Property IsEmpty() As Boolean
            Get
                Return RangeType = GridRangeInfoType.Empty
            End Get
        End Property

        Public ReadOnly Property IsTable() As Boolean
            Get
                Return RangeType = GridRangeInfoType.Table
            End Get
        End Property

        ''' <summary>Number of columns.</summary>
        Public ReadOnly Property Width() As Integer
            Get
                Return Right - Left + 1
            End Get
        End Property

        ''' <summary>Number of rows.</summary>
        Public ReadOnly Property Height() As Integer
            Get
                Return Bottom - Top + 1
            End Get
        End Property

        ''' <summary>A text naming the range; equal ranges give equal texts.</summary>
        Public ReadOnly Property Info() As String
            Get
                Select Case RangeType
                    Case GridRangeInfoType.Cells
                        Return "R" & Top & "C" & Left & ":R" & Bottom & "C" & Right
                    Case GridRangeInfoType.Rows
                        Return "R" & Top & ":R" & Bottom
                    Case GridRangeInfoType.Cols
                        Return "C" & Left & ":C" & Right
                    Case GridRangeInfoType.Table
                        Return "T"
                    Case Else
                        Return "E"
                End Select
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return "GridRangeInfo(" & Info & ")"
        End Function

        ''' <summary>Whether cell (iRow, iCol) lies in the range, given the grid's counts.</summary>
        Friend Function Contains(ByVal iRow As Integer, ByVal iCol As Integer) As Boolean
            Select Case RangeType
                Case GridRangeInfoType.Cells
                    Return iRow >= Top AndAlso iRow <= Bottom AndAlso iCol >= Left AndAlso iCol <= Right
                Case GridRangeInfoType.Rows
                    Return iRow >= Top AndAlso iRow <= Bottom
                Case GridRangeInfoType.Cols
                    Return iCol >= Left AndAlso iCol <= Right
                Case GridRangeInfoType.Table
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>The range as explicit cells of a grid with iRowCount rows and iColCount columns.</summary>
        Friend Function Expand(ByVal iRowCount As Integer, ByVal iColCount As Integer) As Rectangle
            Select Case RangeType
                Case GridRangeInfoType.Rows
                    Return Rectangle.FromLTRB(0, Top, iColCount, Bottom)
                Case GridRangeInfoType.Cols
                    Return Rectangle.FromLTRB(Left, 0, Right, iRowCount)
                Case GridRangeInfoType.Table
                    Return Rectangle.FromLTRB(0, 0, iColCount, iRowCount)
            End Select
            Return Rectangle.FromLTRB(Left, Top, Right, Bottom)
        End Function
    End Class

    ''' <summary>
    ''' An ordered list of ranges.
    ''' </summary>
    Public Class GridRangeInfoList
        Implements IEnumerable

        Private mList As New List(Of GridRangeInfo)

        Public ReadOnly Property Count() As Integer
            Get
                Return mList.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As GridRangeInfo
            Get
                Return mList(iIndex)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mList.GetEnumerator()
        End Function

        Friend ReadOnly Property List() As List(Of GridRangeInfo)
            Get
                Return mList
            End Get
        End Property
    End Class
#End Region

#Region "Event arguments"
    Public Delegate Sub GridSelectionChangedEventHandler(ByVal sender As Object, ByVal e As GridSelectionChangedEventArgs)
    Public Delegate Sub GridCellClickEventHandler(ByVal sender As Object, ByVal e As GridCellClickEventArgs)
    Public Delegate Sub GridCellMouseEventHandler(ByVal sender As Object, ByVal e As GridCellMouseEventArgs)
    Public Delegate Sub GridCellButtonClickedEventHandler(ByVal sender As Object, ByVal e As GridCellButtonClickedEventArgs)
    Public Delegate Sub GridRowColSizeChangedEventHandler(ByVal sender As Object, ByVal e As GridRowColSizeChangedEventArgs)
    Public Delegate Sub GridResizingColumnsEventHandler(ByVal sender As Object, ByVal e As GridResizingColumnsEventArgs)
    Public Delegate Sub GridResizingRowsEventHandler(ByVal sender As Object, ByVal e As GridResizingRowsEventArgs)
    Public Delegate Sub GridRowColIndexChangingEventHandler(ByVal sender As Object, ByVal e As GridRowColIndexChangingEventArgs)
    Public Delegate Sub GridRowColHidingEventHandler(ByVal sender As Object, ByVal e As GridRowColHidingEventArgs)
    Public Delegate Sub GridRowColHiddenEventHandler(ByVal sender As Object, ByVal e As GridRowColHiddenEventArgs)

    ''' <summary>The selection changed; Range is the range added (empty when cleared).</summary>
    Public Class GridSelectionChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal iRange As GridRangeInfo)
            Range = iRange
        End Sub
        Public ReadOnly Property Range As GridRangeInfo
    End Class

    ''' <summary>Base of the events about one cell.</summary>
    Public Class GridCellEventArgsBase
        Inherits CancelEventArgs
        Public Sub New(ByVal iRowIndex As Integer, ByVal iColIndex As Integer)
            RowIndex = iRowIndex
            ColIndex = iColIndex
        End Sub
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColIndex As Integer
    End Class

    ''' <summary>A cell was clicked or double-clicked.</summary>
    Public Class GridCellClickEventArgs
        Inherits GridCellEventArgsBase
        Public Sub New(ByVal iRowIndex As Integer, ByVal iColIndex As Integer)
            MyBase.New(iRowIndex, iColIndex)
        End Sub
    End Class

    ''' <summary>A mouse button went down on a cell.</summary>
    Public Class GridCellMouseEventArgs
        Inherits GridCellEventArgsBase
        Public Sub New(ByVal iRowIndex As Integer, ByVal iColIndex As Integer, ByVal iArgs As MouseEventArgs)
            MyBase.New(iRowIndex, iColIndex)
            MouseEventArgs = iArgs
        End Sub
        Public ReadOnly Property MouseEventArgs As MouseEventArgs
    End Class

    ''' <summary>The button of a PushButton cell was clicked.</summary>
    Public Class GridCellButtonClickedEventArgs
        Inherits GridCellEventArgsBase
        Public Sub New(ByVal iRowIndex As Integer, ByVal iColIndex As Integer)
            MyBase.New(iRowIndex, iColIndex)
        End Sub
    End Class

    ''' <summary>Sizes of rows or columns From..To changed.</summary>
    Public Class GridRowColSizeChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal iFrom As Integer, ByVal iTo As Integer)
            From = iFrom
            [To] = iTo
        End Sub
        Public ReadOnly Property From As Integer
        Public ReadOnly Property [To] As Integer
    End Class

    ''' <summary>Rows or columns From..To were hidden.</summary>
    Public Class GridRowColHiddenEventArgs
        Inherits GridRowColSizeChangedEventArgs
        Public Sub New(ByVal iFrom As Integer, ByVal iTo As Integer)
            MyBase.New(iFrom, iTo)
        End Sub
    End Class

    ''' <summary>Rows or columns From..To are about to be hidden; can be cancelled.</summary>
    Public Class GridRowColHidingEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal iFrom As Integer, ByVal iTo As Integer)
            From = iFrom
            [To] = iTo
        End Sub
        Public ReadOnly Property From As Integer
        Public ReadOnly Property [To] As Integer
    End Class

    ''' <summary>The top row or left column is about to change (scrolling); can be cancelled.</summary>
    Public Class GridRowColIndexChangingEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal iOld As Integer, ByVal iNew As Integer)
            OldIndex = iOld
            NewIndex = iNew
        End Sub
        Public ReadOnly Property OldIndex As Integer
        Public ReadOnly Property NewIndex As Integer
    End Class

    ''' <summary>The user resizes columns; can be cancelled.</summary>
    Public Class GridResizingColumnsEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal iColumns As GridRangeInfo, ByVal iWidth As Integer, ByVal iReason As GridResizeCellsReason)
            Columns = iColumns
            Width = iWidth
            Reason = iReason
        End Sub
        Public ReadOnly Property Columns As GridRangeInfo
        Public ReadOnly Property Width As Integer
        Public ReadOnly Property Reason As GridResizeCellsReason
    End Class

    ''' <summary>The user resizes rows; can be cancelled.</summary>
    Public Class GridResizingRowsEventArgs
        Inherits CancelEventArgs
        Public Sub New(ByVal iRows As GridRangeInfo, ByVal iHeight As Integer, ByVal iReason As GridResizeCellsReason)
            Rows = iRows
            Height = iHeight
            Reason = iReason
        End Sub
        Public ReadOnly Property Rows As GridRangeInfo
        Public ReadOnly Property Height As Integer
        Public ReadOnly Property Reason As GridResizeCellsReason
    End Class

#End Region

#Region "Cell models (only their shapes are used)"
    ''' <summary>Base of a cell type; makes renderers for grids.</summary>
    Public Class GridCellModelBase
        Private mModel As GridModel

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        End Sub

        Protected Sub New(ByVal iModel As GridModel)
            mModel = iModel
        End Sub

        ''' <summary>Makes the renderer of this cell type for iControl.</summary>
        Public Overridable Function CreateRenderer(ByVal iControl As GridControlBase) As GridCellRendererBase
            Return New GridCellRendererBase(iControl, Me)
        End Function

        ''' <summary>Whether text may float into empty neighbours.</summary>
        Public Property AllowFloating() As Boolean
    End Class

    ''' <summary>Draws a cell type and handles its mouse clicks.</summary>
    Public Class GridCellRendererBase
        Private mGrid As GridControlBase
        Private mModel As GridCellModelBase

        Public Sub New(ByVal iGrid As GridControlBase, ByVal iCellModel As GridCellModelBase)
            mGrid = iGrid
            mModel = iCellModel
        End Sub

        ''' <summary>A click on cell (iRowIndex, iColIndex).</summary>
        Protected Overridable Sub OnClick(ByVal iRowIndex As Integer, ByVal iColIndex As Integer, ByVal e As MouseEventArgs)
        End Sub

        ''' <summary>Whether the renderer draws a focus frame.</summary>
        Public Property SupportsFocusControl() As Boolean
    End Class

    ''' <summary>Cell type that hosts a control.</summary>
    Public Class GridGenericControlCellModel
        Inherits GridCellModelBase

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Public Sub New(ByVal iModel As GridModel)
            MyBase.New(iModel)
        End Sub
    End Class

    ''' <summary>Renderer of the control-hosting cell type.</summary>
    Public Class GridGenericControlCellRenderer
        Inherits GridCellRendererBase

        Public Sub New(ByVal iGrid As GridControlBase, ByVal iCellModel As GridCellModelBase)
            MyBase.New(iGrid, iCellModel)
        End Sub
    End Class

    ''' <summary>The grid's in-place text editor.</summary>
    Public Class GridTextBoxControl
        Inherits RichTextBox
    End Class
#End Region

End Namespace
