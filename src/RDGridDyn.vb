#Region "Imports"

Imports Syncfusion.Windows.Forms.Grid
Imports com.sap.bi.et.common.appl

#End Region

''' <summary>
''' Block grid docked next to a read-only side grid that shades each row's group level and labels
''' header, detail and footer rows.
''' </summary>
Public Class RDGridDyn
    Inherits System.Windows.Forms.UserControl


#Region "Members"
    Private pBlock As RDBlock
#End Region

    Public Sub New()

        ' This call is required by the Windows.Forms Form Designer.

        InitializeComponent()

        sgrdGrpLvlVis.FloatCellsMode = GridFloatCellsMode.OnDemandCalculation

        ' [Layout] Scroll bar in "group grid" is shown but not active.
        RdGrid1.GridControl1.VScrollBar.Enabled = False
        ' Both scrollbars stay off because UpdateView sizes the control to the full row height sum
        ' instead of scrolling.
        sgrdGrpLvlVis.VScrollBar.Enabled = False
    End Sub

#Region "Event Wiring"
#End Region

#Region "Overrides"
#End Region

#Region "Events"
    Public Event ElementSelected(ByRef iElement As RDSelection)
#End Region

#Region "Properties"

    Public ReadOnly Property GridWidth() As Integer
        Get
            ' The side grid is included because the two grids sit next to each other.
            Return GroupLevelGridWidth + RdGrid1.GridWidth
        End Get
    End Property

    Public ReadOnly Property GridHeight() As Integer
        Get
            Return RdGrid1.GridHeight
        End Get
    End Property

    Public ReadOnly Property Block() As RDBlock
        Get
            Return pBlock
        End Get
    End Property

    Public ReadOnly Property GroupLevelGridWidth() As Integer
        Get
            Return sgrdGrpLvlVis.Width
        End Get
    End Property

    Public ReadOnly Property GroupLevelGridHeight() As Integer
        Get
            ' The side grid has one row per block-grid row, so it shares the block grid's height.
            Return RdGrid1.GridHeight
        End Get
    End Property

#End Region

