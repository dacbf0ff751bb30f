' Lays out a report as an on-screen page. Panel2 is the paper and Panel1 is its shadow, and each
' report block becomes an RDGridDyn or RDGridStatic child stacked down the paper. CreateBlocks
' builds the grids top to bottom: page header first, then the body blocks, then the page footer
' pinned toward the paper's bottom. AdjustPage then fixes the horizontal positions, hands the
' current selection to the matching grid and resizes the whole control through SetRealSize.
' SetupPage stores the page size and margins in pPrintMargin, which painting, vertical stacking
' and horizontal placement all read. UpdateView, ClearOtherGrids and SelectElement route an
' element to the grid whose Block matches it and clear the selection in the others.
Imports com.sap.bi.et.common.appl
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Public Class RDPage

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Gap in pixels left of the paper when no group-level indent applies; SetRealSize also adds it
    ''' to the minimum width.
    ''' </summary>
    Private Const cOffset As Integer = 25
    ''' <summary>
    ''' The shadow panel sits this many pixels right of the paper, and SetRealSize adds it to the
    ''' minimum width and height.
    ''' </summary>
    Private Const cShadeOffset As Integer = 4
    ''' <summary>
    ''' The first grid's top is placed cHandleRowHeight - 1 pixels above the top print margin. For
    ''' example, with Panel2.Top 10 and a top margin of 40, the top is 10 + 40 - 21 + 1 = 30.
    ''' </summary>
    Private Const cHandleRowHeight As Integer = 21
    ''' <summary>
    ''' Read by AdjustPage, which gives this selection to the grid whose block Guid matches its
    ''' block and clears the selection of every other grid.
    ''' </summary>
    Private pCurSelection As RDSelection
    ''' <summary>
    ''' Set by SetupPage in paper-relative pixels. Until SetupPage runs it is an empty rectangle, so
    ''' the stacking offsets then use zero margins.
    ''' </summary>
    Private pPrintMargin As Rectangle
    ''' <summary>
    ''' When False, AdjustPage uses an indent of zero and places the paper at cOffset.
    ''' </summary>
    Private pGroupLevelVis As Boolean = True



#Region "Constructor"

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Exceptions are logged and not rethrown, so a failed margin draw does not break painting.
    ''' </summary>
    Private Sub Panel2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        Try
            DrawPrintMargins(pPrintMargin)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a two-entry popup whose clicks only raise AddDataprovider or InsertStaticSection,
    ''' leaving the actual insertion to whoever handles those events.
    ''' </summary>
    Sub CreateContextMenu()
        Dim mnu As New PopupMenu
        mnu.ParentBarItem = New ParentBarItem("")

        Dim mnuItem As New BarItem
        mnuItem.Text = RDCommon.GetTextFromBW("211", "Insert Dataprovider", "", "", "", "")
        mnuItem.ImageList = RDCommon.GlobalImageList
        ' Image indices select icons from the shared RDCommon.GlobalImageList.
        mnuItem.ImageIndex = 212
        AddHandler mnuItem.Click, AddressOf ContextInsertDataProvider
        mnu.ParentBarItem.Items.Add(mnuItem)

        mnuItem = New BarItem
        mnuItem.Text = RDCommon.GetTextFromBW("088", "Insert Report Section", "", "", "", "")
        mnuItem.ImageList = RDCommon.GlobalImageList
        mnuItem.ImageIndex = 210
        AddHandler mnuItem.Click, AddressOf ContextInsertStaticSection
        mnu.ParentBarItem.Items.Add(mnuItem)


        RDCommon.Trace.Recorder.AddTraceListener(mnu, "PAGE", "1", "X", "X")
        ' The menu is attached through the controller rather than assigned directly to this
        ' control.
        RDReportCommon.Controller.RDControl.SetXPContextMenu(Me, mnu)
    End Sub
    Public Event AddDataprovider()
    Private Sub ContextInsertDataProvider(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent AddDataprovider()
    End Sub
    Public Event InsertStaticSection()
    Private Sub ContextInsertStaticSection(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent InsertStaticSection()
    End Sub

    ''' <summary>
    ''' The parameter is ByRef, so a handler can swap the element. pGrid_RDbElementSelected passes
    ''' its own ByRef argument through, so a swap reaches the dynamic grid that raised it.
    ''' </summary>
    Public Event RDbElementSelected(ByRef iElement As RDSelection)
    Private Sub pGrid_RDbElementSelected(ByRef iElement As RDSelection)
        RaiseEvent RDbElementSelected(iElement)
    End Sub
    ''' <summary>
    ''' Static grids are wired here by CreateStaticBlock. The ByVal parameter means a handler's
    ''' replacement of the element is not passed back to the grid.
    ''' </summary>
    Private Sub ElementedSelectedHandler(ByVal iElement As RDSelection)
        RaiseEvent RDbElementSelected(iElement)
    End Sub

    ''' <summary>
    ''' Body grids hook this to Enter, while page header and footer grids hook it to GotFocus;
    ''' either way focus turns cut/copy/paste on in the controller.
    ''' </summary>
    Private Sub pGrid_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        RDReportCommon.Controller.RDControl.RaiseEventActivateCutCopyPaste()
    End Sub

    Private Sub pGrid_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        RDReportCommon.Controller.RDControl.RaiseEventDeactivateCutCopyPaste()
    End Sub

    ''' <summary>
    ''' Clicks on the empty control, the shadow or the paper all show the report's properties
    ''' instead of a block's.
    ''' </summary>
    Private Sub RDPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RDReportCommon.DisplayReportProperties()
    End Sub

    Private Sub Panel1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Panel1.Click
        RDReportCommon.DisplayReportProperties()
    End Sub

    Private Sub Panel2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.Click
        RDReportCommon.DisplayReportProperties()
    End Sub
    ''' <summary>
    ''' Setting this does not touch any grid; the new selection reaches the grids only on the next
    ''' AdjustPage.
    ''' </summary>
    Property CurrentSelection() As RDSelection
        Get
            Return pCurSelection
        End Get
        Set(ByVal Value As RDSelection)
            pCurSelection = Value
        End Set
    End Property

    Property ShowGroupLevel() As Boolean
        Get
            Return pGroupLevelVis
        End Get
        Set(ByVal Value As Boolean)
            pGroupLevelVis = Value
        End Set
    End Property

    ''' <summary>
    ''' Dispatches on the runtime type of iElement; the first matching TypeOf branch handles it and
    ''' exits. Exceptions are logged and swallowed, so a caller sees no failure.
    ''' </summary>
    Private Sub SetHierarchyExpander(ByRef iElement As IRD_Element)
        ' sets expander for display in first hierarchy column,
        ' iElement will be replaced with a cell received from the pattern if iElement is a component!
        Try
            ' Every branch depends on this block, because its hierarchy dimension position decides
            ' whether any expander is shown at all.
            Dim mBlock As RDBlock = iElement.GetCorrespondingBlock
            Log.Debug.Assert(Not mBlock Is Nothing, "report section not found for element: " & iElement.DisplayString, "")


            Dim mCellComp As RDCellComponent
            Dim mCell As RDCell

            Dim mColl As DictionaryEntry

            ' Rows whose Level is at least mLevel get an expander in the selection and block
            ' branches. For example, with mLevel 2 and rows at levels 1, 2 and 3, only the rows at
            ' levels 2 and 3 get one.
            Dim mLevel As Integer = mBlock.GetHierDimPosition
            If mLevel < 1 Then Exit Sub ' No Expander in this case

            If TypeOf iElement Is RDRange Then
                Dim mRng As RDRange = CType(iElement, RDRange)
                ' Each cell of the range goes through SetExpanderinCell, so a cell gets at most
                ' one component expander.
                For Each mCol As DictionaryEntry In mRng.GetChildCollection
                    mCell = RDReportCommon.cRDCell(mCol.Value)
                    SetExpanderinCell(mCell)
                Next
                Exit Sub
            End If


            If TypeOf iElement Is RDSelection Then
                Dim mSel As RDSelection
                mSel = RDReportCommon.cRDSelection(iElement)
                ' A selection with no child collection falls through to the row loop over its
                ' block below.
                If mSel.GetChildCollection Is Nothing Then
                Else
                    ' For a selection of cells, each cell's row pattern gets an expander, and
                    ' iElement becomes the block of the last cell visited. If the collection is
                    ' empty, mCell stays Nothing and iElement is left unchanged.
                    If TypeOf mSel.GetChildCollection Is RDCells Then
                        For Each mColl In mSel.GetChildCollection
                            mCell = RDReportCommon.cRDCell(mColl.Value)
                            mCell.GetRowPattern.SetHierarchyExpander()
                        Next

                        If Not mCell Is Nothing Then iElement = mCell.GetCorrespondingBlock
                        Exit Sub
                    End If
                End If
                ' Other selections mark every row of their block at or below mLevel, the same rule
                ' as the RDBlock branch.
                If Not mSel.GetCorrespondingBlock Is Nothing Then
                    Dim mRow As RDRow
                    For Each mRow In mSel.GetCorrespondingBlock.GetRows.Values
                        If mRow.Level >= mLevel Then
                            mRow.GetRowPattern.SetHierarchyExpander()
                        End If
                    Next
                Else
                    Log.Debug.Fail("N.I.Y", "") ' sel comes from original block?
                End If


                Exit Sub
            End If

            If TypeOf iElement Is RDRow Then
                Dim mRow As RDRow = RDReportCommon.cRDRow(iElement)
                mRow.GetRowPattern.SetHierarchyExpander()
                Exit Sub
            End If

            If TypeOf iElement Is RDColumn Then
                Dim mCol As RDColumn = RDReportCommon.cRDColumn(iElement)
                ' Every cell of the column is processed, one expander per cell at most.
                For Each mCell In mCol.getCells.Values
                    SetExpanderinCell(mCell)
                Next
                Exit Sub
            End If

            If TypeOf iElement Is RDCell Then
                mCell = RDReportCommon.cRDCell(iElement)
                mCell.GetRowPattern.SetHierarchyExpander()
                ' replaced by cell of pattern!
                iElement = mCell.GetRowPattern
                Exit Sub
            End If

            ' A component sets the expander only when it carries a hierarchy node; see
            ' SetComponentExpander.
            If TypeOf iElement Is RDCellComponent Then
                mCellComp = RDReportCommon.cRDCellComponent(iElement)
                SetComponentExpander(mCellComp)

                ' replaced by cell of pattern!
                iElement = mCellComp.GetRowPattern
                Exit Sub
            End If

            ' Iterates mBlock, the block found at the start, which the Debug.Assert above expects
            ' to be set.
            If TypeOf iElement Is RDBlock Then
                Dim mRow As RDRow
                For Each mRow In mBlock.GetRows.Values
                    If mRow.Level >= mLevel Then
                        mRow.GetRowPattern.SetHierarchyExpander()
                    End If
                Next
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Stops at the first component that reports an expander, so one cell never shows two
    ''' expanders. A Nothing cell is ignored.
    ''' </summary>
    Private Sub SetExpanderinCell(ByVal iCell As RDCell)
        If iCell Is Nothing Then Exit Sub

        Dim mCellComp As RDCellComponent

        For Each mCellComp In iCell.Components.Values
            If SetComponentExpander(mCellComp) Then Exit For ' only one expander should be displayed!

        Next

    End Sub
    ''' <summary>
    ''' Returns True only when the component has a CellContext with a HierNode. A Nothing component
    ''' leaves through Exit Function with the default False.
    ''' </summary>
    Private Function SetComponentExpander(ByVal iComponent As RDCellComponent) As Boolean
        If iComponent Is Nothing Then Exit Function
        If Not iComponent.CellContext Is Nothing AndAlso Not iComponent.CellContext.HierNode Is Nothing Then
            iComponent.GetRowPattern.SetHierarchyExpander()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Accepts only an RDBlock. It re-renders that block's grid after a row height change and
    ''' restacks the later grids so they follow it. Controls are walked in collection order, which
    ''' matches the top-to-bottom order because CreateBlocks adds grids in that order and sends both
    ''' panels to the back, that is, to the end of the collection.
    ''' </summary>
    Public Function UpdateViewOnlyRowHeightChanged(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iRemove As Boolean) As Boolean
        Me.SuspendLayout()
        Dim mRetValue As Boolean = True
        If iObject Is Nothing Then
            Log.Debug.Fail("not supported", "")
            mRetValue = False
        Else
            If TypeOf iObject Is RDBlock = False Then
                Log.Debug.Fail("not supported", "")
                mRetValue = False
            Else
                Dim mFlagUpdated As Boolean = False
                Dim mFlagFooter As Boolean
                Dim mControl As Control
                ' Starts from the same value as CreateBlocks, so summing the heights reproduces
                ' the original stacking.
                Dim mTop As Integer = Panel2.Top + pPrintMargin.Top - cHandleRowHeight + 1
                Dim mNewTop As Integer
                mFlagFooter = False
                For mIntCount As Integer = 0 To Controls.Count - 1
                    mControl = Controls(mIntCount)
                    ' Once the footer is placed, only the two panels may follow it in the
                    ' collection.
                    If mFlagFooter = True AndAlso TypeOf mControl Is Panel = False Then
                        Log.Debug.Fail("footer was proceeded!", "")
                        Exit For
                    End If
                    If TypeOf mControl Is RDGridDyn Then
                        If CType(mControl, RDGridDyn).Block Is iObject Then
                            CType(mControl, RDGridDyn).UpdateView(False)
                            mFlagUpdated = True
                            mRetValue = True
                            ' The updated dynamic grid keeps its Top, and its new height pushes
                            ' down every grid after it.
                            mTop = mTop + mControl.Height
                        Else
                            ' Grids before the updated one keep their position. Only those after
                            ' it move, and every other grid loses its selection.
                            If mFlagUpdated = True Then mControl.Top = mTop
                            mTop = mTop + mControl.Height
                            CType(mControl, RDGridDyn).ClearSelection()
                        End If
                    ElseIf TypeOf mControl Is RDGridStatic Then
                        If CType(mControl, RDGridStatic).Block Is iObject Then
                            CType(mControl, RDGridStatic).UpdateView(False)
                            mFlagUpdated = True
                            mRetValue = True
                            If CType(mControl, RDGridStatic).Block.StaticBlockSection.Type = "PageFooter" Then
                                ' layout page footer on bottom of page
                                mNewTop = Panel2.Top + Panel2.Height - pPrintMargin.Top - mControl.Height + 1
                                ' The footer goes to the paper's bottom minus the top margin and
                                ' its own height, or below the content if that is lower. For
                                ' example, with Panel2.Top 10, height 1100, margin 40 and footer
                                ' height 60, the footer goes to 1011, or to mTop if mTop is
                                ' larger.
                                If mNewTop > mTop Then mTop = mNewTop
                                mControl.Top = mTop
                                mFlagFooter = True
                            Else
                                mControl.Top = mTop
                                mTop = mTop + mControl.Height
                            End If
                        Else
                            If mFlagUpdated = True Then
                                If CType(mControl, RDGridStatic).Block.StaticBlockSection.Type = "PageFooter" Then
                                    ' layout page footer on bottom of page
                                    mNewTop = Panel2.Top + Panel2.Height - pPrintMargin.Top - mControl.Height + 1
                                    If mNewTop > mTop Then mTop = mNewTop
                                    mControl.Top = mTop
                                    mFlagFooter = True
                                Else
                                    mControl.Top = mTop
                                    mTop = mTop + mControl.Height
                                End If
                            ElseIf CType(mControl, RDGridStatic).Block.StaticBlockSection.Type = "PageFooter" Then
                                ' A footer met before the updated grid breaks the expected order
                                ' and is logged, and it is not moved.
                                Log.Debug.Fail("not possible -> this control has to be somhere before footer or self", "")
                            Else
                                mTop = mTop + mControl.Height
                            End If
                            ' Every static grid other than the updated one loses its selection.
                            CType(mControl, RDGridStatic).ClearSelection()
                        End If
                    ElseIf TypeOf mControl Is Panel Then
                    Else
                        Log.Debug.Fail("unknown control", "")
                    End If
                Next
                ' Horizontal placement and the control's size are redone after the vertical
                ' restacking.
                AdjustPage()
                Me.ResumeLayout()

                Return mRetValue
            End If
        End If
    End Function

    ''' <summary>
    ''' With no element, every grid is rebuilt from the report and the result is False. Otherwise
    ''' each grid is matched to the element: a full view update for its own block or a selection of
    ''' it, an element update for an element inside its block, or else clearing its selection.
    ''' </summary>
    Public Function UpdateView(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iIsBackground As Boolean) As Boolean
        Me.SuspendLayout()

        Dim mRetValue As Boolean = True
        Dim mControl As Control
        If iObject Is Nothing Then
            CreateBlocks(iReport)
            mRetValue = False
        Else
            ' iObject is passed ByRef here, so for a cell, a component or a selection of cells it
            ' is replaced by the row pattern or the block, and the loop below matches that
            ' replacement instead.
            SetHierarchyExpander(iObject)
            For Each mControl In Me.Controls
                If TypeOf mControl Is RDGridDyn Then
                    If TypeOf iObject Is RDBlock Then
                        If CType(mControl, RDGridDyn).Block Is iObject Then
                            CType(mControl, RDGridDyn).UpdateView(False)
                            mRetValue = True
                        End If
                    ElseIf TypeOf iObject Is RDSelection AndAlso _
                           RDReportCommon.cRDSelection(iObject).RDElement Is CType(mControl, RDGridDyn).Block AndAlso _
                           CType(mControl, RDGridDyn).Block Is RDReportCommon.cRDSelection(iObject).RDElement Then
                        CType(mControl, RDGridDyn).UpdateView(False)
                        mRetValue = True
                    ElseIf CType(mControl, RDGridDyn).Block Is iObject.GetCorrespondingBlock Then
                        Dim mFlag As Boolean

                        mFlag = CType(mControl, RDGridDyn).UpdateGridElement(iObject)
                        ' The results are ANDed, so one failed UpdateGridElement makes the result
                        ' False. If no grid matches, the result stays True.
                        mRetValue = mRetValue And mFlag
                    Else
                        ' Background updates leave the other grids' selections alone.
                        If iIsBackground = False Then CType(mControl, RDGridDyn).ClearSelection()
                    End If

                ElseIf TypeOf mControl Is RDGridStatic Then
                    If TypeOf iObject Is RDBlock AndAlso CType(mControl, RDGridStatic).Block Is iObject Then
                        CType(mControl, RDGridStatic).UpdateView(False)
                        mRetValue = True
                    ElseIf TypeOf iObject Is RDSelection AndAlso _
                           RDReportCommon.cRDSelection(iObject).RDElement Is CType(mControl, RDGridStatic).Block AndAlso _
                           CType(mControl, RDGridStatic).Block Is RDReportCommon.cRDSelection(iObject).RDElement Then
                        CType(mControl, RDGridStatic).UpdateView(False)
                        mRetValue = True
                    ElseIf CType(mControl, RDGridStatic).Block Is iObject.GetCorrespondingBlock Then
                        Dim mFlag As Boolean
                        mFlag = CType(mControl, RDGridStatic).UpdateGridElement(iObject)
                        mRetValue = mRetValue And mFlag
                    Else
                        If iIsBackground = False Then CType(mControl, RDGridStatic).ClearSelection()
                    End If
                ElseIf TypeOf mControl Is Panel Then
                Else
                    Log.Debug.Fail("unknown control", "")
                End If
            Next
        End If
        AdjustPage()
        Me.ResumeLayout()

        Return mRetValue
    End Function

    ''' <summary>
    ''' Uses the same matching rules as UpdateView, but only clears the selection of grids that do
    ''' not match and updates nothing. A Nothing element does nothing.
    ''' </summary>
    Public Sub ClearOtherGrids(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iRemove As Boolean)
        Me.SuspendLayout()
        If iObject Is Nothing Then
            Me.ResumeLayout()
            Exit Sub
        End If
        Dim mControl As Control
        For Each mControl In Me.Controls
            If TypeOf mControl Is RDGridDyn Then
                If TypeOf iObject Is RDBlock Then
                    If CType(mControl, RDGridDyn).Block Is iObject Then
                        Continue For
                    Else ' nothing to do here
                    End If
                ElseIf TypeOf iObject Is RDSelection AndAlso _
                       RDReportCommon.cRDSelection(iObject).RDElement Is CType(mControl, RDGridDyn).Block AndAlso _
                       CType(mControl, RDGridDyn).Block Is RDReportCommon.cRDSelection(iObject).RDElement Then
                    Continue For
                ElseIf CType(mControl, RDGridDyn).Block Is iObject.GetCorrespondingBlock Then
                    Continue For
                Else
                    CType(mControl, RDGridDyn).ClearSelection()
                End If
            ElseIf TypeOf mControl Is RDGridStatic Then
                ' A static grid showing the block itself falls into this empty branch and keeps
                ' its selection.
                If TypeOf iObject Is RDBlock AndAlso CType(mControl, RDGridStatic).Block Is iObject Then
                ElseIf TypeOf iObject Is RDSelection AndAlso _
                       RDReportCommon.cRDSelection(iObject).RDElement Is CType(mControl, RDGridStatic).Block AndAlso _
                       CType(mControl, RDGridStatic).Block Is RDReportCommon.cRDSelection(iObject).RDElement Then
                    Continue For
                ElseIf CType(mControl, RDGridStatic).Block Is iObject.GetCorrespondingBlock Then
                    Continue For
                Else
                    CType(mControl, RDGridStatic).ClearSelection()
                End If
            ElseIf TypeOf mControl Is Panel Then
            Else
                Log.Debug.Fail("unknown control", "")
            End If
        Next
        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Works in two passes: first every grid's selection is cleared, then the element is offered to
    ''' grids whose block is the element's block. A Nothing element returns False.
    ''' </summary>
    Public Function SelectElement(ByVal iObject As IRD_Element) As Boolean
        Dim mControl As Control
        Me.SuspendLayout()

        Dim mRetValue As Boolean = False
        If iObject Is Nothing Then
            Log.Debug.Fail("not allowed", "")
        Else

            For Each mControl In Me.Controls
                If TypeOf mControl Is RDGridDyn Then
                    CType(mControl, RDGridDyn).ClearSelection()
                ElseIf TypeOf mControl Is RDGridStatic Then
                    CType(mControl, RDGridStatic).ClearSelection()
                End If
            Next

            For Each mControl In Me.Controls
                If TypeOf mControl Is RDGridDyn Then
                    If CType(mControl, RDGridDyn).Block Is iObject.GetCorrespondingBlock Then
                        mRetValue = CType(mControl, RDGridDyn).SelectElement(iObject)
                    End If
                ElseIf TypeOf mControl Is RDGridStatic Then
                    If CType(mControl, RDGridStatic).Block Is iObject.GetCorrespondingBlock Then
                        mRetValue = CType(mControl, RDGridStatic).SelectElement(iObject)
                    End If
                ElseIf TypeOf mControl Is Panel Then
                Else
                    Log.Debug.Fail("unknown control", "")
                End If
                ' The search stops at the first grid that accepts the element. A matching grid
                ' that returns False lets the search continue.
                If mRetValue = True Then Exit For
            Next
        End If

        Me.ResumeLayout()

        Return mRetValue
    End Function

    ''' <summary>
    ''' The margin rectangle is drawn in paper-relative coordinates, since the Graphics comes from
    ''' Panel2.
    ''' </summary>
    Private Sub DrawPrintMargins(ByVal iMargin As Rectangle)
        Dim myPen As New Pen(Color.LightBlue)
        Dim myGraphics As System.Drawing.Graphics
        'physical page
        myGraphics = Panel2.CreateGraphics()
        myGraphics.DrawRectangle(myPen, iMargin)
        myPen.Dispose()
        myGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Removes the old grids, then stacks the page header, the body blocks in collection order and
    ''' the page footer. Each RenderBlock returns the bottom of the grid it placed, which becomes
    ''' the top of the next one.
    ''' </summary>
    Private Sub CreateBlocks(ByVal iReport As RDReport)
        Dim mBlock As RDBlock
        Dim mDyn As RDGridDyn
        Dim mStat As RDGridStatic
        Dim mTop As Integer = 0
        Dim mBottom As Integer
        ClearBlocks()
        mTop = Panel2.Top + pPrintMargin.Top - cHandleRowHeight + 1
        If Not RDReportCommon.PageHeader Is Nothing Then
            mStat = CreateStaticBlock(RDReportCommon.PageHeader.GetCorrespondingBlock)
            mStat.Name = "PageHeader"
            ' Header and footer grids hook focus through GotFocus and LostFocus, while body grids
            ' use Enter and Leave.
            AddHandler mStat.RDGrid1.LostFocus, AddressOf pGrid_LostFocus
            AddHandler mStat.RDGrid1.GotFocus, AddressOf pGrid_GotFocus
            AddHandler RDReportCommon.ClearSelection, AddressOf mStat.ClearSelection
            mTop = RenderBlock(mStat, mTop)
        End If

        For Each mBlock In iReport.Blocks.Values
            ' Only dynamic blocks and static blocks with an empty SectionType become body grids;
            ' any other block gets no grid in this loop.
            If mBlock.BlockType = "dynamic" Then
                mDyn = New RDGridDyn
                ' The name joins the block name and its position, so a block named Sales at
                ' position 3 gives Sales_3.
                mDyn.Name = mBlock.Name & "_" & mBlock.PositionInCollection
                mDyn.UpdateView(mBlock, True)
                AddHandler RDReportCommon.ClearSelection, AddressOf mDyn.ClearSelection
                AddHandler mDyn.ElementSelected, AddressOf pGrid_RDbElementSelected
                AddHandler mDyn.RdGrid1.Leave, AddressOf pGrid_LostFocus
                AddHandler mDyn.RdGrid1.Enter, AddressOf pGrid_GotFocus
                mTop = RenderBlock(mDyn, mTop)
            ElseIf mBlock.BlockType = "static" And mBlock.StaticBlockSection.SectionType = "" Then
                mStat = CreateStaticBlock(mBlock)
                mStat.Name = mBlock.Name & "_" & mBlock.PositionInCollection
                AddHandler mStat.RDGrid1.Leave, AddressOf pGrid_LostFocus
                AddHandler mStat.RDGrid1.Enter, AddressOf pGrid_GotFocus
                AddHandler RDReportCommon.ClearSelection, AddressOf mStat.ClearSelection
                mTop = RenderBlock(mStat, mTop)
            End If
        Next

        If Not RDReportCommon.PageFooter Is Nothing Then
            mStat = CreateStaticBlock(RDReportCommon.PageFooter.GetCorrespondingBlock)
            mStat.Name = "PageFooter"
            AddHandler mStat.RDGrid1.LostFocus, AddressOf pGrid_LostFocus
            AddHandler mStat.RDGrid1.GotFocus, AddressOf pGrid_GotFocus
            AddHandler RDReportCommon.ClearSelection, AddressOf mStat.ClearSelection
            ' layout page footer on bottom of page
            mBottom = Panel2.Top + Panel2.Height - pPrintMargin.Top - mStat.Height + 1
            If mBottom > mTop Then mTop = mBottom
            mTop = RenderBlock(mStat, mTop)
        End If
        ' Sending the panels to the back keeps the grids drawn above the paper and its shadow.
        Panel2.SendToBack()
        Panel1.SendToBack()
    End Sub


    ''' <summary>
    ''' Every static grid's ElementSelected goes to ElementedSelectedHandler, including the page
    ''' header and footer grids.
    ''' </summary>
    Private Function CreateStaticBlock(ByVal iBlock As RDBlock) As RDGridStatic
        Dim mStat As RDGridStatic = New RDGridStatic()
        mStat.UpdateView(iBlock, True)
        AddHandler mStat.ElementSelected, AddressOf ElementedSelectedHandler

        Return mStat
    End Function

    ''' <summary>
    ''' Adds the control before setting its Top and returns its bottom edge for stacking the next
    ''' grid.
    ''' </summary>
    Private Function RenderBlock(ByVal iBlockControl As Control, ByVal iTop As Integer) As Integer
        iBlockControl.Visible = True
        Me.Controls.Add(iBlockControl)
        iBlockControl.Top = iTop
        RenderBlock = iBlockControl.Top + iBlockControl.Height
    End Function

    ''' <summary>
    ''' Walks the controls from the last index down, so removing one does not shift the controls
    ''' still to be visited. Panels are kept. Handlers are detached so the shared
    ''' RDReportCommon.ClearSelection event no longer calls the grids being disposed.
    ''' </summary>
    Private Sub ClearBlocks()
        Log.Push(Log.Level.Info2, "Clear Blocks", Nothing)
        Dim mIntCount As Integer = Controls.Count
        Dim mControl As Control
        While mIntCount >= 1
            mControl = Controls(mIntCount - 1)


            If TypeOf mControl Is RDGridDyn Then
                CType(mControl, RDGridDyn).RdGrid1.RemoveAllControlsOnGrid()
                RemoveHandler RDReportCommon.ClearSelection, AddressOf CType(mControl, RDGridDyn).ClearSelection
                RemoveHandler CType(mControl, RDGridDyn).ElementSelected, AddressOf pGrid_RDbElementSelected
                RemoveHandler CType(mControl, RDGridDyn).RdGrid1.Leave, AddressOf pGrid_LostFocus
                RemoveHandler CType(mControl, RDGridDyn).RdGrid1.Enter, AddressOf pGrid_GotFocus
                mControl.Hide()
                Me.Controls.Remove(mControl)
                mControl.Dispose()
                mControl = Nothing
            ElseIf TypeOf mControl Is RDGridStatic Then
                CType(mControl, RDGridStatic).RDGrid1.RemoveAllControlsOnGrid()

                RemoveHandler RDReportCommon.ClearSelection, AddressOf CType(mControl, RDGridStatic).ClearSelection
                RemoveHandler CType(mControl, RDGridStatic).RDGrid1.Leave, AddressOf pGrid_LostFocus
                RemoveHandler CType(mControl, RDGridStatic).RDGrid1.Enter, AddressOf pGrid_GotFocus
                mControl.Hide()
                Me.Controls.Remove(mControl)
                mControl.Dispose()
                mControl = Nothing
            End If
            mIntCount = mIntCount - 1
        End While
    End Sub

    ''' <summary>
    ''' Does nothing until the control has a parent. The paper moves right by indent - left margin +
    ''' 15 when that is positive. For example, an indent of 40 and a margin of 30 give 25, so Left =
    ''' 25 + 25 = 50; otherwise Left is cOffset.
    ''' </summary>
    Public Sub AdjustPage()
        Dim mCurBlockGuid As String = ""
        Dim mIntValue As Integer
        If Me.Parent Is Nothing Then Exit Sub

        If Me.pGroupLevelVis = True Then
            mIntValue = RDReportCommon.GroupLevelIndent
            If (mIntValue - RDReportCommon.Report.PageSetup.MarginLeft + 15) > 0 Then
                Panel2.Left = cOffset + mIntValue - RDReportCommon.Report.PageSetup.MarginLeft + 15
            Else
                Panel2.Left = cOffset
            End If
        Else
            mIntValue = 0
            Panel2.Left = cOffset + mIntValue
        End If
        Panel1.Left = Panel2.Left + cShadeOffset

        ' A grid is matched to the current selection by comparing its block's Guid with the
        ' selection's block Guid.
        If Not pCurSelection Is Nothing Then mCurBlockGuid = pCurSelection.GetCorrespondingBlock.Guid
        Dim mDyn As RDGridDyn
        Dim mStat As RDGridStatic
        Dim mControl As Control
        Dim mWidth As Integer
        For Each mControl In Me.Controls
            If TypeOf mControl Is RDGridDyn Then
                mDyn = CType(mControl, RDGridDyn)
                ' Only grids whose query is dynamic get the group-level indent. All others are
                ' laid out without one. A grid of a closed report (its query gone) is still here when
                ' SetupPage runs for a new report; the grid update after it removes the grid.
                If mDyn.Block.Query IsNot Nothing AndAlso mDyn.Block.Query.QueryType = RDQuery.eQueryType.Dynamic Then
                    mDyn.SetIndent(mIntValue)
                Else
                    mDyn.SetIndent(0)
                End If
                If mDyn.Block.Guid = mCurBlockGuid Then
                    mDyn.RdGrid1.CurrentSelection = pCurSelection
                Else
                    mDyn.RdGrid1.CurrentSelection = Nothing
                End If
                ' Each grid is sized to its own grid width plus two pixels, and may extend beyond
                ' the paper; SetRealSize covers that case.
                mDyn.Width = mDyn.GridWidth + 2
                mDyn.BackColor = Color.White
                mWidth = mDyn.RdGrid1.GridControl1.ColWidthEntries(0).Width
                ' Shifts the grid left by its group-level strip and its first column, so the
                ' content starts at the left margin. For example, with Panel2.Left 50, margin 30,
                ' strip 20 and first column 15, Left = 50 + 30 - 20 - 15 + 2 = 47.
                mDyn.Left = Panel2.Left + pPrintMargin.Left - mDyn.sgrdGrpLvlVis.Width - mWidth + 2

            ElseIf TypeOf mControl Is RDGridStatic Then
                mStat = CType(mControl, RDGridStatic)
                If mStat.Block.Guid = mCurBlockGuid Then
                    mStat.RDGrid1.CurrentSelection = pCurSelection
                Else
                    mStat.RDGrid1.CurrentSelection = Nothing
                End If
                mStat.Width = mStat.GridWidth + 2
                mStat.BackColor = Color.White
                mWidth = mStat.RDGrid1.GridControl1.ColWidthEntries(0).Width
                ' Static grids have no group-level strip, so only the first column is offset.
                mStat.Left = Panel2.Left + pPrintMargin.Left - mWidth + 2
            Else
                ' nothing
            End If
        Next

        Call SetRealSize()
    End Sub

    ''' <summary>
    ''' Sizes the paper and its shadow to the page setup (pixels) and sets the print margins drawn
    ''' on the paper.
    ''' </summary>
    Public Sub SetupPage(ByVal iPageSetup As RDPageSetup)
        Panel2.Size = New Size(iPageSetup.WidthPixel, iPageSetup.HeightPixel)
        Panel1.Size = Panel2.Size
        ' The margins are stored relative to the paper. For example, an 800x1100 page with margins
        ' of 30, 40, 30 and 40 gives (30, 40, 740, 1020).
        pPrintMargin = New Rectangle(iPageSetup.MarginLeft, iPageSetup.MarginTop, _
            iPageSetup.WidthPixel - iPageSetup.MarginLeft - iPageSetup.MarginRight, _
            iPageSetup.HeightPixel - iPageSetup.MarginTop - iPageSetup.MarginBottom)
        ' AdjustPage moves the paper and grids to the new size; the invalidate repaints the margin
        ' rectangle.
        AdjustPage()
        Panel2.Invalidate()
    End Sub

    ''' <summary>
    ''' Starts from a minimum of the paper plus its padding, grows to the furthest right and bottom
    ''' edge of any child, and adds 10 pixels to each.
    ''' </summary>
    Private Sub SetRealSize()
        Dim maxHeight As Integer = Panel2.Height + 50 + cShadeOffset
        Dim maxWidth As Integer = Panel2.Left + Panel2.Width + cOffset + cShadeOffset
        For mIntCount As Integer = 0 To Controls.Count - 1
            Dim mControl As Control
            mControl = Controls.Item(mIntCount)
            If mControl.Width + mControl.Left > maxWidth Then
                maxWidth = mControl.Width + mControl.Left
            End If
            If mControl.Top + mControl.Height > maxHeight Then
                maxHeight = mControl.Top + mControl.Height
            End If
        Next
        Me.Width = maxWidth + 10
        Me.Height = maxHeight + 10

    End Sub

    Public Sub SaveEdits(ByVal iCell As RDCell)
        If iCell Is Nothing Then Exit Sub
        ' Grids are matched to the cell's block by comparing Guids rather than object references.
        Dim mBlock As RDBlock = iCell.GetCorrespondingBlock
        Dim mDyn As RDGridDyn
        Dim mStat As RDGridStatic
        Dim mControl As Control
        For Each mControl In Me.Controls
            If TypeOf mControl Is RDGridDyn Then
                mDyn = CType(mControl, RDGridDyn)
                If mDyn.Block.Guid <> mBlock.Guid Then
                    Continue For
                End If
            ElseIf TypeOf mControl Is RDGridStatic Then
                mStat = CType(mControl, RDGridStatic)
                If mStat.Block.Guid = mBlock.Guid Then
                End If
            End If
        Next
    End Sub
End Class
