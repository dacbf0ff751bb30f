' Represents a rectangular selection of grid cells in one block, so that formats, borders, merging
' and copy/paste can act on many cells at once. Every constructor except the single-cell one
' passes its collected cells to InitializeWithCellCollection, which copies them into pCells and
' takes the corner coordinates from the first and last cell. Format reads merge the cells' formats
' into one, while format writes and border commands are passed on to each cell or row. Paste
' checks that the source and target ranges match in cell count and size, and that they do not
' overlap. It then pairs cells by position and moves or clones components, so most members depend
' on pCells holding cells in row-by-row order.
Option Explicit On 

Imports System.Drawing
Imports System.Xml
Imports Syncfusion.Windows.Forms.Tools
Imports com.sap.bi.et.common.appl
Imports System.Runtime.InteropServices


''' <summary>
''' A range holds no content of its own. Its cells stay owned by their rows and block, and the range
''' only keeps references to them in pCells, in the order they were added.
''' </summary>
Public Class RDRange
    Inherits RDbElement

    ''' <summary>
    ''' Accessed with 1-based indexes (pCells(1) is the first cell and pCells(pCells.Count) the
    ''' last), except in GetCorrespondingBlock, which uses GetByIndex(0). The first and last entries
    ''' decide the range's corner coordinates.
    ''' </summary>
    Private pCells As New RDCells
    ''' <summary>
    ''' Pixel size passed in at construction and returned by Width and Height. It is -1 for ranges
    ''' built from a block and stays 0 for the single-cell constructor.
    ''' </summary>
    Private mWidth As Integer = 0
    Private mHeight As Integer = 0

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Builds a range from an already collected cell set, such as the cloned cells from Clone, and
    ''' keeps the supplied size unchanged.
    ''' </summary>
    Public Sub New(ByVal iRangeCoords As RDCommon.GridCordinates, _
                   ByVal iCells As RDCells, _
                   ByVal iWidth As Integer, _
                   ByVal iHeight As Integer)
        InitializeWithCellCollection(iRangeCoords, iCells, iWidth, iHeight, True)
    End Sub

    ''' <summary>
    ''' Collects every cell of the block that lies completely inside the rectangle. A cell spanning
    ''' rows 2–3 is excluded from a range covering only row 2, so cells partly outside the rectangle
    ''' never join the range.
    ''' </summary>
    Public Sub New(ByVal iRangeCoords As RDCommon.GridCordinates, _
                   ByVal iBlock As RDBlock)
        Dim lCells As New RDCells
        Dim lRow As RDRow
        Dim lCell As RDCell
        For Each lRow In iBlock.GetCorrespondingBlock.GetRows.Values
            For Each lCell In lRow.getCells.Values
                If lCell.GetCoordinates.Top >= iRangeCoords.Top AndAlso _
                   lCell.GetCoordinates.Bottom <= iRangeCoords.Bottom AndAlso _
                   lCell.GetCoordinates.Left >= iRangeCoords.Left AndAlso _
                   lCell.GetCoordinates.Right <= iRangeCoords.Right Then
                    lCells.Add(lCell)
                End If
            Next
        Next
        ' The size is unknown on this path, so -1 is stored for both Width and Height.
        InitializeWithCellCollection(iRangeCoords, lCells, -1, -1, True)
    End Sub

    ''' <summary>
    ''' Builds a range covering every cell of the block and computes the bounding rectangle on the
    ''' way. For example, cells spanning rows 2–2/cols 1–1 and rows 3–3/cols 4–4 give Top 2, Bottom
    ''' 3, Left 1, Right 4.
    ''' </summary>
    Public Sub New(ByVal iBlock As RDBlock)
        Dim lRangeCoords As RDCommon.GridCordinates
        Dim lCells As New RDCells
        ' -1 marks a side that no cell has set yet. The first cell seen replaces all four -1
        ' values before the min/max comparisons run.
        lRangeCoords.Top = -1
        lRangeCoords.Bottom = -1
        lRangeCoords.Left = -1
        lRangeCoords.Right = -1
        Dim lRow As RDRow
        Dim lCell As RDCell
        For Each lRow In iBlock.GetCorrespondingBlock.GetRows.Values
            For Each lCell In lRow.getCells.Values
                If lRangeCoords.Top = -1 Then lRangeCoords.Top = lCell.GetCoordinates.Top
                If lRangeCoords.Bottom = -1 Then lRangeCoords.Bottom = lCell.GetCoordinates.Bottom
                If lRangeCoords.Left = -1 Then lRangeCoords.Left = lCell.GetCoordinates.Left
                If lRangeCoords.Right = -1 Then lRangeCoords.Right = lCell.GetCoordinates.Right
                If lCell.GetCoordinates.Top < lRangeCoords.Top Then
                    lRangeCoords.Top = lCell.GetCoordinates.Top
                End If
                If lCell.GetCoordinates.Bottom > lRangeCoords.Bottom Then
                    lRangeCoords.Bottom = lCell.GetCoordinates.Bottom
                End If
                If lCell.GetCoordinates.Left < lRangeCoords.Left Then
                    lRangeCoords.Left = lCell.GetCoordinates.Left
                End If
                If lCell.GetCoordinates.Right > lRangeCoords.Right Then
                    lRangeCoords.Right = lCell.GetCoordinates.Right
                End If
                lCells.Add(lCell)
            Next
        Next
        ' These asserts stay failing only if no cell was found and the -1 markers were never
        ' replaced, so the block is expected to contain at least one cell.
        Log.Trace.Assert(lRangeCoords.Top > 0, "No information provided")
        Log.Trace.Assert(lRangeCoords.Bottom > 0, "No information provided")
        Log.Trace.Assert(lRangeCoords.Left > 0, "No information provided")
        Log.Trace.Assert(lRangeCoords.Right > 0, "No information provided")
        InitializeWithCellCollection(lRangeCoords, lCells, -1, -1, True)
    End Sub

    ''' <summary>
    ''' Builds the range by looking up each row and column index inside the rectangle, clamped to
    ''' start at 1. For Top 0, Bottom 2, Left 1, Right 3, rows 1–2 and columns 1–3 are read, giving
    ''' six cells. Height is the sum of both row heights, and Width is the sum of the three cell
    ''' widths in the first visited row.
    ''' </summary>
    Public Sub New(ByVal iRangeCoords As RDCommon.GridCordinates, _
                   ByVal iRows As RDRows)
        Dim lCells As New RDCells
        Dim lRow As RDRow
        Dim lCell As RDCell
        Dim ll As Integer
        Dim lc As Integer
        Dim lwidth As Integer = 0
        Dim lheight As Integer = 0

        ' Math.Max keeps a coordinate of 0, which stands for a header or whole-line selection,
        ' from being used as a row index. The rows collection is addressed from 1.
        For ll = Math.Max(iRangeCoords.Top, 1) To iRangeCoords.Bottom
            lRow = cRDRow(iRows(ll))
            Log.Debug.Assert(lRow IsNot Nothing)
            lheight += lRow.Height

            For lc = Math.Max(iRangeCoords.Left, 1) To iRangeCoords.Right
                lCell = cRDCell(lRow.getCells(lc))
                Log.Debug.Assert(lCell IsNot Nothing)

                lCells.Add(lCell)

                ' Width is summed from the first visited row only, so each column is counted once
                ' rather than once per row.
                If ll = Math.Max(iRangeCoords.Top, 1) Then
                    lwidth += lCell.Width
                End If
            Next
        Next
        InitializeWithCellCollection(iRangeCoords, lCells, lwidth, lheight, True)
    End Sub

    ''' <summary>
    ''' Initialize this range based on the coordinates of the provided
    ''' range coordinates and the containing cells in iCells.
    ''' The range coordinates do not necessarily need to correspond 
    ''' with the coordinates of the provided cells.
    ''' </summary>
    Private Sub InitializeWithCellCollection(ByVal iRangeCoords As RDCommon.GridCordinates, _
                                             ByVal iCells As RDCells, _
                                             ByVal iWidth As Integer, _
                                             ByVal iHeight As Integer, _
                                             ByVal iAllowZeroSelection As Boolean)
        ' The element entry for this range's Guid is removed before the range is set up again. Any
        ' exception from that removal is logged and ignored, so initialization still finishes.
        Try
            RDReportCommon.Elements_Remove(pGuid)


        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

        Log.Trace.Assert(iRangeCoords.Top <= iRangeCoords.Bottom)
        Log.Trace.Assert(iRangeCoords.Left <= iRangeCoords.Right)

        ' Resets the coordinates so every side is rebuilt below, and none carries over from an
        ' earlier state.
        pCoordinates = Nothing
        pCells = New RDCells
        ' Copies the cell references one by one into a new collection, so later changes to the
        ' caller's collection do not change this range's membership.
        For Each lCell As RDCell In iCells.Values
            pCells.Add(lCell)
        Next

        If pCells.Count > 0 Then
            ' Every call in this class passes True. With True, a first cell in row 1 keeps the
            ' requested Top (for example 0 for a column header selection), and a first cell in
            ' column 1 keeps the requested Left. Otherwise the first cell's own Top and Left are
            ' used.
            If iAllowZeroSelection Then
                If cRDCell(pCells(1)).GetCoordinates.Top = 1 Then
                    pCoordinates.Top = iRangeCoords.Top
                    pCoordinates.Left = cRDCell(pCells(1)).GetCoordinates.Left
                ElseIf cRDCell(pCells(1)).GetCoordinates.Left = 1 Then
                    pCoordinates.Top = cRDCell(pCells(1)).GetCoordinates.Top
                    pCoordinates.Left = iRangeCoords.Left
                Else
                    pCoordinates.Top = cRDCell(pCells(1)).GetCoordinates.Top
                    pCoordinates.Left = cRDCell(pCells(1)).GetCoordinates.Left
                End If

                ' The bottom-right corner comes from the last cell, which holds only when pCells
                ' is ordered top-left to bottom-right.
                pCoordinates.Bottom = cRDCell(pCells(pCells.Count)).GetCoordinates.Bottom
                pCoordinates.Right = cRDCell(pCells(pCells.Count)).GetCoordinates.Right

            Else
                pCoordinates.Top = cRDCell(pCells(1)).GetCoordinates.Top
                pCoordinates.Left = cRDCell(pCells(1)).GetCoordinates.Left
                pCoordinates.Bottom = cRDCell(pCells(pCells.Count)).GetCoordinates.Bottom
                pCoordinates.Right = cRDCell(pCells(pCells.Count)).GetCoordinates.Right
            End If
        Else
            ' An empty range gets all-zero coordinates. The Math.Min step below can still pull
            ' Left and Top down to the requested values.
            pCoordinates.Top = 0
            pCoordinates.Left = 0
            pCoordinates.Bottom = 0
            pCoordinates.Right = 0
        End If
        ' Left and Top never exceed the requested rectangle. With a request of Left 0 and a first
        ' cell at Left 2, Left becomes 0.
        pCoordinates.Left = Math.Min(iRangeCoords.Left, pCoordinates.Left)
        pCoordinates.Top = Math.Min(iRangeCoords.Top, pCoordinates.Top)

        mWidth = iWidth
        mHeight = iHeight

    End Sub


    ''' <summary>
    ''' Builds a one-cell range anchored at the top-left of the given coordinates, with Bottom equal
    ''' to Top and Right equal to Left. It sets pCoordinates directly instead of calling
    ''' InitializeWithCellCollection, so mWidth and mHeight stay 0.
    ''' </summary>
    Public Sub New(ByVal iCell As RDCell, _
                   ByVal initRangeCoords As RDCommon.GridCordinates)
        Dim lRangeCoords As RDCommon.GridCordinates
        lRangeCoords.Top = initRangeCoords.Top
        lRangeCoords.Bottom = initRangeCoords.Top
        lRangeCoords.Left = initRangeCoords.Left
        lRangeCoords.Right = initRangeCoords.Left
        pCells.Add(iCell)
        Log.Trace.Assert(lRangeCoords.Top > 0)
        Log.Trace.Assert(lRangeCoords.Bottom > 0)
        Log.Trace.Assert(lRangeCoords.Left > 0)
        Log.Trace.Assert(lRangeCoords.Right > 0)

        pCoordinates = lRangeCoords

    End Sub

    ''' <summary>
    ''' The getter folds every cell's format into one with AddFormat. After each cell, any cell
    ''' style or text style still missing is taken from that cell. The setter hands the same value
    ''' to each cell.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            Dim lFormat As RDFormat
            Dim lMergedFormat As New RDFormat(Nothing)
            Dim Entry As DictionaryEntry
            For Each Entry In GetChildCollection()
                lFormat = cRDCell(Entry.Value).Format
                lMergedFormat.AddFormat(lFormat)
                If Not lMergedFormat.HasCellStyle Then
                    lMergedFormat.CellStyle = lFormat.CellStyle
                End If
                If Not lMergedFormat.HasTextStyle Then
                    lMergedFormat.TextStyle = lFormat.TextStyle
                End If
            Next
            Return lMergedFormat
        End Get
        Set(ByVal value As RDFormat)
            Dim Entry As DictionaryEntry
            For Each Entry In GetChildCollection()
                cRDCell(Entry.Value).Format = value
            Next
        End Set
    End Property

    ''' <summary>
    ''' Works like Format but reads each cell's FormatForToolbarCommands, merged with the same
    ''' fill-missing-styles rule.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lFormat As RDFormat
            Dim lMergedFormat As New RDFormat(Nothing)
            Dim Entry As DictionaryEntry
            For Each Entry In GetChildCollection()
                lFormat = cRDCell(Entry.Value).FormatForToolbarCommands
                lMergedFormat.AddFormat(lFormat)
                If Not lMergedFormat.HasCellStyle Then
                    lMergedFormat.CellStyle = lFormat.CellStyle
                End If
                If Not lMergedFormat.HasTextStyle Then
                    lMergedFormat.TextStyle = lFormat.TextStyle
                End If
            Next
            Return lMergedFormat
        End Get
    End Property

    ''' <summary>
    ''' Cell formats are read with eventing off, and events are attached only once to the merged
    ''' result. Styles the cell or component supplies itself win over fallback styles. If no cell
    ''' supplies one, the first available style is used. Only when no cell has any style is a new
    ''' empty Custom cell style or Head text style created. This guarantees both styles exist for
    ''' the asserts below.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property ToolbarFormat(Optional ByVal iWithEventing As Boolean = True) As RDFormat
        Get
            Dim lFormat As New RDFormat
            Dim Entry As DictionaryEntry
            Dim lCompleteFormat As RDFormat
            Dim lCellStyle As RDCellStyle = Nothing
            Dim lTextStyle As RDTextStyle = Nothing
            For Each Entry In GetChildCollection()
                lCompleteFormat = cRDCell(Entry.Value).ToolbarFormat(False)
                lFormat.AddFormat(lCompleteFormat)
                ' isCellStyleFromCell and isTextStyleFromComponent pick out styles set on the
                ' element itself, so these take priority for the toolbar.
                If Not lFormat.HasCellStyle AndAlso lCompleteFormat.isCellStyleFromCell Then
                    lFormat.CellStyle = lCompleteFormat.CellStyle
                End If
                If Not lFormat.HasTextStyle AndAlso lCompleteFormat.isTextStyleFromComponent Then
                    lFormat.TextStyle = lCompleteFormat.TextStyle
                End If
                ' These remember the first style any cell has, whatever its source, as a fallback
                ' for when no cell has its own.
                If lCellStyle Is Nothing AndAlso lCompleteFormat.HasCellStyle Then
                    lCellStyle = lCompleteFormat.CellStyle
                End If
                If lTextStyle Is Nothing AndAlso lCompleteFormat.HasTextStyle Then
                    lTextStyle = lCompleteFormat.TextStyle
                End If

            Next

            If Not lFormat.HasCellStyle Then
                If lCellStyle Is Nothing Then
                    lCellStyle = New RDCellStyle(False, RDbFormat.eStyleContext.Custom, "")
                End If
                lFormat.CellStyle = lCellStyle
            End If

            If Not lFormat.HasTextStyle Then
                If lTextStyle Is Nothing Then
                    lTextStyle = New RDTextStyle(False, RDbFormat.eStyleContext.Head, "")
                End If
                lFormat.TextStyle = lTextStyle
            End If
            Log.Debug.Assert(lFormat.HasCellStyle)
            Log.Debug.Assert(lFormat.HasTextStyle)

            ' Setting the owner to the range, not to a cell, makes later edits through this format
            ' refer back to the whole range.
            lFormat.OwnerElement = Me

            If iWithEventing Then
                AddEventsToFormat(lFormat)
            End If

            Return lFormat
        End Get
    End Property

    ''' <summary>
    ''' Merges each cell's MasterFormat and fills any missing cell style or text style from the
    ''' current cell. The result is owned by this range.
    ''' </summary>
    Public Overrides ReadOnly Property MasterFormat() As RDFormat
        Get
            Dim lFormat As RDFormat
            Dim lMergedFormat As New RDFormat
            Dim Entry As DictionaryEntry
            For Each Entry In GetChildCollection()
                lFormat = cRDCell(Entry.Value).MasterFormat
                lMergedFormat.AddFormat(lFormat)
                If Not lMergedFormat.HasCellStyle Then
                    lMergedFormat.CellStyle = lFormat.CellStyle
                End If
                If Not lMergedFormat.HasTextStyle Then
                    lMergedFormat.TextStyle = lFormat.TextStyle
                End If
                lMergedFormat.AddFormat(lFormat)
            Next
            lMergedFormat.OwnerElement = Me
            Return lMergedFormat
        End Get
    End Property

    ''' <summary>
    ''' A range has no format of its own. Every read returns a new empty RDFormat, and writing is
    ''' refused with a debug failure.
    ''' </summary>
    Public Overrides Property OwnFormat() As RDFormat
        Get
            Return New RDFormat(Nothing)
        End Get
        Set(ByVal value As RDFormat)
            Log.Debug.Fail("Not supported")
        End Set
    End Property


    ''' <summary>
    ''' Unlike Format, this fills missing styles from each cell before AddFormat runs for that cell,
    ''' and it sets the range as owner of the result.
    ''' </summary>
    Public Overrides ReadOnly Property MergedFormat() As RDFormat
        Get
            Dim lFormat As RDFormat
            Dim lMergedFormat As New RDFormat
            Dim lEntry As DictionaryEntry
            For Each lEntry In GetChildCollection()
                lFormat = cRDCell(lEntry.Value).MergedFormat
                If Not lMergedFormat.HasCellStyle Then
                    lMergedFormat.CellStyle = lFormat.CellStyle
                End If
                If Not lMergedFormat.HasTextStyle Then
                    lMergedFormat.TextStyle = lFormat.TextStyle
                End If
                lMergedFormat.AddFormat(lFormat)
            Next
            lMergedFormat.OwnerElement = Me
            Return lMergedFormat
        End Get
    End Property

    ''' <summary>
    ''' Puts a border only on the outside edge of the range. Left and Right go to one cell per row;
    ''' Top goes to every cell of the first row and Bottom to every cell of the last. The column
    ''' loops start at StartCoord(Left), so a Left of 0 begins at column 1.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
        ByVal lStyle As RDCellStyle.eBorderStyle, _
        ByVal lWidth As Integer, _
        ByVal lColor As Color, _
        ByVal lPadding As Integer, _
        Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
        Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
        Optional ByVal lUserDefinedBorderColor As Boolean = True, _
        Optional ByVal lUserDefinedPadding As Boolean = True)
        Dim lRows As RDRows = GetRows
        Dim lCell As RDCell
        Dim lRow As RDRow
        Dim lCell1 As RDCell
        Dim lRow1 As RDRow
        Dim lRow2 As RDRow
        Dim lCell4 As RDCell
        Dim ll As Integer
        Dim lCell5 As RDCell
        Dim lRow3 As RDRow
        Dim lc As Integer
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Left
                For Each lRow In lRows.Values
                    ' Cells are looked up by column index within each row, so this assumes every
                    ' row of the range has a cell at that column.
                    lCell = cRDCell(lRow.getCells(StartCoord(GetCoordinates.Left)))
                    lCell.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, _
                                            lStyle, _
                                            lWidth, _
                                            lColor, _
                                            lPadding, _
                                            lUserDefinedBorderStyle, _
                                            lUserDefinedBorderWidth, _
                                            lUserDefinedBorderColor, _
                                            lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Right
                For Each lRow1 In lRows.Values
                    lCell1 = cRDCell(lRow1.getCells(GetCoordinates.Right))
                    lCell1.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, _
                                             lStyle, _
                                             lWidth, _
                                             lColor, _
                                             lPadding, _
                                             lUserDefinedBorderStyle, _
                                             lUserDefinedBorderWidth, _
                                             lUserDefinedBorderColor, _
                                             lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Top
                ' The Count guard skips Top and Bottom for a range with no rows, because lRows(1)
                ' or lRows(Count) would not exist.
                If lRows.Count > 0 Then
                    lRow2 = cRDRow(lRows(1))
                    For ll = StartCoord(GetCoordinates.Left) To GetCoordinates.Right
                        lCell4 = cRDCell(lRow2.getCells(ll))
                        lCell4.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, _
                                                 lStyle, _
                                                 lWidth, _
                                                 lColor, _
                                                 lPadding, _
                                                 lUserDefinedBorderStyle, _
                                                 lUserDefinedBorderWidth, _
                                                 lUserDefinedBorderColor, _
                                                 lUserDefinedPadding)
                    Next
                End If
            Case RDReportCommon.eBorderOrientation.Bottom
                If lRows.Count > 0 Then
                    lRow3 = cRDRow(lRows(lRows.Count))
                    For lc = StartCoord(GetCoordinates.Left) To GetCoordinates.Right
                        lCell5 = cRDCell(lRow3.getCells(lc))
                        lCell5.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, _
                                                 lStyle, _
                                                 lWidth, _
                                                 lColor, _
                                                 lPadding, _
                                                 lUserDefinedBorderStyle, _
                                                 lUserDefinedBorderWidth, _
                                                 lUserDefinedBorderColor, _
                                                 lUserDefinedPadding)
                    Next
                End If
            ' All and None both run the four sides in the order Top, Bottom, Left, Right, with the
            ' same style arguments. The style values decide what is drawn.
            Case RDReportCommon.eBorderOrientation.All, _
                 RDReportCommon.eBorderOrientation.None

                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, _
                                  lStyle, _
                                  lWidth, _
                                  lColor, _
                                  lPadding, _
                                  lUserDefinedBorderStyle, _
                                  lUserDefinedBorderWidth, _
                                  lUserDefinedBorderColor, _
                                  lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, _
                                  lStyle, _
                                  lWidth, _
                                  lColor, _
                                  lPadding, _
                                  lUserDefinedBorderStyle, _
                                  lUserDefinedBorderWidth, _
                                  lUserDefinedBorderColor, _
                                  lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, _
                                  lStyle, _
                                  lWidth, _
                                  lColor, _
                                  lPadding, _
                                  lUserDefinedBorderStyle, _
                                  lUserDefinedBorderWidth, _
                                  lUserDefinedBorderColor, _
                                  lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, _
                                  lStyle, _
                                  lWidth, _
                                  lColor, _
                                  lPadding, _
                                  lUserDefinedBorderStyle, _
                                  lUserDefinedBorderWidth, _
                                  lUserDefinedBorderColor, _
                                  lUserDefinedPadding)

            Case Else
                Log.Trace.Fail("NI")
        End Select
    End Sub

    ''' <summary>
    ''' Draws borders between the cells of the range rather than around it. Left and Right are
    ''' passed to each row's own ApplyInternalBorders. Top and Bottom are set as row edges, skipping
    ''' the outer row on that side.
    ''' </summary>
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                      ByVal lStyle As RDCellStyle.eBorderStyle, _
                      ByVal lWidth As Integer, _
                      ByVal lColor As Color, _
                      ByVal lPadding As Integer, _
                      Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                      Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                      Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                      Optional ByVal lUserDefinedPadding As Boolean = True)
        Dim lRows As RDRows = GetRows
        Dim lRow As RDRow
        Dim lRow1 As RDRow
        Dim ll As Integer
        Dim lc As Integer
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Left
                For Each lRow In lRows.Values
                    lRow.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Left, _
                                              lStyle, _
                                              lWidth, _
                                              lColor, _
                                              lPadding, _
                                              lUserDefinedBorderStyle, _
                                              lUserDefinedBorderWidth, _
                                              lUserDefinedBorderColor, _
                                              lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Right
                For Each lRow1 In lRows.Values

                    lRow1.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Right, _
                                               lStyle, _
                                               lWidth, _
                                               lColor, _
                                               lPadding, _
                                               lUserDefinedBorderStyle, _
                                               lUserDefinedBorderWidth, _
                                               lUserDefinedBorderColor, _
                                               lUserDefinedPadding)

                Next

            Case RDReportCommon.eBorderOrientation.Top
                ' Internal top lines skip the first row. With three rows, rows 2 and 3 get a top
                ' border and row 1 is left as the range's outer edge. A single-row range runs no
                ' iterations.
                For ll = 2 To lRows.Count
                        cRDRow(lRows(ll)).ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, _
                                                            lStyle, _
                                                            lWidth, _
                                                            lColor, _
                                                            lPadding, _
                                                            lUserDefinedBorderStyle, _
                                                            lUserDefinedBorderWidth, _
                                                            lUserDefinedBorderColor, _
                                                            lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Bottom
                ' This mirrors the Top case: with three rows, rows 1 and 2 get a bottom border and
                ' the last row's outer edge is left unchanged.
                For lc = 1 To lRows.Count - 1
                        cRDRow(lRows(lc)).ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, _
                                                            lStyle, _
                                                            lWidth, _
                                                            lColor, _
                                                            lPadding, _
                                                            lUserDefinedBorderStyle, _
                                                            lUserDefinedBorderWidth, _
                                                            lUserDefinedBorderColor, _
                                                            lUserDefinedPadding)
                Next

            Case Else
                Log.Trace.Fail("NI")
        End Select
    End Sub

    ''' <summary>
    ''' Clamps a coordinate to at least 1, so a 0 from a header selection can be used as a column
    ''' index.
    ''' </summary>
    Private Function StartCoord(ByVal iCoord As Integer) As Integer
        Return Math.Max(iCoord, 1)
    End Function

    Public Overrides Property Name() As String
        Get
            Log.Debug.Fail("NIY")
            Return Nothing
        End Get
        Set(ByVal value As String)
            Log.Debug.Fail("NIY")
        End Set
    End Property

    Public Overrides Property Parent() As IRD_Element
        Get
            Return Nothing
        End Get
        Set(ByVal value As IRD_Element)
            Log.Debug.Fail("NIY")
        End Set
    End Property

    Public Overrides Property DisplayString() As String
        Get
            Return "Range"
        End Get
        Set(ByVal value As String)
            Log.Debug.Fail("NIY")
        End Set
    End Property

    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    ''' <summary>
    ''' Returns the size stored at construction. A range cannot be resized by assignment.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal lSetValue As Integer)
            Log.Debug.Fail("not applicable")
        End Set
    End Property

    Public Overrides Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal lSetValue As Integer)
            Log.Debug.Fail("not applicable")
        End Set
    End Property

    Public Overrides ReadOnly Property GetTreenode() As TreeNodeAdv
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    ''' <summary>
    ''' The cells of the range are its children, so the shared DictionaryEntry loops in this class
    ''' iterate pCells.
    ''' </summary>
    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pCells
        End Get
    End Property

    ''' <summary>
    ''' A range belongs to the block of its first cell. An empty range has no block, so callers that
    ''' dereference the result need a non-empty range.
    ''' </summary>
    Public Overrides ReadOnly Property GetCorrespondingBlock() As RDBlock
        Get
            If pCells.Count > 0 Then
                Return cRDCell(pCells.GetByIndex(0)).GetCorrespondingBlock
            Else
                Return Nothing
            End If

        End Get
    End Property

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    ''' <summary>
    ''' Returns each distinct parent row in cell order. A row is added whenever a cell's parent
    ''' differs from the previous cell's parent. This depends on pCells keeping the cells of one row
    ''' together; otherwise the same row would be added again.
    ''' </summary>
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Dim lrows As New RDRows
            Dim lParentRow As RDRow = Nothing
            Dim lNewRow As RDRow = Nothing
            Dim ll As Integer

            For ll = 1 To pCells.Count

                lNewRow = cRDRow(cRDCell(pCells(ll)).Parent)

                If lParentRow IsNot lNewRow Then
                    lParentRow = lNewRow
                    lrows.Add(lNewRow)
                End If
            Next
            Return lrows
        End Get

    End Property

    ''' <summary>
    ''' Builds one column object per column index from max(Left,1) to Right. Each column collects
    ''' the cells whose Left edge equals that index. For Left 0 and Right 3 this gives columns 1, 2
    ''' and 3. A cell spanning several columns appears only in the column of its left edge.
    ''' </summary>
    Public Overrides ReadOnly Property GetColumns() As RDColumns
        Get
            Dim lnumbercols As Integer = pCoordinates.Right - Math.Max(pCoordinates.Left, 1) + 1
            Dim lnumberrows As Integer = pCoordinates.Bottom - Math.Max(pCoordinates.Top, 1) + 1
            Dim lcolstartcoord As Integer = Math.Max(pCoordinates.Left, 1)
            Dim lcell As RDCell
            Dim llrcols As Integer
            Dim lcolindex As Integer
            Dim lLastcolumn As RDColumn = Nothing
            Dim lrdcolumns As New RDColumns
            llrcols = 1
            For lcolindex = llrcols To lnumbercols
                Dim lColumnPosition As Integer = lcolstartcoord + lcolindex - 1
                lLastcolumn = New RDColumn(lColumnPosition)

                Dim lcc As Integer

                ' Every cell is scanned once for each column, so the cost is the column count
                ' times the cell count.
                For lcc = 1 To pCells.Count
                    lcell = cRDCell(pCells(lcc))
                    If lcell.GetCoordinates.Left = lColumnPosition Then
                        lLastcolumn.AddCell(lcell)
                    End If
                Next
                lrdcolumns.Add(lLastcolumn)
            Next

            Log.Trace.Assert(lrdcolumns.Count = lnumbercols)
            Return lrdcolumns
        End Get
    End Property

    Public Overrides ReadOnly Property SectionType() As String
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    Public Overrides ReadOnly Property DataProviderId() As Integer
        Get
            Return -1
        End Get
    End Property

    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanCopy() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Any non-null element counts as a paste target here. Whether the shapes actually match is
    ''' checked later in ProcessInternalPaste.
    ''' </summary>
    Public ReadOnly Overrides Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            If iElement Is Nothing Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanInsert() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the range spans more than one row (Bottom - Top + 1 &gt; 1), because only
    ''' then are there lines between rows.
    ''' </summary>
    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Dim lColumnCount As Integer
            lColumnCount = pCoordinates.Bottom - pCoordinates.Top + 1
            If lColumnCount > 1 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the range spans more than one column (Right - Left + 1 &gt; 1).
    ''' </summary>
    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Dim lRowCount As Integer
            lRowCount = pCoordinates.Right - pCoordinates.Left + 1
            If lRowCount > 1 Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Once any cell reports components, lResult stays True. The result is therefore True if at
    ''' least one cell has components, and False for an empty range.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Dim lResult As Boolean
            Dim lEntry As DictionaryEntry
            Dim lRDElement As RDbElement
            For Each lEntry In GetChildCollection()
                lRDElement = cRDbElement(lEntry.Value)
                If Not lResult AndAlso _
                   Not lRDElement.HasComponents Then
                    lResult = False
                Else
                    lResult = True
                End If
            Next
            Return lResult
        End Get
    End Property

    ''' <summary>
    ''' Uses the same accumulation as HasComponents: True as soon as any cell reports merged cells.
    ''' </summary>
    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim lResult As Boolean
            Dim lEntry As DictionaryEntry
            Dim lRDElement As RDbElement
            For Each lEntry In GetChildCollection()
                lRDElement = cRDbElement(lEntry.Value)
                If Not lResult AndAlso _
                   Not lRDElement.HasMergedCells Then
                    lResult = False
                Else
                    lResult = True
                End If
            Next
            Return lResult
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first merge-master cell it finds. False for an empty range.
    ''' </summary>
    Public ReadOnly Property HasMergedMasterCells() As Boolean
        Get
            Dim lResult As Boolean = False
            For Each lEntry As DictionaryEntry In GetChildCollection()
                If cRDCell(lEntry.Value).isMergedMaster Then
                    lResult = True
                    Exit For
                End If
            Next
            Return lResult
        End Get
    End Property


    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As XmlElement)
        Log.Debug.Fail("NIY")
    End Sub

    Public Overrides Sub Deserialize(ByVal iNode As XmlElement, _
                                     ByVal iClone As Boolean, _
                                     ByVal iParent As RDbElement)
        Log.Debug.Fail("NIY")
    End Sub

    Public Overrides ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Log.Debug.Fail("NIY")
        End Get
    End Property

    ''' <summary>
    ''' Clones each cell, with sub-objects when requested, and builds a new range from the clones
    ''' with this range's coordinates, width and height. The new range shares no cells with the
    ''' original.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim lNewRange As RDRange
        Dim lCells As New RDCells
        Dim lEntry As DictionaryEntry
        Dim lCell As RDCell
        Dim lNewCell As RDCell
        For Each lEntry In GetChildCollection
            lCell = cRDCell(lEntry.Value)
            lNewCell = cRDCell(lCell.Clone(iWithSubObjects))
            lCells.Add(lNewCell)
        Next
        lNewRange = New RDRange(GetCoordinates, lCells, Width, Height)
        Return lNewRange
    End Function

    Public Overrides ReadOnly Property ChangePosition() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides Property PositionInCollection() As Integer
        Get
            Log.Debug.Fail("NIY")
        End Get
        Set(ByVal value As Integer)
            Log.Debug.Fail("NIY")
        End Set
    End Property

    Public Overrides Sub setCoordinates(ByVal top As Integer, ByVal left As Integer)
        Log.Debug.Fail("NIY")
    End Sub

    Public Overrides Sub SetPositionInCollection(ByVal iPosition As Integer)
        Log.Debug.Fail("NIY")
    End Sub

    ''' <summary>
    ''' Fills only those ByRef arguments that are Nothing on entry, so callers must pass Nothing to
    ''' get a fresh result. The first cell seeds all four corners. For a 2×2 grid A(1,1) B(1,2)
    ''' C(2,1) D(2,2): B has a larger Right, so it becomes right-top and right-bottom. C has a
    ''' larger Bottom, so it becomes left-bottom and right-bottom. D has a larger Right than C, so
    ''' it becomes right-bottom. The result is A, C, B, D.
    ''' </summary>
    Public Sub GetCornerCells(ByRef lLeftTop As RDCell, _
                              ByRef lLeftBottom As RDCell, _
                              ByRef lRightTop As RDCell, _
                              ByRef lRightBottom As RDCell)
        Dim lCell As RDCell
        Dim lEntry As DictionaryEntry
        For Each lEntry In GetChildCollection()
            lCell = cRDCell(lEntry.Value)
            If lLeftTop Is Nothing Then
                lLeftTop = lCell
            End If
            If lRightTop Is Nothing Then
                lRightTop = lCell
            End If
            If lLeftBottom Is Nothing Then
                lLeftBottom = lCell
            End If
            If lRightBottom Is Nothing Then
                lRightBottom = lCell
            End If

            ' Left-top is never moved, so this relies on the first cell being the top-left one. A
            ' cell above or left of it only raises a debug failure.
            If lCell.GetCoordinates.Top < lLeftTop.GetCoordinates.Top OrElse _
                lCell.GetCoordinates.Left < lLeftTop.GetCoordinates.Left Then
                Log.Debug.Fail("should not happend")
            End If
            If lCell.GetCoordinates.Right > lRightTop.GetCoordinates.Right Then
                If lCell.GetCoordinates.Top < lRightTop.GetCoordinates.Top Then
                    Log.Debug.Fail("should not happend")
                End If
                lRightTop = lCell
            End If

            If lCell.GetCoordinates.Bottom > lLeftBottom.GetCoordinates.Bottom Then
                If lCell.GetCoordinates.Left > lLeftBottom.GetCoordinates.Left Then
                    Log.Debug.Fail("should not happend")
                End If
                lLeftBottom = lCell
            End If

            ' Right-bottom moves to a cell that is either lower or further right. Because the
            ' cells arrive row by row, the last cell visited ends up as the final choice.
            If lCell.GetCoordinates.Bottom > lRightBottom.GetCoordinates.Bottom Then
                lRightBottom = lCell
            End If
            If lCell.GetCoordinates.Right > lRightBottom.GetCoordinates.Right Then
                lRightBottom = lCell
            End If
        Next
        Log.Trace.Assert(lLeftTop IsNot Nothing)
        Log.Trace.Assert(lLeftBottom IsNot Nothing)
        Log.Trace.Assert(lRightTop IsNot Nothing)
        Log.Trace.Assert(lRightBottom IsNot Nothing)
    End Sub

    ''' <summary>
    ''' The menu shows Merge Cells (only when CanMerge allows it), Delete Contents, a separator, and
    ''' then the format items. Those items are moved one by one from the toolbar format's restricted
    ''' menu, so they keep their order.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        Dim lbarmenuitem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = Nothing
        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")
        If CanMerge Then
            lbarmenuitem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lbarmenuitem.Text = RDCommon.GetTextFromBW("266", "Merge Cells")  ' "Merge Cells"
            AddHandler lbarmenuitem.Click, AddressOf ContextMenuMergeRange_Event
            pContextMenu.ParentBarItem.Items.Add(lbarmenuitem)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        lbarmenuitem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lbarmenuitem.Text = RDCommon.GetTextFromBW("456", "Delete Contents") & "..." ' "Delete Contents"
        AddHandler lbarmenuitem.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lbarmenuitem)

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        Dim lFormat As RDFormat = Me.ToolbarFormat

        Dim lCanEditTextstyle As Boolean = True

        ' Text-style entries are offered only when at least one cell of the range holds
        ' components.
        If Me.HasComponents = False Then
            lCanEditTextstyle = False
        End If
        lFormat.CanEditTextStyle = lCanEditTextstyle

        If lFormat IsNot Nothing Then
            Dim lpopupmenu1 As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
            lpopupmenu1 = lFormat.getContextMenuRestricted(True, lCanEditTextstyle, True)

            ' Each item is removed from the temporary menu before it is added here, always taking
            ' index 0, which keeps the original order. The loop ends once the temporary menu is
            ' empty.
            While lpopupmenu1.ParentBarItem.Items.Count > 0
                Dim litem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                litem = lpopupmenu1.ParentBarItem.Items(0)
                lpopupmenu1.ParentBarItem.Items.Remove(litem)
                pContextMenu.ParentBarItem.Items.Add(litem)
            End While


        End If
        ' When trace recording is on, the menu is registered under the block position and a
        ' "Top-Left-Bottom-Right" coordinate string, for example "2-1-3-4".
        If RDCommon.Trace.Recorder.RecordTrace Then
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "RANGE", Me.GetCorrespondingBlock.PositionInCollection.ToString(), "X", String.Concat(GetCoordinates.Top.ToString, "-", GetCoordinates.Left.ToString, "-", GetCoordinates.Bottom.ToString, "-", GetCoordinates.Right.ToString))
        End If
    End Sub

    ''' <summary>
    ''' Merges the range and asks for a format, layout and contents redraw of its block. Any
    ''' exception is logged instead of reaching the menu.
    ''' </summary>
    Public Sub ContextMenuMergeRange_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lException As Exception
        Try
            Me.Merge()
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.FormatOnly Or RDCommon.RedrawMode.LayoutQadded Or RDCommon.RedrawMode.ContentsOnly, Me.GetCorrespondingBlock)
        Catch lException
            Log.Trace.Exception(lException)
        End Try
    End Sub

    ''' <summary>
    ''' Merging is refused for a single cell, when any cell is already a merged non-master cell,
    ''' when the cells span more than one row pattern, or when more than one merge master is
    ''' present. An exception is logged and leaves the property at its default of False.
    ''' </summary>
    Public ReadOnly Property CanMerge() As Boolean
        Get
            Try

                ' check if range is merged
                Dim parentrowpatternstestguids As New Hashtable
                Dim mastercells As New RDCells
                Dim mergedMasterFound As Boolean = False
                If pCells.Count = 1 Then
                    Return False
                End If
                For Each lcell As RDCell In pCells.Values
                    If lcell.isMerged Then
                        Return False
                    End If
                    If lcell.isMergedMaster Then
                        mastercells.Add(lcell)
                    End If
                    Dim lparentrowpattern As RDRowpattern = lcell.GetRowPattern
                    ' Row patterns are keyed by Guid, so several cells from one pattern count
                    ' once. A second distinct Guid ends the check early with False.
                    If parentrowpatternstestguids.ContainsKey(lparentrowpattern.Guid) = False Then
                        parentrowpatternstestguids.Add(lparentrowpattern.Guid, lparentrowpattern)
                    End If
                    If mergedMasterFound = False Then
                        If lcell.isMerged = False Then
                            mergedMasterFound = True
                        End If
                    End If
                    If parentrowpatternstestguids.Count > 1 Then
                        Return False
                    End If
                Next

                If parentrowpatternstestguids.Count > 1 OrElse mergedMasterFound = False Then
                    Return False
                End If

                If mastercells.Count > 1 Then
                    Return False
                End If

                Return True

            Catch ex As Exception
                Log.Debug.Exception(ex)

            End Try
        End Get
    End Property

    ''' <summary>
    ''' The master is the first cell, replaced by any later cell with a smaller Top or Left. The
    ''' master is marked as merged into itself first, and then every other cell is pointed at it. An
    ''' empty range has no master. The menu path avoids that case, because CanMerge returns False
    ''' for zero or one cell.
    ''' </summary>
    Public Sub Merge()
        Dim lnewMastercell As RDCell = Nothing
        Dim lcell As RDCell

        For Each lcell In pCells.Values
            If lnewMastercell Is Nothing Then
                lnewMastercell = lcell
            Else
                If lcell.GetCoordinates.Top < lnewMastercell.GetCoordinates.Top OrElse
                    lcell.GetCoordinates.Left < lnewMastercell.GetCoordinates.Left Then
                    lnewMastercell = lcell
                End If
            End If
        Next
        lnewMastercell.SetMerged(lnewMastercell)

        For Each lcell In pCells.Values
            If lcell IsNot lnewMastercell Then
                lcell.SetMerged(lnewMastercell)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wraps this range in a selection and places it on the clipboard. The cut flag decides whether
    ''' a later paste moves or copies.
    ''' </summary>
    Public Overrides Sub Copy(ByVal iCutMode As Boolean)
        Dim lselection As New RDSelection(Me)
        RDClipBoard.SetClipBoardEntry(lselection, iCutMode)
    End Sub

    ''' <summary>
    ''' Turns the clipboard selection into a source range and passes it to ProcessInternalPaste,
    ''' with this range as the target. A copied component becomes a one-cell range at its element's
    ''' coordinates. A copied cell becomes the block's cells inside its coordinates.
    ''' </summary>
    Public Overrides Sub Paste(ByVal iElement As RDSelection, _
                               ByVal iCut As Boolean, _
                               ByVal iOnlyContents As Boolean)
        If iElement.Type = RDSelection.myType.Singleonly Then
            Log.Trace.Assert(Not TypeOf (iElement.RDElement) Is RDRange)
            If RDClipBoard.IsComponentCopy Then
                ProcessInternalPaste(New RDRange(cRDCell(iElement.RDElement), iElement.RDElement.GetCoordinates), iCut, iOnlyContents)
            Else
                ProcessInternalPaste(New RDRange(iElement.RDElement.GetCoordinates, iElement.GetCorrespondingBlock), iCut, iOnlyContents)
            End If

        ElseIf iElement.Type = RDSelection.myType.Range Then
            If TypeOf (iElement.RDElement) Is RDRange Then
                ProcessInternalPaste(cRDRange(iElement.RDElement), iCut, iOnlyContents)
            Else
                Log.Trace.Fail("NI")
            End If

        ElseIf iElement.Type = RDSelection.myType.NonContiguous Then
                Log.Trace.Fail("NI")
        End If
    End Sub

    ''' <summary>
    ''' iInsertionRange is the clipboard source and Me is the target. Nothing changes unless all
    ''' four checks pass: equal cell count, equal size, no overlap within the same block, and
    ''' acceptance of every component. Cells are then paired by index (first with first, and so on),
    ''' so both ranges must list their cells in the same order.
    ''' </summary>
    Private Sub ProcessInternalPaste(ByVal iInsertionRange As RDRange, _
                                     ByVal iCut As Boolean, _
                                     ByVal iOnlyContents As Boolean)
        If iInsertionRange.GetChildCollection.Count <> Me.GetChildCollection.Count Then
            Message.Error("", _
                          RDCommon.GetTextFromBW("M11", "Selected area does not equal to the selection in clipboard.") & vbCrLf & RDCommon.GetTextFromBW("767", "Action could not be performed"))
            Exit Sub
        End If
        If Not iInsertionRange.Size.Width = Me.Size.Width OrElse _
           Not iInsertionRange.Size.Height = Me.Size.Height Then
            Message.Error("", _
                          RDCommon.GetTextFromBW("M11", "Selected area does not equal to the selection in clipboard.") & vbCrLf & RDCommon.GetTextFromBW("767", "Action could not be performed"))
            Exit Sub
        End If

        ' The overlap test runs only within one block. It rejects when one of the target's top or
        ' bottom edges falls inside the source's row span and one of its left or right edges falls
        ' inside the source's column span. Example: source rows 2–4, cols 1–2, target rows 3–5,
        ' cols 2–3: row 3 and column 2 are both inside, so the paste is refused.
        If iInsertionRange.GetCorrespondingBlock Is Me.GetCorrespondingBlock Then
            Dim lLeftTop1 As RDCell = Nothing
            Dim lLeftBottom1 As RDCell = Nothing
            Dim lRightTop1 As RDCell = Nothing
            Dim lRightBottom1 As RDCell = Nothing
            Me.GetCornerCells(lLeftTop1, lLeftBottom1, lRightTop1, lRightBottom1)
            Dim lLeftTop2 As RDCell = Nothing
            Dim lLeftBottom2 As RDCell = Nothing
            Dim lRightTop2 As RDCell = Nothing
            Dim lRightBottom2 As RDCell = Nothing
            iInsertionRange.GetCornerCells(lLeftTop2, lLeftBottom2, lRightTop2, lRightBottom2)

            If (Me.IsInBetween(lLeftTop1.GetCoordinates.Top, lLeftTop2.GetCoordinates.Top, lLeftBottom2.GetCoordinates.Bottom) OrElse _
                 Me.IsInBetween(lLeftBottom1.GetCoordinates.Bottom, lLeftTop2.GetCoordinates.Top, lLeftBottom2.GetCoordinates.Bottom)) AndAlso _
               (Me.IsInBetween(lLeftTop1.GetCoordinates.Left, lLeftTop2.GetCoordinates.Left, lRightTop2.GetCoordinates.Right) OrElse _
                Me.IsInBetween(lRightTop1.GetCoordinates.Right, lLeftTop2.GetCoordinates.Left, lRightTop2.GetCoordinates.Right)) Then
                Message.Error("", _
                  RDCommon.GetTextFromBW("M12", "Selected area and selection in clipboard contains same cells.") & vbCrLf & RDCommon.GetTextFromBW("767", "Action could not be performed"))
                Exit Sub
            End If
        End If

        ' This pre-pass asks each target cell, through its default member, whether it takes every
        ' component of the paired source cell. A single refusal aborts before anything is changed,
        ' so a paste never stops halfway at this stage.
        Dim lCellAlreadyExists As RDCell
        Dim lFound As Boolean = True
        For ll As Integer = 1 To Me.GetChildCollection.Count
            lCellAlreadyExists = cRDCell(Me.GetChildCollection.Item(ll))
            Dim lInsertionCell As RDCell = cRDCell(iInsertionRange.GetChildCollection.Item(ll))
            For Each Entry As DictionaryEntry In lInsertionCell.GetChildCollection
                Dim lCellComponent As RDCellComponent = cRDCellComponent(Entry.Value)
                If Not lCellAlreadyExists(lCellComponent) Then
                    Message.Error("", _
                                  RDCommon.GetTextFromBW("776", "Could not paste all fields.") & vbCrLf & RDCommon.GetTextFromBW("767", "Action could not be performed"))
                    Exit Sub
                End If
            Next
        Next
        ' Pasting a copied component never transfers cell formats; only contents are moved.
        If RDClipBoard.IsComponentCopy Then
            iOnlyContents = True
        End If
        For ll As Integer = 1 To Me.GetChildCollection.Count
            lCellAlreadyExists = cRDCell(Me.GetChildCollection.Item(ll))
            Dim lInsertionCell As RDCell = cRDCell(iInsertionRange.GetChildCollection.Item(ll))
            ' For a cut, the target takes the source's visible format, the components are moved,
            ' and the source format is cleared afterwards. The format is read before it is
            ' cleared.
            If iCut Then
                If Not iOnlyContents Then
                    lCellAlreadyExists.Format = lInsertionCell.VisibleFormat
                End If
                ' DoComponentsCopy removes each moved component from the source cell, so the loop
                ' keeps taking item 1 until the source cell is empty. A For Each over a collection
                ' that shrinks during the loop could not be used here.
                While lInsertionCell.GetChildCollection.Count > 0
                    Dim lCellComponent As RDCellComponent = cRDCellComponent(lInsertionCell.GetChildCollection.Item(1))
                    lFound = lFound AndAlso Me.DoComponentsCopy(lInsertionCell, lCellAlreadyExists, lCellComponent, iCut)
                End While
                If Not iOnlyContents Then
                    lInsertionCell.Format = Nothing
                End If
            Else
                If Not iOnlyContents Then
                    lCellAlreadyExists.Format = lInsertionCell.VisibleFormat
                End If
                For Each Entry As DictionaryEntry In lInsertionCell.GetChildCollection
                    Dim lCellComponent As RDCellComponent = cRDCellComponent(Entry.Value)
                    lFound = lFound AndAlso Me.DoComponentsCopy(lInsertionCell, lCellAlreadyExists, lCellComponent, iCut)
                Next
            End If
        Next
        If lFound = False Then
            Log.Debug.Fail("should not come here")
            Message.Warning("", _
                                             RDCommon.GetTextFromBW("776", "Could not paste all fields."))
        End If
        ' After a cut of a single component, the original is also removed from its parent cell by
        ' Guid. Both the target block and a different source block are then redrawn.
        If iCut Then
            If RDClipBoard.IsComponentCopy Then
                Log.Trace.Assert(RDClipBoard.OriginalComponentForCut IsNot Nothing)
                cRDCell(RDClipBoard.OriginalComponentForCut.Parent).RemoveComponentFromCollectionByGUID(RDClipBoard.OriginalComponentForCut.Guid)
            End If

            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.LayoutQadded Or RDCommon.RedrawMode.FormatOnly Or RDCommon.RedrawMode.ContentsOnly, Me.GetCorrespondingBlock)
            If iInsertionRange.GetCorrespondingBlock IsNot Me.GetCorrespondingBlock Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.LayoutQadded Or RDCommon.RedrawMode.FormatOnly Or RDCommon.RedrawMode.ContentsOnly, iInsertionRange.GetCorrespondingBlock)
            End If
        Else
            ' For a copy, the redraw also asks for a table rebuild, and a different source block
            ' is redrawn as well.
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.FormatOnly Or RDCommon.RedrawMode.LayoutQadded Or RDCommon.RedrawMode.ContentsOnly Or RDCommon.RedrawMode.RebuiltTableAdded, Me.GetCorrespondingBlock)
            If iInsertionRange.GetCorrespondingBlock IsNot Me.GetCorrespondingBlock Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.LayoutQadded Or RDCommon.RedrawMode.FormatOnly Or RDCommon.RedrawMode.ContentsOnly Or RDCommon.RedrawMode.RebuiltTableAdded, iInsertionRange.GetCorrespondingBlock)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inclusive check: 3 lies between 2 and 4, and so do 2 and 4 themselves.
    ''' </summary>
    Private Function IsInBetween(ByVal iWhat As Integer, _
                                 ByVal iFrom As Integer, _
                                 ByVal iTo As Integer) As Boolean
        If iWhat >= iFrom AndAlso _
          iWhat <= iTo Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns False and leaves both cells unchanged when the target cell refuses the component.
    ''' For a cut, the same component instance is removed from the source and inserted into the
    ''' target. For a copy, a clone is inserted, with its format set to the original's visible
    ''' format, so the visible appearance carries over.
    ''' </summary>
    Private Function DoComponentsCopy(ByVal iFromCell As RDCell, _
                                      ByVal iToCell As RDCell, _
                                      ByVal iComp As RDCellComponent, _
                                      ByVal iCut As Boolean) As Boolean
        If iToCell(iComp) Then
            Dim lNewComponent As RDCellComponent = Nothing
            If iCut Then
                iFromCell.RemoveComponentFromCollection(iComp)

                lNewComponent = iComp
            Else
                lNewComponent = cRDCellComponent(iComp.Clone())
                lNewComponent.Format = iComp.VisibleFormat
            End If
            iToCell.InsertComponent(lNewComponent, True)
            Return True
        End If
        Return False
    End Function

End Class