#Region "Methods"
    '=============================================================================

    Public Sub sgrdGrpLvlVis_UpdateView()

        'In this Method we only update the GroupLevelVis Grid. The Group Levels are visualised by colored columns

        Dim lCounter1 As Integer
        Dim lCounter2 As Integer
        Dim lGreyScaleValue As Integer
        Dim lColumn As Integer
        Dim lRowPattPosition As Integer
        Dim lCaption As String
        Dim lSuppressEvents As Boolean
        Dim lMaxColWidth As Integer

        ' we disable “ElementSelected” Event --> after refresh the Grid in method UpdateView is called ElementSelected 
        ' which would lead to a “deadlock” among two methods

        lSuppressEvents = RDCommon.SuppressEvents
        ' The caller's flag is saved and written back at the end, so nested calls keep the outer
        ' setting.
        RDCommon.SuppressEvents = True

        lColumn = 1
        lRowPattPosition = 1
        lCaption = ""

        sgrdGrpLvlVis.BeginInit()
        ' Cells can only be written while ReadOnly is off; it is switched back on after the row
        ' loop.
        sgrdGrpLvlVis.ReadOnly = False
        sgrdGrpLvlVis.Clear(True)
        sgrdGrpLvlVis.Data.Clear()

        'in this For Loop through all RDRow Elements of the Block, gets the Row Levels and updates the group levels
        Dim lRowCol As RDRows = CType(RdGrid1.Rows, RDRows)

        Dim lRow As RDRow
        Dim lGroupLevel As Integer

        ' One column per group nesting depth, and never fewer than 1.
        sgrdGrpLvlVis.Data.ColCount = GetNoOfGrpLevels()

        ' Rows are numbered from 1 in the order of lRowCol.Values, which must match the block
        ' grid's row order because heights are copied by index.
        sgrdGrpLvlVis.Data.RowCount = lRowCol.Count

        lRowPattPosition = 1

        For Each lRow In lRowCol.Values
            If Not lRow Is Nothing Then
                ' Matching heights keep each label beside its block row.
                sgrdGrpLvlVis.RowHeights(lRowPattPosition) = RdGrid1.GridControl1.RowHeights(lRowPattPosition)

                'first we color the level, then we write the Captions 
                For lCounter1 = 1 To lRow.Level          'Numerates from level 1 to last level (1 = no running numbers; 1 = greyscale "1111")

                    ' Deeper levels get lighter: level 1 = 120, 2 = 150, 3 = 180, 5 = 240, and 6
                    ' or more clamps to 255.
                    lGreyScaleValue = lCounter1 * 30 + 90

                    If lGreyScaleValue > 255 Then
                        lGreyScaleValue = 255
                    End If

                    sgrdGrpLvlVis.Item(lRowPattPosition, lCounter1).BackColor = System.Drawing.Color.FromArgb(lGreyScaleValue, lGreyScaleValue, lGreyScaleValue)

                Next

                ' The row's grandparent must be an RDSection, or DirectCast throws.
                Select Case DirectCast(lRow.Parent.Parent, RDSection).Type
                    Case "header"
                        ' For example, first letter of "Group", the level and "Head" gives "G2
                        ' Head".
                        lCaption = Microsoft.VisualBasic.Left(RDCommon.GetTextFromBW("416", "Group", "", "", "", ""), 1) & lRow.Level _
                            & " " & RDCommon.GetTextFromBW("417", "Head", "", "", "", "")

                    Case "detail"
                        lCaption = RDCommon.GetTextFromBW("419", "Detail", "", "", "", "")

                    Case "footer"
                        lCaption = Microsoft.VisualBasic.Left(RDCommon.GetTextFromBW("416", "Group", "", "", "", ""), 1) & lRow.Level _
                            & " " & RDCommon.GetTextFromBW("418", "Foot", "", "", "", "")

                    Case Else
                        Log.Debug.Fail("Case Else", "")
                End Select

                ' The caption goes in the column just right of the row's level shading.
                sgrdGrpLvlVis.Item(lRowPattPosition, lRow.Level + 1).Text = lCaption

                'colors the empty rest
                For lCounter2 = lRow.Level + 1 To sgrdGrpLvlVis.ColCount

                    ' The rest of the row is one shade lighter than its deepest level; a level 2
                    ' row fills with 180.
                    lGreyScaleValue = (lRow.Level + 1) * 30 + 90

                    If lGreyScaleValue > 255 Then
                        lGreyScaleValue = 255
                    End If

                    sgrdGrpLvlVis.Item(lRowPattPosition, lCounter2).BackColor = System.Drawing.Color.FromArgb(lGreyScaleValue, lGreyScaleValue, lGreyScaleValue)
                Next

            Else
                Log.Debug.Fail("Row is, but nothing?", "")
            End If

            lRowPattPosition += 1
        Next

        sgrdGrpLvlVis.ReadOnly = True

        ' Wrong behavior of the Layout/GroupLevels/Width
        'bring to standard withs
        For lCounter1 = 1 To sgrdGrpLvlVis.ColCount
            ' A fixed 30 px per column, so 3 levels make a 90 px side grid.
            sgrdGrpLvlVis.ColWidths(lCounter1) = 30
        Next

        'HARDCODE is HARDCODE is HARDCODE!!
        'exact calculation of width!
        For lCounter1 = 1 To sgrdGrpLvlVis.ColCount
            lMaxColWidth += sgrdGrpLvlVis.ColWidths(lCounter1)
        Next

        ' The control width equals the sum of its column widths, so no column is cut off.
        sgrdGrpLvlVis.Width = lMaxColWidth

        ' adapt group levels indent width
        If lMaxColWidth > RDReportCommon.GroupLevelIndent Then
            ' The indent only grows here, so it holds the widest side grid built so far.
            RDReportCommon.GroupLevelIndent = lMaxColWidth
        End If

        sgrdGrpLvlVis.EndInit()

        RDCommon.SuppressEvents = lSuppressEvents

    End Sub

    Private Function GetNoOfGrpLevels() As Integer

        Dim lRowPatt As RDRowpattern
        Dim lGrpLev As Integer
        Dim lGroup As RDGroup
        Dim lGroupTmp As RDGroup

        ' Depth is counted by following the first child, then each group's first detail. Without a
        ' leading group the result is 1.
        If TypeOf pBlock.GetChildCollection.Item(1) Is RDGroup Then

            lGroup = CType(pBlock.GetChildCollection.Item(1), RDGroup)
            lGroupTmp = lGroup
            lGrpLev = 1

            While TypeOf lGroupTmp.GetDetails.Item(1) Is RDGroup
                lGrpLev = lGrpLev + 1
                lGroupTmp = CType(lGroupTmp.GetDetails.Item(1), RDGroup)
            End While

        Else
            lGrpLev = 1

        End If

        Return lGrpLev

    End Function
