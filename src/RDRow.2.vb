' Builds and maintains one report row. The row holds a 1-based keyed collection of RDCell objects,
' plus its height, grid coordinates, tree node, context menu and XML forms. CreateFromQuery picks
' a layout from the parent row pattern's Type. The header, footer and detail builders then walk
' the block's query dimensions left to right, adding empty cells for unused columns and
' context-bearing cells through CreateCellAndContext, which advances a column counter the caller
' passes ByRef. Most creation paths add cells at key Count+1, so the order of creation fixes each
' cell's position. After building or deserializing, CreateContextmenu rebuilds the menu, and
' setCoordinates lays out the cells and rebuilds the tree node.
Imports System.Xml
Imports com.sap.bi.et.analyzer.api
Imports System.ComponentModel
Imports com.sap.bi.et.reportdesigner.RDCommon

REM ******************************************************************************
REM     Class:  RDROW
REM ******************************************************************************

Public Class RDRow
    Inherits RDbElement

    ''' <summary>
    ''' Cells of this row, keyed by 1-based column position; builders and Deserialize append at
    ''' Count+1, InsertColumn and MoveColumn use InsertAt.
    ''' </summary>
    Dim pCells As New RDCells
    ''' <summary>
    ''' Cached row height; the Height getter overwrites it from the first cell whenever the row has
    ''' cells, so 18 only shows for a row with no cells.
    ''' </summary>
    Dim pHeight As Integer = 18

    ''' <summary>
    ''' The row takes its nesting Level from the pattern it belongs to; the builders use that Level
    ''' to choose between the top-level layout and the per-dimension layout.
    ''' </summary>
    Public Sub New(ByVal iParent As RDRowpattern)
        pParent = iParent
        Level = pParent.Level
        pExspandState = False
    End Sub
    ''' <summary>
    ''' Parameterless form with no parent or level; Deserialize and the XML serialization path do
    ''' not need them.
    ''' </summary>
    Public Sub New()
    End Sub


    ''' <summary>
    ''' BlankRow forces a row of empty cells sized from the pattern's first row.
    ''' iSuccDimStructMember is passed down to data cells as their MemberX.
    ''' </summary>
    Public Sub CreateFromQuery(Optional ByVal BlankRow As Boolean = False, Optional ByVal iSuccDimStructMember As RDMember = Nothing)

        Dim iRow As Integer = 1
        ' Every row gets the same localized "Row" text as its name; GenerateName does not make it
        ' unique.
        pName = GenerateName()

        'If not a blank row:
        If Not BlankRow Then
            ' Any Type other than header, footer or detail adds no cells, but the context menu
            ' below is still built.
            Select Case RDReportCommon.cRDRowPattern(pParent).Type
                Case "header" 'Scenario 1
                    Me.CreateHeadRow()
                Case "footer" 'Scenario 5
                    Me.CreateFootRow(iSuccDimStructMember)
                Case "detail" 'Scenario 2
                    Me.CreateDetailRow(iSuccDimStructMember)
            End Select
            'If a blank row is required:
        Else
            Dim sSectionType As String = ""
            ' The section type is looked up only when the pattern's parent is an RDSection;
            ' otherwise the empty string is passed on.
            If Not DirectCast(DirectCast(pParent, RDRowpattern).Parent, RDSection) Is Nothing Then
                sSectionType = DirectCast(DirectCast(pParent, RDRowpattern).Parent, RDSection).Type
            End If

            Me.CreateBlankrow(sSectionType)
        End If
        ' moved to CreateFromQuery to avoid double initialization of contextmenu; error occured when deserialziing
        CreateContextmenu()

    End Sub

    ''' <summary>
    ''' Creates iCols bare empty cells keyed 1..iCols. The keys only match Count+1 when the row
    ''' starts empty.
    ''' </summary>
    Public Sub CreateHeaderCells(ByVal iCols As Integer)

        Dim thisCell As RDCell

        For iCol As Integer = 1 To iCols
            thisCell = New RDCell(Me)
            thisCell.CreateEmptyCell(iCol)
            thisCell.SetPositionInCollection(iCol)
            pCells.Add(iCol, thisCell)
        Next

        Me.CreateContextmenu()
    End Sub

    ''' <summary>
    ''' Level 0 builds the top header line from every row dimension plus one column-header cell per
    ''' structure member. Deeper levels build one dimension's header cell, padded with empty cells
    ''' on both sides.
    ''' </summary>
    Private Sub CreateHeadRow()
        'Scenario 1: Row is part of Rowheaders.

        Dim iCell As RDCell
        Dim iCol As Integer = 1


        ' Level 0 is the header of the whole block; any other Level names a single row dimension
        ' by its index.
        If Level = 0 Then
            'Create the first set of cells from the data of the original header row:
            If Me.GetCorrespondingBlock.Query.ColDimensions.Count > 1 Then
                ' Only a warning: building continues and only the first column dimension is used
                ' below.
                MsgBox(RDCommon.GetTextFromBW("xxx", "This version of Report Designer only supports one dimension in Columns"), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, RDCommon.GetTextFromBW("001", "BEx Report Designer"))
            End If

            Dim iRowDimension As RDDimension
            With Me.GetCorrespondingBlock.Query
                ' iCol is passed ByRef, so each dimension's presentation and attribute cells move
                ' the counter on. The next dimension then starts where the previous one ended.
                For Each iRowDimension In .RowDimensions.Values
                    Me.InsertDimensionPresentation(iRowDimension, iCol, Nothing)

                    Me.InsertDimensionAttributes(iRowDimension, iCol)
                Next

                ' When the key figure structure sits in the columns, its members become the column
                ' headers, but only if it is the first column dimension (Posit 1). Otherwise the
                ' message is shown and no member cells are added.
                If .KeyFigDimension.Axis = BExDimension.BExAxis.COLUMNS Then
                    If .KeyFigDimension.Posit = 1 Then
                        Dim iColDimension As RDDimension = .KeyFigDimension

                        If iColDimension.IsStructure Then
                            Dim iStruct As RDMember

                            For Each iStruct In iColDimension.Members.Values
                                Me.CreateCellAndContext(Nothing, iCol, iStruct, True, True, False)
                            Next
                        Else
                            MsgBox("xxx How funnny: Keyfigure Dimension is not a structure. Please check Query definition.")
                        End If
                    Else
                        MsgBox(RDCommon.GetTextFromBW("xxx", "This version of Report Designer supports only the KeyFig Structure in Columns. Please remove other dimensions."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, RDCommon.GetTextFromBW("001", "BEx Report Designer"))
                    End If
                Else
                    ' With the key figures not on the column axis, the first column dimension must
                    ' itself be a structure to supply the header cells.
                    Dim iColDimension As RDDimension = .ColDimensions(1)
                    If iColDimension.IsStructure Then


                        Dim iStruct As RDMember

                        For Each iStruct In iColDimension.Members.Values
                            Me.CreateCellAndContext(Nothing, iCol, iStruct, True, True, False)
                        Next

                    Else
                        MsgBox(RDCommon.GetTextFromBW("xxx", "Report Designer supports exactly one Structure in Columns."), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, RDCommon.GetTextFromBW("001", "BEx Report Designer"))
                    End If
                End If

            End With
        Else
            ' The row dimension at this row's Level decides where the header cell goes; StartCol
            ' is the first grid column it occupies.
            Dim iRowDimension As RDDimension = Me.GetCorrespondingBlock.Query.RowDimensions(Level)

            'Fill the cells before the HierNodes with Blankcells
            For iBlankCell As Integer = 1 To iRowDimension.StartCol - 1
                ' CreateEmptyCell does not touch iCol, so these padding cells are not counted in
                ' iCol.
                Me.CreateEmptyCell(iBlankCell)
            Next

            ' Three cases: a plain dimension (no structure member, not a hierarchy node) gets its
            ' full presentation cells; a hierarchy node gets one cell flagged as a node; otherwise
            ' one cell for the pattern's structure member.
            If RDReportCommon.cRDRowPattern(pParent).StructMember Is Nothing And Not RDReportCommon.cRDRowPattern(pParent).isHierNode Then
                Me.InsertDimensionPresentation(iRowDimension, iCol, Nothing)
            ElseIf RDReportCommon.cRDRowPattern(pParent).isHierNode Then
                Me.CreateCellAndContext(iRowDimension, iCol, Nothing, True, False, RDReportCommon.cRDRowPattern(Parent).isHierNode)
            Else
                Me.CreateCellAndContext(iRowDimension, iCol, RDReportCommon.cRDRowPattern(pParent).StructMember, True, False, False)
            End If

            Me.InsertDimensionAttributes(iRowDimension, iCol)


            'Fill the remaining cells with blankcells
            Dim i As Integer
            ' Upper bound is the last row dimension's EndCol plus the member count of the first
            ' column dimension. For example, EndCol 3 and 4 members pads up to column 7.
            For i = iCol To CType(Me.GetCorrespondingBlock.Query.RowDimensions(Me.GetCorrespondingBlock.Query.RowDimensions.Count), RDDimension).EndCol + DirectCast(Me.GetCorrespondingBlock.Query.ColDimensions(1), RDDimension).Members.Count
                iCell = New RDCell(Me)
                iCell.CreateEmptyCell(i)
                ' Position is taken from the count before the add, so it matches the key used
                ' below when the cell is added.
                iCell.SetPositionInCollection(Me.pCells.Count + 1)

                iCell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & iCell.PositionInCollection

                'Only add new Cells if the Rows from the first row section have more cells
                If Not Me.GetCorrespondingBlock.GetRows(1) Is Nothing Then
                    ' The first row of the block acts as the width template. Once this row has as
                    ' many cells as that row, further padding cells are built but discarded.
                    If Me.pCells.Count < DirectCast(Me.GetCorrespondingBlock.GetRows(1), RDRow).getCells.Count Then
                        Me.pCells.Add(Me.pCells.Count + 1, iCell)
                        iCol += 1
                    End If
                Else
                    Me.pCells.Add(Me.pCells.Count + 1, iCell)
                    iCol += 1
                End If
            Next

        End If
     
    End Sub

    ''' <summary>
    ''' Footer rows carry sum cells: one label-style sum cell at the start of the relevant
    ''' dimension, empty cells across the remaining row-header columns, then one sum data cell per
    ''' key figure member.
    ''' </summary>
    Private Sub CreateFootRow(Optional ByVal iSuccDimStructMember As RDMember = Nothing)

        Dim iRow As Integer = 1 'why always 1?
        Dim iCol As Integer = 1

        If Level = 0 Then
            'analyze the original first row and create a cell for every query dimension after a query dimension with kf
            'if there is a structure
            Dim iDimension As RDDimension

            With Me.GetCorrespondingBlock.Query
                'create the empty row header column. Only a keyfigure / structure in the columns gets a sum.
                For Each iDimension In .RowDimensions.Values
                    ' iCol is still 1 only for the first row dimension, so only that dimension
                    ' gets the leading sum cell; later dimensions are filled with empty cells.
                    If iCol = 1 Then
                        For iCol = 1 To iDimension.EndCol
                            If iCol = 1 Then
                                'Create the first sum-cell of every row, others are empty!
                                Me.CreateCellAndContext(iDimension, iCol, Nothing, True, False, False)
                                ' CreateCellAndContext has already advanced iCol to 2. Stepping it
                                ' back lets Next move it to 2 again, so no column is skipped. With
                                ' EndCol 2: sum cell at 1, empty at 2, loop leaves iCol at 3.
                                iCol -= 1
                            Else
                                Me.CreateEmptyCell(iCol)
                            End If
                        Next
                    Else
                        ' The For loop leaves iCol at EndCol + 1, which is where the next
                        ' dimension or the sum cells continue.
                        For iCol = iDimension.StartCol To iDimension.EndCol
                            Me.CreateEmptyCell(iCol)
                        Next
                    End If
                Next

                'create the sums for all measure in the keyfig structure, but keep in mind 
                'the accumulated row-collgroup widths for the empty cells
                Dim iMember As RDMember
                ' Only column dimensions that contain key figures get sum cells. Each member's
                ' context uses the first row dimension and receives iSuccDimStructMember as its
                ' MemberX.
                For Each iDimension In .ColDimensions.Values
                    If iDimension.ContainsKeyfigure Then
                        For Each iMember In iDimension.Members.Values
                            Me.CreateCellAndContext(.RowDimensions(1), iCol, iMember, True, True, False, iSuccDimStructMember)
                        Next
                    End If
                Next
            End With
        Else
            ' For sub-level footers the dimension one level below this row's Level supplies the
            ' context, while the pattern's own RowDimension supplies the start column.
            Dim KeyFigDimension As RDDimension = Me.GetCorrespondingBlock.Query.RowDimensions(Level + 1)
            Dim iDimCell As RDDimension = Me.cRDRowPattern(pParent).RowDimension
            Dim iMember As RDMember

            ' The range includes StartCol itself, so the loop leaves iCol at StartCol + 1. For
            ' example, StartCol 3 gives empty cells 1 to 3 and the sum cell at 4.
            For iCol = 1 To iDimCell.StartCol
                Me.CreateEmptyCell(iCol)
            Next

            Me.CreateCellAndContext(KeyFigDimension, iCol, Nothing, True, False, False)
            ' Pads up to the last row dimension's EndCol; if iCol is already past it, no cell is
            ' added and the member cells follow directly.
            For iCol = iCol To CType(Me.GetCorrespondingBlock.Query.RowDimensions(Me.GetCorrespondingBlock.Query.RowDimensions.Count), RDDimension).EndCol
                Me.CreateEmptyCell(iCol)
            Next

            ' One sum data cell per member of the query's key figure dimension, continuing from
            ' the column where padding stopped.
            For Each iMember In Me.GetCorrespondingBlock.Query.KeyFigDimension.Members.Values
                Me.CreateCellAndContext(KeyFigDimension, iCol, iMember, True, True, False, iSuccDimStructMember)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Detail rows hold one dimension cell at the pattern's dimension position and then one data
    ''' cell per member of the first column dimension. iMember is the structure member this detail
    ''' row stands for.
    ''' </summary>
    Private Sub CreateDetailRow(Optional ByVal iMember As RDMember = Nothing)
        Dim iCol As Integer = 1
        ' The row dimension is chosen by the Level of the pattern's parent, not by this row's own
        ' Level.
        Dim DimensionX As RDDimension = Me.GetCorrespondingBlock.Query.RowDimensions(DirectCast(pParent, RDRowpattern).Parent.Level)
        Dim i As Integer

        ' After this loop i equals StartCol, or stays 1 when StartCol is 1, so the dimension cell
        ' lands on the dimension's first column.
        For i = 1 To DimensionX.StartCol - 1
            Me.CreateEmptyCell(i)
        Next

        If Not RDReportCommon.cRDRowPattern(pParent).RowDimension.IsStructure And Not RDReportCommon.cRDRowPattern(pParent).isHierNode And Me.cRDRowPattern(Parent).StructMember Is Nothing Then
            ' A plain dimension cell is text only when the dimension's presentation is exactly
            ' TEXT; any other presentation makes it a key cell.
            Me.CreateCellAndContext(DimensionX, i, Nothing, (DimensionX.Presentation = BExDimension.BExDimensionPresentation.TEXT), False, False)
        Else
            If RDReportCommon.cRDRowPattern(pParent).isHierNode Then
                Dim iHierNodeString As String = "[" & Me.cRDRowPattern(Parent).Name & "]"
                ' i is passed ByRef, so each call below moves i to the next column.
                Me.CreateCellAndContext(DimensionX, i, iMember, True, False, DimensionX.HierarchyActive)
            Else
                Me.CreateCellAndContext(DimensionX, i, iMember, True, False, False)
            End If

        End If

        'Create Blanks between the end of the last rowdimension and the beginning of the 
        For i = i To DimensionX.EndCol
            ' Fills the rest of the dimension's span. After the loop i is EndCol + 1, where the
            ' data cells begin.
            Me.CreateEmptyCell(i)
        Next

        Dim iDimension As RDDimension = Me.GetCorrespondingBlock.Query.ColDimensions(1)
        Dim imem As RDMember
        For Each imem In iDimension.Members.Values
            ' Each data cell carries its column member in Members, and this row's iMember as
            ' MemberX (the successor member argument).
            Me.CreateCellAndContext(DimensionX, i, imem, True, True, False, iMember)
        Next
    End Sub

    ''' <summary>
    ''' Returns the live collection, not a copy, so callers' changes act on this row directly.
    ''' </summary>
    Public ReadOnly Property getCells() As RDCells
        Get
            Return pCells
        End Get
    End Property

