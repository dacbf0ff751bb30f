Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.ReportDesigner.RDCommon
Imports com.sap.bi.et.ReportDesigner.RDReportCommon

''' <summary>
''' Second part of the row pattern: its rows, its type, the rule flags and the members of the
''' element base, which a pattern answers for the group of rows it holds.
''' </summary>
Partial Public Class RDRowpattern

#Region "Members"

    Private pRow_Coll As RDRows
    Private pType As String
    Private pIsConditionalSum As Boolean

#End Region

#Region "Types"

    ''' <summary>
    ''' Kind of a generic row pattern, one that is built independently of a query member.
    ''' </summary>
    Public Enum eGenericRowPatternType
        GenericTextNode
        GenericStructMember
        GenericMembernode
        GenericLeaf
        GenericRest
    End Enum

#End Region

#Region "Properties"

    ''' <summary>
    ''' Type of the pattern, taken over from its section: "header", "detail" or "footer".
    ''' </summary>
    Public Property Type() As String
        Get
            Return pType
        End Get
        Set(ByVal Value As String)
            pType = Value
        End Set
    End Property

    ''' <summary>
    ''' True for a rule that formats the result (sum) line of its group.
    ''' </summary>
    Public Property IsConditionalSum() As Boolean
        Get
            Return pIsConditionalSum
        End Get
        Set(ByVal Value As Boolean)
            pIsConditionalSum = Value
        End Set
    End Property

    Public Overrides Property Format() As RDFormat
        Get
            Dim lFormat As RDFormat

            ' As for sections: with merged formatting the own format, otherwise the visible
            ' format combined with the format of every row.
            If UseMergedFormating Then
                InitializeFormatIfNotYetDone()
                lFormat = OwnFormat
            Else
                lFormat = VisibleFormat.Clone
            End If
            lFormat.ClearGuids()
            If Not UseMergedFormating Then
                For Each lRow As RDRow In pRow_Coll.Values
                    lFormat.AddFormat(lRow.Format)
                Next
            End If
            Return lFormat
        End Get
        Set(ByVal Value As RDFormat)
            If UseMergedFormating Then
                If Value Is Nothing OrElse Value.IsEmpty Then
                    OwnFormat = Nothing
                Else
                    OwnFormat = Value.Clone
                End If
            Else
                ' Without merged formatting the pattern keeps no format of its own; the value
                ' goes to every row.
                For Each lRow As RDRow In pRow_Coll.Values
                    lRow.Format = Value
                Next
            End If
        End Set
    End Property

    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lFormat As RDFormat

            If UseMergedFormating Then
                InitializeFormatIfNotYetDone()
                Return OwnFormat
            End If
            lFormat = ToolbarFormat(True).Clone
            lFormat.ClearGuids()
            For Each lRow As RDRow In pRow_Coll.Values
                lFormat.AddFormat(lRow.FormatForToolbarCommands)
            Next
            Return lFormat
        End Get
    End Property

    ''' <summary>
    ''' Sum of the row heights. A pattern has no height of its own to set.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            Dim lHeight As Integer

            For Each lRow As RDRow In pRow_Coll.Values
                lHeight += lRow.Height
            Next
            Return lHeight
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    ''' <summary>
    ''' Width of the widest row. A pattern has no width of its own to set.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            Dim lWidth As Integer

            For Each lRow As RDRow In pRow_Coll.Values
                lWidth = Math.Max(lWidth, lRow.Width)
            Next
            Return lWidth
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    ''' <summary>
    ''' Only a pattern of several rows has lines between its rows.
    ''' </summary>
    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Return pRow_Coll.Count > 1
        End Get
    End Property

    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            For Each lRow As RDRow In pRow_Coll.Values
                If lRow.HasComponents Then Return True
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            For Each lRow As RDRow In pRow_Coll.Values
                If lRow.HasMergedCells Then Return True
            Next
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return pTreeNode
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Top goes on the first row, Bottom on the last row, Left and Right on every row.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        If pRow_Coll.Count = 0 Then Exit Sub

        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                cRDRow(pRow_Coll.Item(1)).ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case RDReportCommon.eBorderOrientation.Bottom
                cRDRow(pRow_Coll.Item(pRow_Coll.Count)).ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case RDReportCommon.eBorderOrientation.Left, RDReportCommon.eBorderOrientation.Right
                For Each lRow As RDRow In pRow_Coll.Values
                    lRow.ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case Else
                Log.Trace.Fail("NI", "")
        End Select
    End Sub

    ''' <summary>
    ''' Left and Right are the lines between the cells of every row; Top and Bottom are the
    ''' lines between the rows, set on every row but the first (Top) or the last (Bottom).
    ''' </summary>
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Left, RDReportCommon.eBorderOrientation.Right
                For Each lRow As RDRow In pRow_Coll.Values
                    lRow.ApplyInternalBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Top
                For lRowNr As Integer = 2 To pRow_Coll.Count
                    cRDRow(pRow_Coll.Item(lRowNr)).ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Bottom
                For lRowNr As Integer = 1 To pRow_Coll.Count - 1
                    cRDRow(pRow_Coll.Item(lRowNr)).ApplyOuterBorders(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case Else
                Log.Trace.Fail("NI", "")
        End Select
    End Sub

    ''' <summary>
    ''' Gives every row as many cells as the first row of iRefRowPattern, with the same widths,
    ''' so that a pattern built on its own lines up with the pattern it is placed next to.
    ''' </summary>
    ''' <param name="iRefRowPattern">pattern whose first row gives the columns</param>
    Public Sub AlignCellsAfterInsertRow(ByVal iRefRowPattern As RDRowpattern)
        Dim lRefRow As RDRow

        If iRefRowPattern Is Nothing OrElse iRefRowPattern.GetRows.Count = 0 Then Exit Sub
        lRefRow = cRDRow(iRefRowPattern.GetRows.Item(1))

        For Each lRow As RDRow In pRow_Coll.Values
            While lRow.getCells.Count < lRefRow.getCells.Count
                lRow.InsertColumn(lRow.getCells.Count)
            End While
            While lRow.getCells.Count > lRefRow.getCells.Count
                lRow.DeleteColumn(lRow.getCells.Count)
            End While
            For lCellNr As Integer = 1 To lRow.getCells.Count
                cRDCell(lRow.getCells.Item(lCellNr)).Width = cRDCell(lRefRow.getCells.Item(lCellNr)).Width
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets the expander of the hierarchy fields: in a hierarchy node pattern the first field of
    ''' the hierarchy's first column (no attribute, no data) shows one; every other field none.
    ''' </summary>
    Public Sub SetHierarchyExpander()
        Dim lContext As RDResultSetContext
        Dim lExpander As Boolean

        For Each lRow As RDRow In pRow_Coll.Values
            For Each lCell As RDCell In lRow.getCells.Values
                lExpander = isHierNode AndAlso lCell.PositionInCollection = RowDimension.StartCol
                For Each lComponent As RDCellComponent In lCell.Components.Values
                    lContext = lComponent.CellContext
                    If lContext IsNot Nothing AndAlso lContext.HierNode IsNot Nothing Then
                        ' One expander per cell at most.
                        lContext.HierNode.HasExpander = lExpander AndAlso Not lContext.IsAttribute AndAlso Not lContext.IsDataCell
                        If lContext.HierNode.HasExpander Then lExpander = False
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Brings the merges in line with the cells after rows or columns were added or removed:
    ''' every merge master re-forms its area from the follow cells left, and Merges is rebuilt
    ''' from the masters.
    ''' </summary>
    Public Sub UpdateMergeInformation()
        Dim lCells As RDCells = GetCells()
        Dim lMasters As New RDCells

        For Each lCell As RDCell In lCells.Values
            If lCell.isMergedMaster Then lMasters.Add(lCell)
        Next
        pMerges.Clear()
        For Each lCell As RDCell In lMasters.Values
            lCell.ReorganizeMerging(lCells)
            If lCell.isMergedMaster Then addMerge(lCell.MergeCoordinates)
        Next
    End Sub

    ''' <summary>
    ''' Asks for a number of rows and a direction and inserts that many rows above or below
    ''' position iPos, each a copy of iRowToCopy.
    ''' </summary>
    Public Sub InsertRows(ByVal iRow As RDRow, ByVal iRowToCopy As RDRow, ByVal iPos As Integer)
        Dim lForm As New frmInsertRowsCols
        Dim lResult As DialogResult = DialogResult.OK
        Dim lPos As Integer = iPos
        Dim lSuppress As Boolean = SuppressEvents

        lForm.InsertionType = frmInsertRowsCols.eInsertionType.Rows
        If Not Log.Trace.UnitTestsMode Then
            lResult = lForm.ShowDialog(Controller.RDControl)
        Else
            lForm.ProcessOffline()
        End If
        If lResult <> DialogResult.OK Then Exit Sub
        If RDCommon.Trace.Recorder.RecordTrace Then RDCommon.Trace.Recorder.AddTraceInfo(lForm.NumberOfRowsCols & "\" & lForm.Direction.ToString)

        If lForm.Direction = InsertDirection.Below Then lPos = iPos + 1
        SuppressEvents = True
        For lCount As Integer = 1 To lForm.NumberOfRowsCols
            InsertRow(iRow, iRowToCopy, lForm.Direction, lPos)
        Next
        SuppressEvents = lSuppress
        GetCorrespondingBlock.UpdateMergeInformation()
        OnElementChanged(RedrawMode.All, GetCorrespondingBlock, Nothing)
    End Sub

#End Region

End Class 'RDRowpattern