#End Region

#Region "Private Methods"

#Region "Eventhandling"
    '=============================================================================

    Private Sub sgrdGrpLvlVis_RowHeightsChanged(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridRowColSizeChangedEventArgs) Handles sgrdGrpLvlVis.RowHeightsChanged
        ' A resized side-grid row is copied back to the block grid to keep the rows aligned.
        RdGrid1.GridControl1.RowHeights(e.From) = sgrdGrpLvlVis.RowHeights(e.From)
    End Sub

    Private Sub sgrdGrpLvlVis_CellMouseDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellMouseEventArgs) Handles sgrdGrpLvlVis.CellMouseDown

        'Checks always to row 1 of Row Level rows. For this coll usually you have to choose row = 1
        'So at the moment there is only a problem for the section "Frame" - where row = 2 should be
        Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
        Try
            '' Wrong Handling with "one page report"
            ' updated next block
            If e.RowIndex = 0 Or e.ColIndex = 0 Then
                ' Row 0 and column 0 are header cells and select nothing.
                Exit Sub
            End If

            ' Selection in groups
            Dim lRowPattern As RDRowpattern
            Dim lRow As RDRow

            ' Click in group grid selects wrong rowpattern
            Dim lSelectedRowPattern As IRD_Element
            Dim lElement As IRD_Element = Nothing

            ' we disable “ElementSelected” Event --> after refresh the Grid in method UpdateView is called ElementSelected 
            ' which would lead to a “deadlock” among two methods
            RDCommon.SuppressEvents = True

            'gets the first leftmost Row from the RowPatern 1...
            ' Set selection with arrow keys
            Dim lHashElements As Hashtable = RDGridRepository.GetRDbElement(e.RowIndex, 1, _
                                                                            e.RowIndex, _
                                                                             (RDReportCommon.cRDRow(pBlock.GetRows.Item(1))).getCells.Count)
            ' Looks up row e.RowIndex across all cells of the block's first row; only RDRow hits
            ' are used.
            For Each lSelectedRowPattern In lHashElements.Values
                If TypeOf lSelectedRowPattern Is RDRow Then

                    ' Selections are cleared for each hit, so only the last matching row's range
                    ' stays selected.
                    Me.RdGrid1.GridControl1.Selections.Clear()

                    'now lookup which section corresponds to clicked Group Levels column = get its name
                    'lElement contains the clicked Group Levels
                    ' Set selection with arrow keys
                    lElement = GetSectionFromGrpLvlVis(RDReportCommon.cRDRow(lSelectedRowPattern), e.RowIndex, e.ColIndex)

                    'now look up the clicked section/row combination and we shall have our cell
                    '(lElement from above has to be OK when this works)

                    'Now select element as well in dynamic (Double-)Grid to mark outlines etc.
                    Dim lCoord As RDCommon.GridCordinates = RDGridRepository.ReadCoordinates(lElement)
                    ' lElement must have coordinates registered in RDGridRepository to build this
                    ' range.
                    Dim lGridRange As GridRangeInfo = GridRangeInfo.Cells(lCoord.Top, lCoord.Left, lCoord.Bottom, lCoord.Right)
                    Me.RdGrid1.GridControl1.Selections.SelectRange(lGridRange, True)
                    RDReportCommon.Controller.RDControl.SetXPContextMenu(sgrdGrpLvlVis, lElement.getContextMenu)
                End If
            Next

            'clicking in the group level column should select the section element in the second grid
            ' Set selection with arrow keys - with GroupName instead GroupNo
            RDCommon.SuppressEvents = lSuppressEvents
            ' The event is raised after the flag is restored, and only when a group or row pattern
            ' was found.
            If Not lElement Is Nothing Then
                RaiseEvent ElementSelected(New RDSelection(lElement))
            End If

        Catch ex As Exception
            ' Click errors are logged and swallowed so the designer keeps running.
            Log.Debug.Exception(ex, Nothing)
            RDCommon.SuppressEvents = lSuppressEvents
        End Try

    End Sub

    '' Set selection with arrow keys
    '' Hier muss berücksichtigt werden, daß auch mehrere Zellen eine "row"
    '' hinzufügen können. Deshalb muß der zweite Parameter "iColNo" genutzt werden
    '' um die gewünschte Section zu finden.

    '' iRow is a row header element
    '' iColNo is the marked column, dependend of a group level maybe -> section is to be found
    Private Function GetSectionFromGrpLvlVis(ByVal iRow As RDRow, ByVal iRowNo As Integer, ByVal iColNo As Integer) As IRD_Element

        ' Column 1 is group level 0, so a click in column 3 means level 2.
        Dim lGroupingLevel As Integer = iColNo - 1  '' because of numbers (start with "1"), if clicked on cell(x,1)=GroupLevel 0

        '' iColNo has to be between the two extreme values of RowLevelNumbers
        '' compare first with last "Group Level" of the clicked row's "RowPatternName"
        If lGroupingLevel < iRow.Level Then

            '' look, which group level is the clicked one ( from min to max )
            Dim lGroup As RDGroup
            ' A column left of the row's own level selects the group with that Level.
            For Each lGroup In pBlock.Groups.Values

                If lGroup.Level = lGroupingLevel Then
                    Return lGroup
                End If

            Next

        Else
            '' to this Group Level belongs at least one section with RowLevel > = Group Level
            '' take its RowPattName
            Return RDReportCommon.cRDRowPattern(iRow.Parent)

        End If

        ' Reached only when no group has the clicked level.
        Return Nothing

    End Function