#Region "Properties"

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            ' The detail type is inherited from the parent element.
            Return Parent.getDetailType
        End Get
    End Property


    ''' <summary>
    ''' Writes a "row" element into the shared RIXMLDocument, lets the cells fill it, then attaches
    ''' it under the given parent node.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal iParentNode As System.Xml.XmlElement)
        Dim iNode As System.Xml.XmlElement = RDReportCommon.RIXMLDocument.CreateElement("row")
        pCells.Append_XML(iNode)
        iParentNode.AppendChild(iNode)
    End Sub

#End Region

#Region "Creation Functions"

    ''' <summary>
    ''' Adds zero, one or two cells depending on the presentation, advancing iCol once per cell.
    ''' Presentations not listed add nothing and leave iCol unchanged.
    ''' </summary>
    Private Sub InsertDimensionPresentation(ByVal iRowDimension As RDDimension, ByRef iCol As Integer, ByVal iMember As RDMember)
        Select Case iRowDimension.Presentation
            ' For the BOTHV group the first call passes isText False, which CreateCellAndContext
            ' stores as isKey True. The second call passes True, so the order is key then text.
            Case BExDimension.BExDimensionPresentation.BOTHV, BExDimension.BExDimensionPresentation.BOTHV_SHORTTEXT, _
                 BExDimension.BExDimensionPresentation.BOTHV_MEDIUMTEXT, BExDimension.BExDimensionPresentation.BOTHV_LONGTEXT
                'TextCell
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, False, False, False)

                'KeyCell
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, True, False, False)
            ' The BOTHH group reverses that order: isText True first (isKey False), then isText
            ' False (isKey True).
            Case BExDimension.BExDimensionPresentation.BOTHH, BExDimension.BExDimensionPresentation.BOTHH_SHORTTEXT, _
                 BExDimension.BExDimensionPresentation.BOTHH_MEDIUMTEXT, BExDimension.BExDimensionPresentation.BOTHH_LONGTEXT
                'KeyCell
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, True, False, False)

                'TextCell
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, False, False, False)

            ' KEY passes isText False, so the context gets isKey True.
            Case BExDimension.BExDimensionPresentation.KEY 'Key only
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, False, False, False)
            Case BExDimension.BExDimensionPresentation.TEXT, BExDimension.BExDimensionPresentation.SHORTTEXT, _
                 BExDimension.BExDimensionPresentation.MEDIUMTEXT, BExDimension.BExDimensionPresentation.LONGTEXT
                Me.CreateCellAndContext(iRowDimension, iCol, iMember, True, False, False)
        End Select
    End Sub


    ''' <summary>
    ''' Builds the result-set context for one query-bound cell, creates the cell at iCol, appends it
    ''' at Count+1 and advances iCol. The section type is tested before Level, so footer and detail
    ''' rows never reach the Level 0 branch.
    ''' </summary>
    Private Sub CreateCellAndContext(ByVal iRowDimension As RDDimension, ByRef iCol As Integer, _
                                ByVal iMember As RDMember, ByVal isText As Boolean, _
                                ByVal iIsDataCell As Boolean, ByVal iHierNode As Boolean, Optional ByVal iSuccDimStructMember As RDMember = Nothing)

        ' Every field below describes where the cell's value comes from; the cell reads it in
        ' CreateFromQuery.
        Dim CellContext As New RDResultSetContext

        With CellContext
            'Programming is done in Evaluate the structure - this is wrong! This if statement
            If iHierNode Then
                ' The hierarchy node is taken from the parent pattern, not from any argument.
                .HierNode = Me.cRDRowPattern(Parent).HierNode
            End If


            .RowDimension = iRowDimension
            .isKey = Not isText
            .isDataCell = iIsDataCell
            .SectionType = Me.cRDRowPattern(pParent).Type
            .QueryID = Me.GetCorrespondingBlock.Query.QueryID

            ' In footers every cell is a Sum. Data cells get the member in Members and the key
            ' figure dimension in ColDimensions, with the successor member as MemberX. Non-data
            ' cells get the member itself as MemberX.
            If .SectionType = "footer" Then
                .Type = RDResultSetContext.ResultSetType.Sum
                If Not iMember Is Nothing Then

                    If .isDataCell Then
                        .Members.Add(iMember)

                        .ColDimensions.Add(Me.GetCorrespondingBlock.Query.KeyFigDimension)
                        .MemberX = iSuccDimStructMember
                    Else
                        .MemberX = iMember
                    End If
                End If
            ' Detail data cells pair the member with the first column dimension. Non-data cells
            ' become DimensionX cells bound to the member through MemberX.
            ElseIf .SectionType = "detail" Then
                If iIsDataCell Then
                    .Type = RDResultSetContext.ResultSetType.Data
                Else
                    .Type = RDResultSetContext.ResultSetType.DimensionX
                End If

                If Not iMember Is Nothing Then
                    If .isDataCell Then
                        .Members.Add(iMember)
                        .ColDimensions.Add(CType(Me.GetCorrespondingBlock.Query.ColDimensions(1), RDDimension))
                        .MemberX = iSuccDimStructMember
                    Else
                        .MemberX = iMember
                    End If
                End If
            ElseIf Level = 0 Then
                'No DataCells in section header allowed, this is to protect from errors.
                If .isDataCell Then
                    ' Level 0 rows of other section types are column headers: data cells become
                    ' ColHeadX, other cells ColHeadY.
                    .Type = RDResultSetContext.ResultSetType.ColHeadX
                Else
                    'BEx Analyzer does not have logic 'ColHeadY'. This is covered by ColHeadX + the row dimension or an explicit member,
                    'depending on wether the rowdimension is part of the queries rowdimensions or not.
                    .Type = RDResultSetContext.ResultSetType.ColHeadY
                End If

                ' Unlike the other branches, column header data cells get no MemberX, even when a
                ' successor member was passed.
                If Not iMember Is Nothing Then
                    If .isDataCell Then
                        .Members.Add(iMember)
                        .ColDimensions.Add(CType(GetCorrespondingBlock.Query.ColDimensions(1), RDDimension))
                    Else
                        .MemberX = iMember

                    End If
                End If
            Else 'notDataCell
                'Nur eine Lsoung, deren Problem ist, dass kein Y in der Bex analyzer result Sske Definiert ist, 
                'Nur DataCell und hier KEyBZ?!
                If Not .isDataCell Then
                    ' Remaining cases (non-zero Level, section neither footer nor detail) are
                    ' typed like detail cells: DimensionX for labels and Data for data cells.
                    .Type = RDResultSetContext.ResultSetType.DimensionX
                Else
                    .Type = RDResultSetContext.ResultSetType.Data
                End If

                If Not iMember Is Nothing Then
                    If .isDataCell Then
                        .Members.Add(iMember)
                        .ColDimensions.Add(CType(Me.GetCorrespondingBlock.Query.ColDimensions(1), RDDimension))
                        .MemberX = iSuccDimStructMember
                    Else
                        .MemberX = iMember
                    End If
                End If
            End If
        End With

        Dim cell As New RDCell(Me)
        ' The cell receives iCol as its grid column, while its key in pCells is Count+1. The two
        ' numbers can differ when padding cells were skipped.
        cell.CreateFromQuery(iCol, CellContext)

        'Naming
        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
        pCells.Add(pCells.Count + 1, cell)

        iCol += 1
    End Sub

    ''' <summary>
    ''' iPos sets the cell's column, but the key is always Count+1, and no caller's column counter
    ''' is advanced.
    ''' </summary>
    Private Sub CreateEmptyCell(ByVal iPos As Integer)
        'Insert the Cell
        Dim cell As New RDCell(Me)
        cell.CreateEmptyCell(iPos)

        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
        pCells.Add(pCells.Count + 1, cell)
    End Sub

    ''' <summary>
    ''' Attributes get bare cells with no query context, so they have no result-set binding. Only
    ''' visible attributes count. NONE and presentations not listed add nothing.
    ''' </summary>
    Private Sub InsertDimensionAttributes(ByVal iRowDimension As RDDimension, ByRef iCol As Integer)

        'Create Attributes not part of the resultsetcontext
        Dim iAttribut As RDAttribute
        Dim cell As RDCell

        For Each iAttribut In iRowDimension.Attributes.Values
            If iAttribut.Visible Then
                Select Case iAttribut.Presentation
                    Case BExAttribute.BExPresentation.NONE

                    Case BExAttribute.BExPresentation.TEXT
                        cell = New RDCell(Me)
                        ' The position is set from the count before adding, so it matches the key
                        ' used on the next line.
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1

                    ' KEY, SHORTTEXT and LONGTEXT each need a single column, like TEXT.
                    Case BExAttribute.BExPresentation.KEY, BExAttribute.BExPresentation.SHORTTEXT, BExAttribute.BExPresentation.LONGTEXT
                        cell = New RDCell(Me)
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1

                    ' BOTHH and BOTHV both take two columns; the code builds the same two bare
                    ' cells for each.
                    Case BExAttribute.BExPresentation.BOTHH
                        'TextCell
                        cell = New RDCell(Me)
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1
                        'KeyCell
                        cell = New RDCell(Me)
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1

                    Case BExAttribute.BExPresentation.BOTHV
                        'TextCell
                        cell = New RDCell(Me)
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1
                        'KeyCell
                        cell = New RDCell(Me)
                        cell.SetPositionInCollection(Me.pCells.Count + 1)

                        cell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & cell.PositionInCollection
                        pCells.Add(pCells.Count + 1, cell)
                        iCol += 1
                End Select

            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds a row of empty cells as wide as the pattern's first row, copying each column's width
    ''' from the row just before this one. iContext is not read.
    ''' </summary>
    Private Sub CreateBlankrow(ByVal iContext As String)
        pName = GenerateName()

        Dim cell As RDCell
        Dim iCol, iCellCount As Integer
        Try

            ' If the first row cannot be read, the warning is traced and iCellCount stays 0, so no
            ' cells are created.
            iCellCount = Me.cRDRow(Me.cRDRowPattern(pParent).GetRows(1)).getCells.Count
        Catch ex As Exception
            Trace(RDCommon.eMessageClass.Warning, 1, "Error in CreateBlankRow: " & ex.Message)
        End Try

        'Retrieve the Collgroup widths

        'Retrieve the last created row in the same rowpattern
        'Remark: Do we really need this from Copy/Paste reasons?
        'Then we should use "PositionInCollection" !!!!
        Dim BaseRow As RDRow = Me.cRDRow(Me.cRDRowPattern(Me.Parent).GetRows(Me.PositionInCollection - 1))

        'create empty cells
        For iCol = 1 To iCellCount
            ' The new cell is added at key Count+1, which equals iCol here because the loop starts
            ' on an empty row.
            CreateEmptyCell(iCol)

            'Set Collgroup width to the same width as the other cells
            cell = Me.cRDCell(Me.pCells(iCol))
            ' Copying widths keeps the blank row aligned with the column groups of the rows around
            ' it.
            cell.Width = Me.cRDCell(BaseRow.pCells(iCol)).Width
        Next

    End Sub


    ''' <summary>
    ''' Each call replaces any previous menu with a new one. Callers run it once after building or
    ''' deserializing the cells, so handlers are attached to one menu only.
    ''' </summary>
    Friend Overrides Sub CreateContextmenu()
        pContextmenu = New ContextMenu

        'Add Formatitem
        pContextmenu.MenuItems.Add(Format.getContextMenu)

        'First Menu Item
        Dim iMenuItem As New MenuItem
        iMenuItem.Text = RDCommon.GetTextFromBW("003", "Insert Row")
        pContextmenu.MenuItems.Add(iMenuItem)
        ' Handlers are wired to this row instance, so each row's menu acts on its own position.
        AddHandler iMenuItem.Click, AddressOf contextMenuInsertRowBelow

        'Second Menu Item
        iMenuItem = New MenuItem
        iMenuItem.Text = RDCommon.GetTextFromBW("007", "Delete Row")
        pContextmenu.MenuItems.Add(iMenuItem)
        AddHandler iMenuItem.Click, AddressOf contextMenuDeleteRow
    End Sub

    Private Sub contextMenuInsertRowBelow(ByVal sender As Object, ByVal e As System.EventArgs)
        RDCommon.SuppressEvents = True
        ' Events are suppressed while the pattern inserts, so the single ElementChanged raised
        ' afterwards triggers one full redraw. The new row goes at this row's position + 1.
        Me.cRDRowPattern(pParent).InsertRow(Nothing, RDReportCommon.InsertDirection.Below, Me.PositionInCollection + 1)
        RDCommon.SuppressEvents = False
        OnElementChanged(RDCommon.Redrawmode.Both, Me, Nothing)
    End Sub

    Private Sub contextMenuDeleteRow(ByVal sender As Object, ByVal e As System.EventArgs)
        RDCommon.SuppressEvents = True
        ' Same suppression pattern as insert: the pattern removes this row, then one redraw covers
        ' the change.
        Me.cRDRowPattern(pParent).DeleteRow(Me)
        RDCommon.SuppressEvents = False
        OnElementChanged(RDCommon.Redrawmode.Both, Me, Nothing)
    End Sub

    Private Sub contextMenuSaveAsReusableElement(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSaveAsReusableElement(Me)
    End Sub

    Private Sub contextMenuOpenReusableElement(ByVal sender As Object, ByVal e As System.EventArgs)
        OnOpenReusableElement(Me)
    End Sub

#End Region


#Region "Base functions"

    'Generates a new name - same function as in Rowpattern!
    Public Function GenerateName() As String
        ' Returns the same localized label for every row, so row names repeat.
        Return RDCommon.GetTextFromBW("015", "Row")
    End Function

    ''' <summary>
    ''' Places the row at (Top, left), lays its cells out left to right, and rebuilds the tree node
    ''' with one child per cell. The row's Right is its cell count.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        Dim CoordsRight As New RDCommon.GridCordinates

        pCoordinates.Top = Top
        pCoordinates.Left = left
        CoordsRight.Top = Top
        CoordsRight.Left = left
        ' Bottom starts at Top, so a row with no cells ends with Bottom equal to Top.
        CoordsRight.Bottom = Top
        pCoordinates.Right = pCells.Count

        'Treenode
        pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        pTreeNode.Nodes.Clear()
        If Not (Me.Name Is Nothing) Then
            pTreeNode.Text = Me.Name
        End If

        pTreeNode.Tag = Me

        'NewDefault
        Dim icell As RDCell

        RDReportCommon.SetNodeImage(pTreeNode, com.sap.bi.et.common.BExIcons.RD_ROW, 0, 0)

        For Each icell In getCells.Values
            ' Each cell starts at the previous cell's reported Bottom and one column right of its
            ' reported Left. The last cell's Bottom becomes the row's Bottom.
            icell.setCoordinates(CoordsRight.Bottom, CoordsRight.Left)
            CoordsRight = icell.GetCoordinates
            CoordsRight.Left += 1
            pTreeNode.Nodes.Add(icell.GetTreenode)
        Next
        pCoordinates.Bottom = CoordsRight.Bottom
    End Sub

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDRow)
        End Get
    End Property

    Public Overrides Sub setName(ByVal iString As String)
        MyBase.Name = iString
    End Sub

    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Sub SetFormat(ByVal iFormat As RDbFormat)
        Format = iFormat
    End Sub

    ''' <summary>
    ''' The getter reads the height of the cell at key 1 and caches it. The setter only stores the
    ''' value; SetHeight is the one that pushes a height to the cells.
    ''' </summary>
    Public Property Height() As Integer
        Get
            If pCells.Count > 0 Then
                pHeight = RDReportCommon.cRDCell(pCells(1)).Height
            End If
            Return pHeight
        End Get
        Set(ByVal Value As Integer)
            pHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' Applies the height to every cell and redraws the grid only, unless events are suppressed.
    ''' </summary>
    Public Sub SetHeight(ByVal iHeight As Integer)
        'NewDefault
        pHeight = iHeight
        Dim icell As RDCell
        For Each icell In getCells.Values
            icell.SetHeight(iHeight)
        Next
        If Not RDCommon.SuppressEvents Then
            OnElementChanged(RDCommon.Redrawmode.GridOnly, Me, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Splits a total width evenly across the cells, rounding with CInt: 100 over 3 cells gives 33
    ''' each. Zero or negative totals give every cell width 0.
    ''' </summary>
    Public Sub SetWidth(ByVal iWidth As Integer)
        Dim icell As RDCell
        Dim iNewWidth As Integer

        If iWidth > 0 Then
            iNewWidth = CInt(iWidth / getCells.Count)
        Else
            iNewWidth = 0
        End If

        For Each icell In getCells.Values
            icell.SetWidth(iNewWidth)
        Next
    End Sub

#End Region


#Region "Serialization"

    ''' <summary>
    ''' Produces a "Row" element in SerializeXMLDocument with the base attributes, followed by each
    ''' cell's node in collection order.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim iNode As System.Xml.XmlElement = SerializeXMLDocument.CreateElement("Row")
            'Set generic Attributes; iscell is always ture here
            SerializeBase(iNode)


            Dim iCell As RDCell
            For Each iCell In pCells.Values  'sort us: cell1, cell2, 
                iNode.AppendChild(iCell.GetSerializedNode)
            Next

            Return iNode
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds cells from the child "Cell" elements in document order, keyed 1, 2, 3 and so on.
    ''' The context menu is not serialized, so it is rebuilt at the end.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        'Deserializes basic structure without subelements.
        DeserializeBase(iNode, iClone)

        Dim icell As RDCell

        Dim nodes As XmlNodeList = iNode.SelectNodes("Cell")
        Dim node As XmlNode
        Dim subnode As XmlElement
        For Each node In nodes


            subnode = CType(node, XmlElement)
            'Create Cell
            icell = New RDCell(Me)
            icell.Deserialize(subnode, iClone, Me)
            pCells.Add(pCells.Count + 1, icell)

        Next

        Me.CreateContextmenu()
    End Sub

    Public Overrides ReadOnly Property SectionType() As String
        Get
            ' The section type comes from the parent pattern.
            Return Me.Parent.SectionType
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Inserts one empty cell: with Right it goes after iColumn, otherwise at iColumn. For example,
    ''' iColumn 3 with Right inserts at 4.
    ''' </summary>
    Public Sub InsertColumn(ByVal iColumn As Integer, Optional ByVal iLocation As RDReportCommon.InsertDirection = RDReportCommon.InsertDirection.Right)
        Dim iNewCell As RDCell
        Dim iStartCell As RDCell
        Dim iNewColumn As Integer

        If iLocation = RDReportCommon.InsertDirection.Right Then
            iNewColumn = iColumn + 1
        Else
            iNewColumn = iColumn
        End If

        iNewCell = New RDCell(Me)
        iNewCell.CreateEmptyCell(iNewColumn)
        pCells.InsertAt(iNewCell, iNewColumn)

        If iNewColumn > 1 Then
            ' The height comes from cell 1, unless the new cell is cell 1, in which case cell 2 is
            ' used. The row must already have at least one other cell.
            iStartCell = Me.cRDCell(Me.pCells(1))
        Else
            iStartCell = Me.cRDCell(Me.pCells(2))
        End If
        iNewCell.Height = iStartCell.Height
    End Sub

    Public Sub DeleteColumn(ByVal iColumn As Integer)
        'NewDefault 
        If iColumn > 0 Then
            pCells.Remove(iColumn)
        End If
    End Sub

    Public Sub MoveColumn(ByVal iToPosition As Integer, ByVal iFromPosition As Integer)
        Dim iColumntmp As RDCell

        ' Either position outside 1..Count makes the call a no-op.
        If iToPosition < 1 Or iToPosition > pCells.Count Then
            Exit Sub
        End If

        If iFromPosition < 1 Or iFromPosition > pCells.Count Then
            Exit Sub
        End If

        'Store Cell
        iColumntmp = Me.cRDCell(Me.pCells(iFromPosition))
        'Delete old Cell
        Me.pCells.Remove(iFromPosition)
        'Insert at new position
        pCells.InsertAt(iColumntmp, iToPosition)

    End Sub

    ''' <summary>
    ''' Adds this row's cell at iColumn to a caller-supplied collection, so a whole column can be
    ''' gathered across rows.
    ''' </summary>
    Public Sub CollectCells(ByVal eCells As RDCells, ByVal iColumn As Integer)
        eCells.Add(Me.cRDCell(Me.pCells(iColumn)))
    End Sub

    ''' <summary>
    ''' Backing field for PositionInCollection; it is assigned only through the setter below.
    ''' </summary>
    Dim pPositionInCollection As Integer
    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal Value As Integer)
            Me.cRDRowPattern(Me.Parent).GetRows.Remove(pPositionInCollection)
            Me.cRDRowPattern(Me.Parent).GetRows.InsertAt(Me, Value)
            pPositionInCollection = Value
            OnElementChanged(RDCommon.Redrawmode.Both, Me, Nothing)
        End Set
    End Property

    ''' <summary>
    ''' Copies height and format from a reusable row, pads this row with empty cells up to the
    ''' template's width, and applies formats cell by cell for positions the template covers.
    ''' </summary>
    Public Sub ApplyFormatsFromReusableElement(ByVal iReuseElmt As RDRow)
        pHeight = iReuseElmt.Height
        pFormat = iReuseElmt.Format.Guid

        Dim iCell As RDCell
        Dim iReuseCell As RDCell
        Dim iPos As Integer

        If getCells.Count < iReuseElmt.getCells.Count Then
            ' The loop bound is computed once before any cells are added: 3 cells against a 5-cell
            ' template adds 2 empty cells.
            For iPos = 1 To iReuseElmt.getCells.Count - pCells.Count
                CreateEmptyCell(getCells.Count + 1)
            Next
        End If

        For Each iCell In pCells.Values
            ' Cells beyond the template's width keep their own formats.
            If iCell.PositionInCollection <= iReuseElmt.getCells.Count Then
                iReuseCell = Me.cRDCell(iReuseElmt.getCells(iCell.PositionInCollection))
                iCell.ApplyFormatsFromReusableElement(iReuseCell)
            End If
        Next

        'Delete from Elementcollection
        RDReportCommon.Elements.Remove(pGuid)
    End Sub

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property GetChildCollection() As com.sap.bi.et.reportdesigner.IRD_Elements
        Get
            Return pCells
        End Get
    End Property

    ''' <summary>
    ''' The clone is a serialize-then-deserialize round trip with iClone True, under the same parent
    ''' pattern. A fresh XmlDocument is assigned first so the node is created in it.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim newRow As New RDRow(Me.cRDRowPattern(Me.Parent))
        SerializeXMLDocument = New Xml.XmlDocument
        Dim newNode As XmlElement = Me.GetSerializedNode

        newRow.Deserialize(newNode, True, Me.cRDRowPattern(Me.Parent))
        Return newRow
    End Function

End Class