#End Region

    '' Indent at group and double grid
    Public Sub SetIndent(ByVal iWidth As Integer)

        sgrdGrpLvlVis.Width = iWidth
        Dim lIdx As Integer
        For lIdx = 1 To sgrdGrpLvlVis.ColCount
            ' Columns split GroupLevelIndent, not iWidth; CInt rounds, so an indent of 100 over 3
            ' columns gives 33 each.
            sgrdGrpLvlVis.ColWidths(lIdx) = CInt(RDReportCommon.GroupLevelIndent / sgrdGrpLvlVis.ColCount)
        Next

    End Sub

    Public Sub ClearSelections()
        RdGrid1.GridControl1.Selections.Clear()
    End Sub

    Public Function UpdateGridElement(ByVal iElement As IRD_Element) As Boolean
        Return RdGrid1.UpdateGridElement(iElement, 0)
    End Function

    Public Function SelectElement(ByVal iElement As IRD_Element) As Boolean
        Return RdGrid1.SelectElement(iElement)
    End Function

    Public Sub ClearSelection()
        RdGrid1.ClearSelection()
    End Sub

    '============================END OF PRIVATE METHODS=============================

    Public Sub UpdateView(ByVal iInitial As Boolean)
        ' Uses the stored block, which is Nothing until the two-argument overload has run once.
        UpdateView(Block, iInitial)
    End Sub

    Public Sub UpdateView(ByVal iBlock As RDBlock, ByVal iInitial As Boolean)

        Dim lCounter As Integer
        Dim lSumHeights As Integer

        'Redraws the grid with the Data from the Block
        pBlock = iBlock
        ' For example, block position 2 gives "Dynamic_2".
        RdGrid1.Name = "Dynamic_" & pBlock.PositionInCollection
        RdGrid1.UpdateView(iBlock, iInitial)

        lSumHeights = 0
        ' Runs from 0 to RowCount inclusive, so header row 0 is counted in the height.
        For lCounter = 0 To RdGrid1.GridControl1.RowCount
            lSumHeights += RdGrid1.GridControl1.RowHeights.Item(lCounter)
        Next
        RdGrid1.Height = lSumHeights
        ' 3 px more than the grid, so its lower border stays visible.
        Me.Height = lSumHeights + 3

        ' Must run after RdGrid1.UpdateView, because it reads that grid's rows and row heights.
        sgrdGrpLvlVis_UpdateView()
    End Sub

    Private Sub RdGrid1_ElementSelected(ByRef iElement As RDSelection) Handles RdGrid1.ElementSelected
        RaiseEvent ElementSelected(iElement)
    End Sub
#End Region

End Class
