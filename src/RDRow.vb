' Builds and manages one row of cells in a report-designer block, either laid out from the block's
' query as a header, footer or detail row, or as a blank row copied from sibling rows. The layout
' methods add cells left to right through CreateCellAndContext and CreateEmptyCell. A column
' counter passed ByRef tracks the next free column, and each cell goes into pCells under the key
' Count+1. Format, height, width, borders, merging and the tree node are all worked out from those
' cells. The row also saves its cells to XML, and Clone builds its copy by reading that XML back.
' The context menu forwards insert, delete, merge and height edits to the parent row pattern, the
' block or the controller.
Imports System.Xml
Imports com.sap.bi.et.analyzer.api
Imports com.sap.bi.et.common.appl
Imports com.sap.ip.bi.xl.baseXL.util.enumHelper
Imports System.Collections.Generic

Public Class RDRow
    Inherits RDbElement

    ''' <summary>
    ''' Cells of this row, keyed 1..n in the order they were added because every builder uses
    ''' Count+1 as the key; lookups such as pCells(n) and Item(1) elsewhere rely on that numbering.
    ''' </summary>
    Private pCells As New RDCells
    ''' <summary>
    ''' Shared name prefix, looked up once for the class; GenerateName appends a space and the row
    ''' position to it.
    ''' </summary>
    Private Shared mNamePrefix As String = RDCommon.GetTextFromBW("015", "Row")

    ''' <summary>
    ''' Copies the pattern's Level, which decides which branch the header, footer and detail layouts
    ''' take.
    ''' </summary>
    Public Sub New(ByVal iParent As RDRowpattern)
        pParent = iParent

        Level = pParent.Level
        pExspandState = False
    End Sub

    ''' <summary>
    ''' Leaves parent and Level unset; the layout methods below read pParent and Level.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Names the row first, then picks a builder from the pattern's Type string. An unknown type
    ''' only logs a debug failure, so the row keeps no cells. Blank rows get the section type (empty
    ''' when the pattern has no parent) and an optional row to copy widths and formats from.
    ''' </summary>
    Public Sub CreateFromQuery(Optional ByVal BlankRow As Boolean = False, Optional ByVal iSuccDimStructMember As RDMember = Nothing, Optional ByVal iRowToCopy As RDRow = Nothing)

        'Wenn Level > 0 dann siehe Merlin/Doc/Diagram_Rows/Block:
        Dim Col As Integer = 1

        GenerateName()

        If BlankRow = False Then
            ' The pattern's Type string chooses which of the three layouts is built.
            Dim RowType As String = RDReportCommon.cRDRowPattern(pParent).Type

            If RowType = "header" Then
                CreateHeadRow()
            ElseIf RowType = "footer" Then
                CreateFootRow(iSuccDimStructMember)
            ElseIf RowType = "detail" Then
                CreateDetailRow(iMember:=iSuccDimStructMember)
            Else
                Log.Debug.Fail("Case Else")
            End If
        Else
            Dim iContext As String = ""

            ' DirectCast throws on a parent of another type instead of returning Nothing, so this
            ' check only guards against a missing parent.
            If DirectCast(DirectCast(pParent, RDRowpattern).Parent, RDSection) IsNot Nothing Then
                iContext = DirectCast(DirectCast(pParent, RDRowpattern).Parent, RDSection).Type
            End If

            CreateBlankrow(iContext, iRowToCopy)
        End If


    End Sub

    ''' <summary>
    ''' Adds iCols empty cells whose column, position and key are all the loop counter 1..iCols;
    ''' zero or a negative count adds nothing.
    ''' </summary>
    Public Sub CreateHeaderCells(ByVal iCols As Integer)

        For Col As Integer = 1 To iCols

            Dim lCell As New RDCell(Me)
            lCell.CreateEmptyCell(Col)
            lCell.SetPositionInCollection(Col)
            pCells.Add(Col, lCell)
        Next


    End Sub

    ''' <summary>
    ''' At Level 0 this builds the column-title row: title cells for each row dimension and its
    ''' attributes, then one title cell per member of the column structure. At deeper levels it
    ''' fills the columns before the level's dimension with empty cells, adds that dimension's
    ''' presentation and attribute cells, then pads the row with empty cells out to the full width.
    ''' </summary>
    Private Sub CreateHeadRow()

        'Wenn Level > 0 dann siehe Merlin/Doc/Diagram_Rows/Block:
        Dim Col As Integer = 1

        If Level = 0 Then
            ' More than one column dimension only raises an error message; building carries on
            ' with the first one.
            If GetCorrespondingBlock.Query.ColDimensions.Count > 1 Then
                Message.Error("", RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbNewLine & RDCommon.GetTextFromBW("717", "Query needs either characteristic or keyfigure structure."))
            End If

            'Spaltenüberschriften Zeile 1
            For Each lRowDimension As RDDimension In GetCorrespondingBlock.Query.RowDimensions.Values

                'Überschrift Hierarchie:
                'nicht Auswerten: Dimensionsname, die Hierarchie wird als Dimension bei der Abfragendefinition behandelt!

                InsertDimensionPresentation(lRowDimension, Col, Nothing, lRowDimension.HierarchyActive)
                InsertDimensionAttributes(lRowDimension, Col)

            Next lRowDimension


            'Spalten
            'Spaltenstruktur (EXCEL 1 matches)
            'Abfragedefinition
            Dim lColDimension As RDDimension
            ' A key-figure structure on the column axis is accepted only as the first column
            ' dimension (Posit 1). Its members become cells flagged as data. In the other branch,
            ' the first column dimension's members become title cells that are not flagged as
            ' data.
            If GetCorrespondingBlock.Query.KeyFigDimension.Axis = BExDimension.BExAxis.ColAxis Then
                If GetCorrespondingBlock.Query.KeyFigDimension.Posit = 1 Then
                    lColDimension = GetCorrespondingBlock.Query.KeyFigDimension

                    If lColDimension.IsStructure Then
                        ' Passing Nothing as the row dimension makes CreateCellAndContext type
                        ' these cells as ColHeadX, with the member and the first column dimension
                        ' added to their context.
                        For Each lDMember As RDMember In lColDimension.Members.Values
                            'Spaltenüberschriften beim Drilldowm auf die  Struktur
                            CreateCellAndContext(Nothing, Col, lDMember, New RDPresentation(RDPresentation.ePresentation.TEXT), True, False)

                        Next
                    Else
                        Message.Error("", RDCommon.GetTextFromBW("720", "Inconsistency: Keyfigure Dimension is not a structure. Please check Query definition."))
                    End If
                Else
                    'Reportdesigner sunnortet Drilldown auf das, was in der Spalte eingelegt wird, NICHT
                    Message.Error("", RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbNewLine & RDCommon.GetTextFromBW("718", "Exactly 1 structure allowed on column axis. Remove other dimensions."))
                End If


            Else
                lColDimension = GetCorrespondingBlock.Query.ColDimensions.Item(1)

                If lColDimension.IsStructure Then
                    For Each lDMember As RDMember In lColDimension.Members.Values
                        'Spaltenüberschriften
                        CreateCellAndContext(Nothing, Col, lDMember, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False)
                    Next

                Else
                    'Reportdesigner sunnortet Drilldown auf das, was in der Spalte eingelegt wird, NICHT
                    Message.Error("", RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbNewLine & RDCommon.GetTextFromBW("718", "Exactly 1 structure allowed on column axis. Remove other dimensions."))
                End If

            End If

        Else

            ' RowDimensions is indexed by Level, so a level-2 header describes the second row
            ' dimension.
            Dim ctlQLogic As RDDimension = GetCorrespondingBlock.Query.RowDimensions.Item(Level)
            Dim iCol As Integer = 1

            'Fall False muss der Wert der Spalte vor DimensionX aufgefüllt werden
            For C As Integer = 1 To ctlQLogic.StartCol - 1
                CreateEmptyCell(C)
            Next C

            iCol = ctlQLogic.StartCol

            ' A structure member on the pattern is shown without a hierarchy; otherwise the
            ' dimension's own hierarchy flag applies.
            If cRDRowPattern(pParent).StructMember Is Nothing Then
                InsertDimensionPresentation(ctlQLogic, iCol, Nothing, ctlQLogic.HierarchyActive)
            Else
                InsertDimensionPresentation(ctlQLogic, iCol, cRDRowPattern(pParent).StructMember, False)
            End If

            InsertDimensionAttributes(ctlQLogic, iCol)

            'sonst leere Zelle (ohne Kontext)
            'Label with empty cells
            For C As Integer = iCol To DirectCast(GetCorrespondingBlock.Query.RowDimensions.Item(GetCorrespondingBlock.Query.RowDimensions.Count), RDDimension).EndCol + DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension).Members.Count
                Dim lCell As New RDCell(Me)

                lCell.CreateEmptyCell(C)
                ' The position follows the real cell count rather than C, so it still matches the
                ' key if earlier steps added more or fewer cells than columns.
                lCell.SetPositionInCollection(pCells.Count + 1)
                lCell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & lCell.PositionInCollection

                ' When the block has a first row, cells are added only while this row is shorter
                ' than that row, so padding never makes it wider. iCol advances only when a cell
                ' is really added.
                If GetCorrespondingBlock.GetRows.Item(1) IsNot Nothing Then
                    If pCells.Count < DirectCast(GetCorrespondingBlock.GetRows.Item(1), RDRow).getCells.Count Then

                        pCells.Add(pCells.Count + 1, lCell)
                        iCol = iCol + 1
                    End If
                Else
                    pCells.Add(pCells.Count + 1, lCell)
                    iCol = iCol + 1
                End If



            Next C

        End If

    End Sub


    ''' <summary>
    ''' Builds a sum row. At Level 0 it lays out a label and empty cells over the row-dimension
    ''' columns, then one data cell per member of every column dimension. At deeper levels it leaves
    ''' the pattern's dimension columns empty and labels the dimension at Level+1. It adds an
    ''' optional structure label for Level+2, pads to the last row-dimension column, and finishes
    ''' with data cells from the key-figure or column structure.
    ''' </summary>
    Private Sub CreateFootRow(Optional ByVal iSuccDimStructMember As RDMember = Nothing)

        Dim ctlQLogic As RDDimension
        Dim m As RDMember
        Dim iCol As Integer = 1

        Dim Col As Integer = 1
    
        If Level = 0 Then
            For Each ctlQLogic In GetCorrespondingBlock.Query.RowDimensions.Values
                'wen Spalte=1: Den Start finden und Comment setzen
                'Wenn Spalte > 1: nur errechnete, sonst leere Zellen eintragen
                If Col = 1 Then

                    ' The first row dimension gets a text cell at column 1, and the For loop below
                    ' continues from column 2. For example, EndCol 3 gives a text cell at 1, empty
                    ' cells at 2 and 3, and leaves Col at 4.
                    If Col <= ctlQLogic.EndCol Then
                        CreateCellAndContext(ctlQLogic, Col, Nothing, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False, , Nothing)
                    End If

                    For Col = Col To ctlQLogic.EndCol
                        CreateEmptyCell(Col)
                    Next Col

                Else
                    ' A structure row dimension gets a single text label whose context MemberX is
                    ' iSuccDimStructMember, because footer cells without a member take that value.
                    If ctlQLogic.IsStructure Then
                        CreateCellAndContext(ctlQLogic, Col, Nothing, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False, iSuccDimStructMember, Nothing)
                    Else
                        ' This loop restarts Col at StartCol, so it expects StartCol to equal the
                        ' next free column; otherwise cell columns and Col drift apart.
                        For Col = ctlQLogic.StartCol To ctlQLogic.EndCol

                            CreateEmptyCell(Col)
                        Next Col
                    End If

                End If
            Next ctlQLogic

            ' Every data cell is tied to the first row dimension, and its context adds the first
            ' column dimension with the member, whichever column dimension the member came from.
            For Each ctlQLogic In GetCorrespondingBlock.Query.ColDimensions.Values
                For Each m In ctlQLogic.Members.Values
                    CreateCellAndContext(DirectCast(GetCorrespondingBlock.Query.RowDimensions.Item(1), RDDimension), Col, m, New RDPresentation(RDPresentation.ePresentation.TEXT), True, False, iSuccDimStructMember, Nothing)
                Next m
            Next ctlQLogic

        Else

            'Wenn Column 1 gibt Member nicht gesetzt wird nur Text ausgegeben
            'Spalte < column von DimX leere Zelle!
            'Spalte = 1 Kopfdaten setzen

            ctlQLogic = cRDRowPattern(pParent).RowDimension


            ' After this loop Col is EndCol+1, the first column after the pattern's own dimension.
            For Col = 1 To ctlQLogic.EndCol
                CreateEmptyCell(Col)
            Next Col


            Dim RowDimX As RDDimension

            ' The label in this row belongs to the row dimension at Level+1.
            RowDimX = DirectCast(GetCorrespondingBlock.Query.RowDimensions.Item(Level + 1), RDDimension)

            ' The label is placed only while Col is still inside that dimension's columns.
            If Col <= RowDimX.EndCol Then
                CreateCellAndContext(RowDimX, Col, Nothing, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False, , Nothing)
            End If

            ' Prevents reading past the end: with 3 row dimensions, Level 1 reads item 3 and Level
            ' 2 skips this block.
            If Level + 2 <= GetCorrespondingBlock.Query.RowDimensions.Count Then
                Dim StructDim As RDDimension = DirectCast(GetCorrespondingBlock.Query.RowDimensions.Item(Level + 2), RDDimension)

                If StructDim.IsStructure Then
                    ' Pads up to RowDimX.EndCol, so the structure label lands on the column just
                    ' after it.
                    For Col = Col To RowDimX.EndCol
                        CreateEmptyCell(Col)
                    Next Col
                    CreateCellAndContext(StructDim, Col, Nothing, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False, iSuccDimStructMember, Nothing)
                End If
            End If

            ' Pads to the last row-dimension column so data cells start right after it; if Col is
            ' already past it, nothing is added.
            For Col = Col To DirectCast(GetCorrespondingBlock.Query.RowDimensions.Item(GetCorrespondingBlock.Query.RowDimensions.Count), RDDimension).EndCol
                CreateEmptyCell(Col)
            Next Col

            ' Data cells come from key-figure members when that dimension is on the column axis.
            ' Otherwise they come from the first column dimension, but only if it is a structure;
            ' if not, a message box warns and no data cells are added.
            If GetCorrespondingBlock.Query.KeyFigDimension.Axis = BExDimension.BExAxis.ColAxis Then

                For Each m In GetCorrespondingBlock.Query.KeyFigDimension.Members.Values
                    CreateCellAndContext(RowDimX, Col, m, New RDPresentation(RDPresentation.ePresentation.TEXT), True, False, iSuccDimStructMember, Nothing)
                Next m

            Else

                ctlQLogic = GetCorrespondingBlock.Query.ColDimensions.Item(1)

                If ctlQLogic.IsStructure Then
                    For Each m In ctlQLogic.Members.Values
                        CreateCellAndContext(RowDimX, Col, m, New RDPresentation(RDPresentation.ePresentation.TEXT), True, False, iSuccDimStructMember, Nothing)
                    Next m
                Else
                    MsgBox(RDCommon.GetTextFromBW("713", "Report Desinger does not support this Query Drilldown.") & vbNewLine & RDCommon.GetTextFromBW("718", "Exactly 1 structure allowed on column axis. Remove other dimensions."), MsgBoxStyle.Exclamation, BExRD)
                End If

            End If
        End If
    End Sub


    ''' <summary>
    ''' Builds a detail row for the row dimension picked by the Level of the pattern's parent. It
    ''' adds empty cells before StartCol, the dimension's presentation and attribute cells, and
    ''' padding to EndCol. Then it adds one data cell per member of the first column dimension, each
    ''' with iMember set as MemberX in its context.
    ''' </summary>
    Private Sub CreateDetailRow(Optional ByVal iMember As RDMember = Nothing)
        '1. Zeile nach Footer
        'if Zeile = 1: Dimx wird zu Text / Kostenart etc
        'if zeile > 1: Dimx wird zu MemberText für Kopfzeile zB Kostenart
        'Spalten-Defintion 


        'Wenn Level > 0 dann siehe Merlin/Doc/Diagram_Rows/Block:
        Dim Col As Integer = 1
        Dim C As Integer
        Dim Member As RDMember

        Dim ctlQLogic As RDDimension = GetCorrespondingBlock.Query.RowDimensions(DirectCast(pParent, RDRowpattern).Parent.Level)


        'Fall False muss der Wert der Spalte vor DimensionX aufgefüllt werden
        For Col = 1 To ctlQLogic.StartCol - 1
            CreateEmptyCell(Col)
        Next Col

        ' The hierarchy flag is used only when the pattern's dimension is not a structure and the
        ' pattern carries no structure member; otherwise iMember is shown flat.
        If cRDRowPattern(pParent).RowDimension.IsStructure = False And cRDRowPattern(Parent).StructMember Is Nothing Then
            InsertDimensionPresentation(ctlQLogic, Col, Nothing, ctlQLogic.HierarchyActive)
        Else
            InsertDimensionPresentation(ctlQLogic, Col, iMember, False)
        End If

        InsertDimensionAttributes(ctlQLogic, Col)

        'sonst leere Zelle (ohne Kontext)
        'Label with empty cells
        For C = Col To ctlQLogic.EndCol
            CreateEmptyCell(C)
        Next C

        Dim ColDim As RDDimension = DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension)

        For Each Member In ColDim.Members.Values

            'Zeilen und Spaltenwert
            CreateCellAndContext(ctlQLogic, C, Member, New RDPresentation(RDPresentation.ePresentation.TEXT), True, False, iMember, Nothing)
        Next Member

    End Sub


    ''' <summary>
    ''' iPos sets the cell's column, but the key is Count+1 whatever iPos is, so keys stay
    ''' contiguous. The name uses the position that CreateEmptyCell gave the cell.
    ''' </summary>
    Private Sub CreateEmptyCell(ByVal iPos As Integer)
        Dim emptyCell As New RDCell(Me)
        emptyCell.CreateEmptyCell(iPos)
        emptyCell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & emptyCell.PositionInCollection
        pCells.Add(pCells.Count + 1, emptyCell)
    End Sub


    ''' <summary>
    ''' At Level 0 a single text title is made only for a presentation met while iCol equals
    ''' StartCol, and every other presentation becomes an empty cell. For example, two presentations
    ''' from StartCol 1 give a title at 1, an empty cell at 2, and leave iCol at 3. At deeper levels
    ''' each presentation gets its own cell. No presentations leaves iCol unchanged.
    ''' </summary>
    Private Sub InsertDimensionPresentation(ByVal iRowDimension As RDDimension, _
                                            ByRef iCol As Integer, ByVal iMember As RDMember, _
                                            ByVal iHierActive As Boolean)

        For Each lRowPresentaion As RDPresentation In iRowDimension.Presentations
            If Level = 0 Then
                If iCol = iRowDimension.StartCol Then
                    CreateCellAndContext(iRowDimension, iCol, iMember, New RDPresentation(RDPresentation.ePresentation.TEXT), False, iHierActive)
                Else
                    CreateEmptyCell(iCol)
                    iCol = iCol + 1
                End If
            Else
                CreateCellAndContext(iRowDimension, iCol, iMember, cRDPresentation(lRowPresentaion), False, iHierActive)
            End If
        Next

    End Sub


    ''' <summary>
    ''' Builds the result-set context for one cell from the section type and the level, creates the
    ''' cell at iCol, appends it under key Count+1 and advances iCol. Footer cells are Sum, detail
    ''' cells are Data or DimensionY, Level-0 headers are ColHeadX or ColHeadY, and deeper header
    ''' cells are DimensionY or Data.
    ''' </summary>
    Private Sub CreateCellAndContext(ByVal iRowDimension As RDDimension, ByRef iCol As Integer, ByVal iMember As RDMember, _
    ByVal iPresentation As RDPresentation, ByVal iIsDataCell As Boolean, _
    ByVal iHierNode As Boolean, Optional ByVal iSuccDimStructMember As RDMember = Nothing, _
    Optional ByVal iAttribute As RDAttribute = Nothing)

        Dim cContextX As New RDResultSetContext

        Dim HierNode As RDHierNode

        With cContextX

            ' A hierarchy node is attached only at deeper levels when requested, as a clone of the
            ' pattern's node; a missing node only stops in debug.
            If iHierNode = True And Level > 0 Then

                HierNode = cRDRowPattern(Parent).HierNode

                If HierNode IsNot Nothing Then
                    .HierNode = HierNode.Clone
                Else
                    Log.Debug.StopHere("HierNode is Nothing")
                End If

            End If
            .RowDimension = iRowDimension
            .IsDataCell = iIsDataCell
            .SectionType = cRDRowPattern(pParent).Type
            .QueryID = GetCorrespondingBlock.Query.QueryID
            .Presentation = iPresentation
            ' IsAttribute is True exactly when an attribute was passed in.
            .IsAttribute = Not iAttribute Is Nothing
            .Attribute = iAttribute

            ' In footers a data cell keeps the column member in Members and the successor
            ' structure member as MemberX, and a non-data cell shows its member as MemberX. With
            ' no member, MemberX falls back to iSuccDimStructMember.
            If .SectionType = "footer" Then
                .Type = RDResultSetContext.ResultSetType.Sum

                If iMember IsNot Nothing Then
                    If .IsDataCell Then
                        .Members.Add(iMember)
                        .ColDimensions.Add(GetCorrespondingBlock.Query.ColDimensions(1))
                        .MemberX = iSuccDimStructMember
                    Else
                        .MemberX = iMember
                    End If
                Else
                    .MemberX = iSuccDimStructMember
                End If
            ElseIf .SectionType = "detail" Then
                If iIsDataCell Then
                    .Type = RDResultSetContext.ResultSetType.Data
                Else
                    .Type = RDResultSetContext.ResultSetType.DimensionY
                End If

                ' A detail cell without a member gets no member context at all.
                If iMember IsNot Nothing Then
                    If .IsDataCell Then
                        .Members.Add(iMember)
                        .ColDimensions.Add(DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension))
                        .MemberX = iSuccDimStructMember
                    Else
                        .MemberX = iMember
                    End If
                End If


            Else

                ' Every section type other than footer and detail, including header, is typed by
                ' level here.
                If Level = 0 Then
                    If .RowDimension Is Nothing Then
                        .Type = RDResultSetContext.ResultSetType.ColHeadX
                    Else
                        .Type = RDResultSetContext.ResultSetType.ColHeadY
                    End If

                    If iMember IsNot Nothing Then
                        If .RowDimension Is Nothing Then
                            .Members.Add(iMember)
                            .ColDimensions.Add(DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension))
                        Else
                            .MemberX = iMember
                        End If
                    End If
                Else
                    If Not .IsDataCell Then
                        .Type = RDResultSetContext.ResultSetType.DimensionY
                    Else
                        .Type = RDResultSetContext.ResultSetType.Data
                    End If

                    If iMember IsNot Nothing Then
                        If .IsDataCell Then
                            .Members.Add(iMember)
                            .ColDimensions.Add(DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension))
                            .MemberX = iSuccDimStructMember
                        Else
                            .MemberX = iMember
                        End If
                    End If
                End If
            End If
        End With 'cContextX


        ' The cell takes iCol as its column, but the key is the running count, matching
        ' CreateEmptyCell.
        Dim lCell As New RDCell(Me)
        lCell.CreateFromQuery(iCol, cContextX)
        lCell.Name = RDCommon.GetTextFromBW("018", "Cell") & " " & lCell.PositionInCollection
        pCells.Add(pCells.Count + 1, lCell)
        iCol = iCol + 1

    End Sub

    ''' <summary>
    ''' Adds cells for visible attributes only. At Level 0 each attribute gets a text title for its
    ''' first presentation and empty cells for the rest; CurrCol remembers where each attribute
    ''' started. For example, three presentations at iCol 5 give a title at 5, empty cells at 6 and
    ''' 7, and CurrCol becomes 8. At deeper levels every presentation gets its own cell.
    ''' </summary>
    Private Sub InsertDimensionAttributes(ByVal iRowDimension As RDDimension, ByRef iCol As Integer)
        Dim CurrCol As Integer = iCol

        For Each lAttribute As RDAttribute In iRowDimension.Attributes.Values
            If lAttribute.Visible Then

                For Each lRowPresentation As RDPresentation In lAttribute.Presentations
                    If Level = 0 Then
                        If iCol = CurrCol Then
                            CreateCellAndContext(iRowDimension, iCol, Nothing, New RDPresentation(RDPresentation.ePresentation.TEXT), False, False, , lAttribute)
                        Else
                            CreateEmptyCell(iCol)
                            iCol = iCol + 1
                        End If
                    Else
                        CreateCellAndContext(iRowDimension, iCol, Nothing, cRDPresentation(lRowPresentation), False, False, , lAttribute)
                    End If
                Next
            End If

            CurrCol = iCol
        Next


    End Sub

    ''' <summary>
    ''' Copies the cell count of the pattern's first row, then copies widths either from iRowToCopy
    ''' (plus its own format when set) or from the row at this row's position minus one. If the
    ''' count lookup throws, it is logged and the count stays 0, so no cells are made.
    ''' </summary>
    Private Sub CreateBlankrow(ByVal iContext As String, ByVal iRowToCopy As RDRow)

        Dim lNoOfCell As Integer

        GenerateName()

        Try
            lNoOfCell = cRDRow(cRDRowPattern(pParent).GetRows(1)).getCells.Count
        Catch ex As Exception
            Log.Debug.Exception(ex, "Error in CreateBlankRow")
        End Try

        For lCellNr As Integer = 1 To lNoOfCell
            CreateEmptyCell(lCellNr)

            ' Key lCellNr matches the cell just added only if pCells started out empty.
            Dim lCell As RDCell = cRDCell(pCells(lCellNr))

            If iRowToCopy Is Nothing Then
                ' Without a row to copy, the widths come from the row at PositionInCollection - 1
                ' in the same pattern.
                Dim lSuccRow As RDRow = cRDRow(cRDRowPattern(Parent).GetRows(PositionInCollection - 1))

                lCell.Width = cRDCell(lSuccRow.pCells(lCellNr)).Width

            Else
                ' Widths come from iRowToCopy cell by cell, so that row needs at least as many
                ' cells as the pattern's first row.
                lCell.Width = cRDCell(iRowToCopy.pCells(lCellNr)).Width

                If cRDCell(iRowToCopy.pCells(lCellNr)).OwnFormat IsNot Nothing Then
                    lCell.Format = cRDCell(iRowToCopy.pCells(lCellNr)).OwnFormat
                End If

            End If

        Next lCellNr

    End Sub

    ''' <summary>
    ''' With merged formatting the row returns its own format after lazy setup. Otherwise it clones
    ''' the visible format and folds in each cell's format through AddFormat. GUIDs are cleared on
    ''' the result either way.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            Dim lFormat As RDFormat = Nothing
            Dim lChild As DictionaryEntry

            If UseMergedFormating Then
                InitializeFormatIfNotYetDone()

                lFormat = OwnFormat
            Else
                '[Performance] Clone ohne Kopie von Formataen
                lFormat = VisibleFormat.Clone()
            End If

            lFormat.ClearGuids()

            If Not UseMergedFormating Then

                For Each lChild In GetChildCollection
                    lFormat.AddFormat(cRDCell(lChild.Value).Format)

                Next
            End If

            Return lFormat
        End Get
        Set(ByVal Value As RDFormat)
            Dim lChild As DictionaryEntry

            ' With merged formatting an empty or missing value clears the own format, and any
            ' other value is stored as a clone; otherwise the same value is pushed to every cell.
            If UseMergedFormating Then

                If Value Is Nothing OrElse Value.IsEmpty Then
                    OwnFormat = Nothing
                Else
                    OwnFormat = Value.Clone()
                End If

            Else
                For Each lChild In GetChildCollection()
                    cRDCell(lChild.Value).Format = Value
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same steps as Format, but it starts from ToolbarFormat(True) and folds in each cell's
    ''' toolbar format.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lFormat As RDFormat = Nothing
            Dim lChild As DictionaryEntry

            If UseMergedFormating Then
                InitializeFormatIfNotYetDone()

                lFormat = OwnFormat
            Else
                lFormat = ToolbarFormat(True).Clone()
            End If

            lFormat.ClearGuids()

            If Not UseMergedFormating Then

                For Each lChild In GetChildCollection
                    lFormat.AddFormat(cRDCell(lChild.Value).FormatForToolbarCommands)
                Next
            End If

            Return lFormat
        End Get
    End Property

    ''' <summary>
    ''' Top and bottom borders go on every cell; left goes only on cell 1 and right only on the last
    ''' cell, and both are skipped for an empty row. None and All apply all four sides by calling
    ''' this method again.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)

        Dim lCells As RDCells = getCells
        Dim lFirstCell As RDCell
        Dim lLastCell As RDCell
        Dim lCell As RDCell

        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                For Each lCell In lCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Bottom
                For Each lCell In lCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Left
                If lCells.Count > 0 Then
                    lFirstCell = cRDCell(lCells.Item(1))
                    lFirstCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                End If
            Case RDReportCommon.eBorderOrientation.Right
                If lCells.Count > 0 Then
                    lLastCell = cRDCell(lCells.Item(lCells.Count))
                    lLastCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                End If
            Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case Else
                Log.Trace.Fail("NI")
        End Select


    End Sub

    ''' <summary>
    ''' Puts borders only between neighbouring cells; for example, 4 cells get left borders on 2–4
    ''' and right borders on 1–3, and a single cell gets none. Top and bottom fall through to the
    ''' trace failure, which matches HasHorizontalInternalBorders returning False.
    ''' </summary>
    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)

        Dim lCells As RDCells = getCells
        Dim lCellNr As Integer

        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Left

                'Only apply left borders to cells except the first one
                For lCellNr = 2 To lCells.Count
                    cRDCell(lCells.Item(lCellNr)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Right

                'Only apply right borders to cells except the last one
                For lCellNr = 1 To lCells.Count - 1
                    cRDCell(lCells.Item(lCellNr)).Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case Else
                Log.Trace.Fail("NI")
        End Select

    End Sub

    Public ReadOnly Property getCells() As RDCells
        Get
            Return pCells
        End Get
    End Property


    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return Parent.getDetailType()
        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return pTreeNode
        End Get
    End Property

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDRow)
        End Get
    End Property

    ''' <summary>
    ''' Reads the height from the first cell (GetByIndex is zero-based, unlike Item), and returns -1
    ''' for a row without cells; the setter gives every cell the same height.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            If pCells.Count > 0 Then
                Return cRDCell(pCells.GetByIndex(0)).Height
            Else
                Log.Debug.Fail("no cells?")
                Return -1
            End If
        End Get
        Set(ByVal value As Integer)
            Dim NewHeight As Integer
            Dim c As RDCell
            For Each c In getCells.Values
                NewHeight = value
                c.Height = NewHeight
            Next
        End Set
    End Property

    ''' <summary>
    ''' The width is the sum of the cell widths. The setter splits the value evenly, and the Double
    ''' result is rounded half to even into the Integer: 100 over 3 cells gives 33 each (99 in
    ''' total), 101 over 2 gives 50. Values of 0 or less set every cell to 1.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            Dim c As RDCell
            Dim lSum As Integer = 0

            For Each c In getCells.Values
                lSum += c.Width
            Next

            Return lSum
        End Get
        Set(ByVal value As Integer)

            Dim NewWidth As Integer
            Dim c As RDCell
            If value > 0 Then
                NewWidth = value / getCells.Count
            Else
                NewWidth = 1
            End If

            For Each c In getCells.Values
                c.Width = NewWidth
            Next

        End Set
    End Property

    Public ReadOnly Property GetRowPattern() As RDRowpattern
        Get
            Return cRDRowPattern(Parent)
        End Get
    End Property

    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pCells
        End Get
    End Property

    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Parent.SectionType
        End Get
    End Property

    ''' <summary>
    ''' The setter does not store the value here; it asks the parent to move this row from its
    ''' current position to the new one.
    ''' </summary>
    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal value As Integer)
            Parent.MoveChild(PositionInCollection, value)
        End Set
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

    ''' <summary>
    ''' Only an RDSelection can be pasted into a row.
    ''' </summary>
    Default Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            Return TypeOf iElement Is RDSelection
        End Get
    End Property

    Public Overrides ReadOnly Property CanDelete() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Only vertical borders between cells exist inside a row, which is why ApplyInternalBorders
    ''' handles left and right only.
    ''' </summary>
    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Stops at the first cell that reports components.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Dim lChild As DictionaryEntry
            Dim lHasComponents As Boolean

            For Each lChild In GetChildCollection()
                lHasComponents = lHasComponents OrElse cRDbElement(lChild.Value).HasComponents

                If lHasComponents Then
                    Exit For
                End If
            Next

            Return lHasComponents
        End Get
    End Property


    ''' <summary>
    ''' Visits every cell even after a match; the result is the same as an early exit.
    ''' </summary>
    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim lChild As DictionaryEntry
            Dim lHasMergedCells As Boolean

            For Each lChild In GetChildCollection()
                lHasMergedCells = lHasMergedCells OrElse cRDbElement(lChild.Value).HasMergedCells
            Next

            Return lHasMergedCells
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the context menu on each call. Debug mode adds properties, a height item and an
    ''' insert submenu that also holds "insert rows"; otherwise "insert rows" sits at the top level.
    ''' The merge item appears only when CanMerge is True. Delete row and delete contents follow,
    ''' then the format items.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")

        AddCopyPasteMenu()

        If DebugMode Then
            Dim PropertyCommand As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(PropertyCommand)

            'Höhe
            Dim lItem8 As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lItem8.Text = RDCommon.GetTextFromBW("406") & "..."
            AddHandler lItem8.Click, AddressOf ContextMenu_SetHeight
            pContextMenu.ParentBarItem.Items.Add(lItem8)

            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        If CanMerge Then
            'Always with handler
            Dim lItemMerge As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lItemMerge.Text = RDCommon.GetTextFromBW("266")

            lItemMerge.ImageList = GlobalImageList
            lItemMerge.ImageIndex = 155
            AddHandler lItemMerge.Click, AddressOf MergeRow
            pContextMenu.ParentBarItem.Items.Add(lItemMerge)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If


        Dim lParentItemInsert As New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        Dim lSubItem As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        If DebugMode Then
            lParentItemInsert.Text = RDCommon.GetTextFromBW("250")
            pContextMenu.ParentBarItem.Items.Add(lParentItemInsert)

            'Insert Row
            lSubItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lSubItem.Text = RDCommon.GetTextFromBW("003") & " " & RDCommon.GetTextFromBW("041")
            AddHandler lSubItem.Click, AddressOf ContextMenuInsertRowAbove
            lParentItemInsert.Items.Add(lSubItem)

            lSubItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            lSubItem.Text = RDCommon.GetTextFromBW("003") & " " & RDCommon.GetTextFromBW("042")
            AddHandler lSubItem.Click, AddressOf ContextMenuInsertRowBelow
            lParentItemInsert.Items.Add(lSubItem)
        End If

        'Insert Rows...
        lSubItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lSubItem.Text = RDCommon.GetTextFromBW("229") & "..."
        AddHandler lSubItem.Click, AddressOf ContextMenuInsertRows

        If DebugMode Then
            lParentItemInsert.Items.Add(lSubItem)
        Else
            pContextMenu.ParentBarItem.Items.Add(lSubItem)
        End If

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        'Delete Row
        lSubItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lSubItem.Text = RDCommon.GetTextFromBW("007")
        lSubItem.ImageList = GlobalImageList
        lSubItem.ImageIndex = 10
        AddHandler lSubItem.Click, AddressOf ContextMenuDeleteRow
        pContextMenu.ParentBarItem.Items.Add(lSubItem)


        'Delete contents
        lSubItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lSubItem.Text = RDCommon.GetTextFromBW("456") & "..."
        AddHandler lSubItem.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lSubItem)

        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))


        Dim lFormat As RDFormat = ToolbarFormat
        Dim lCanEditTextStyle As Boolean = True

        ' Text-style editing is offered only when some cell has components.
        If Not HasComponents Then
            lCanEditTextStyle = False
        End If

        lFormat.CanEditTextStyle = lCanEditTextStyle

        If lFormat IsNot Nothing Then
            Dim lPopupmenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = lFormat.getContextMenuRestricted(True, lCanEditTextStyle, True)

            Dim lItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

            ' Always removing index 0 moves the format popup's items over in order, since each
            ' removal shifts the rest down; the loop ends when the popup is empty.
            While lPopupmenu.ParentBarItem.Items.Count > 0
                lItem = lPopupmenu.ParentBarItem.Items(0)
                lPopupmenu.ParentBarItem.Items.Remove(lItem)
                pContextMenu.ParentBarItem.Items.Add(lItem)
            End While
        End If

        If RDCommon.Trace.Recorder.RecordTrace Then

            ' While trace recording is on, the menu is registered with the block position and the
            ' row's top coordinate.
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "ROW", GetCorrespondingBlock.PositionInCollection.ToString, GetCoordinates.Top.ToString, "X")
        End If


    End Sub

    Private Sub ContextMenuInsertRowBelow(ByVal sender As Object, ByVal e As EventArgs)
        ' Below inserts at the next position and Above at the current one, so the new row takes
        ' this row's place and pushes it down.
        cRDRowPattern(pParent).InsertRow(Nothing, Me, RDReportCommon.InsertDirection.Below, PositionInCollection + 1)
    End Sub

    Private Sub ContextMenuInsertRowAbove(ByVal sender As Object, ByVal e As EventArgs)
        cRDRowPattern(pParent).InsertRow(Nothing, Me, RDReportCommon.InsertDirection.Above, PositionInCollection)
    End Sub

    Private Sub ContextMenuInsertRows(ByVal sender As Object, ByVal e As EventArgs)
        cRDRowPattern(pParent).InsertRows(Nothing, Me, PositionInCollection)
    End Sub

    ''' <summary>
    ''' Refuses when any cell is the master of a merge. When the block has only one row, deleting it
    ''' means deleting the block: after a yes, the block becomes the current selection before
    ''' DeleteBlock runs. Otherwise the pattern removes this row.
    ''' </summary>
    Public Sub ContextMenuDeleteRow(ByVal sender As Object, ByVal e As EventArgs)
        Dim lCell As RDCell

        For Each lCell In pCells.Values
            If lCell.isMergedMaster Then
                Message.Info(RDCommon.GetTextFromBW("771", "Delete Row"), RDCommon.GetTextFromBW("767", "Action cannot be performed.") & vbNewLine & RDCommon.GetTextFromBW("768", "Area contains merged cells."))
                Return
            End If
        Next

        'Zeile = 1 
        If GetCorrespondingBlock.GetRows.Count = 1 Then

            'Delete block
            Dim lMessage As String = RDCommon.GetTextFromBW("609", "This is the last row in this section.") & vbNewLine & RDCommon.GetTextFromBW("605", "Do you really want to delete this Section?")
            Dim lAnswer As MsgBoxResult = MsgBoxResult.No

            lAnswer = Message.QuestionYesNo(RDCommon.GetTextFromBW("090", "Delete Report Section"), lMessage)

            If lAnswer = MsgBoxResult.Yes Then
                Controller.RDControl.MainDocument.CurrentSelection = New RDSelection(GetCorrespondingBlock)

                Controller.DeleteBlock(False)
            End If
        Else
            cRDRowPattern(pParent).DeleteRow(Me)
        End If
    End Sub

    Private Sub ContextMenuSaveAsReusableElement(ByVal sender As Object, ByVal e As EventArgs)
        OnSaveAsReusableElement(Me)
    End Sub

    Private Sub ContextMenuOpenReusableElement(ByVal sender As Object, ByVal e As EventArgs)
        OnOpenReusableElement(Me)
    End Sub
    Private Sub ContextMenu_SetHeight(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Offers the current height as the default; text that is not an integer, or a value of
            ' 0 or less, is rejected with a message.
            Dim InputNewHeight As String = Message.Input(RDCommon.GetTextFromBW("406", "Height"), RDCommon.GetTextFromBW("UT?", "Input new height (in pixels)"), CStr(Height))
            Dim NewHeight As Integer = Height

            Try
                NewHeight = Integer.Parse(InputNewHeight)
            Catch ex As Exception
                Message.Info(RDCommon.GetTextFromBW("406", "Height"), RDCommon.GetTextFromBW("UT?", "New value is incorrect. Integer value is required."))
                Return
            End Try

            If NewHeight <= 0 Then
                Message.Info(RDCommon.GetTextFromBW("406", "Height"), RDCommon.GetTextFromBW("UT?", "New value is incorrect. Value must be greater than 0."))
                Return
            End If

            ' Only a real change sets the height on all cells and triggers a border redraw.
            If Height <> NewHeight Then
                Height = NewHeight
                OnElementChanged(RDCommon.RedrawMode.BORDERS_WORKED, GetCorrespondingBlock, Nothing)
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a lower-case "row" element with the cells appended by pCells; this is separate from
    ''' the "Row" element made by GetSerializedNode.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)
        Dim RowNode As XmlElement = RIXMLDocument.CreateElement("row")

        pCells.Append_XML(lVersion, RowNode)

        iParentNode.AppendChild(RowNode)
    End Sub

    ''' <summary>
    ''' Restores the base state, then turns each direct "Cell" child into a new cell appended in
    ''' document order under key Count+1.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        Dim lCell As RDCell
        Dim CellList As XmlNodeList
        Dim CellNode As XmlNode
        Dim CellElement As XmlElement

        DeserializeBase(iNode, iClone)

        CellList = iNode.SelectNodes("Cell")

        For Each CellNode In CellList

            CellElement = CellNode

            lCell = New RDCell(Me)
            lCell.Deserialize(CellElement, iClone, Me)
            pCells.Add(pCells.Count + 1, lCell)
        Next
    End Sub

    ''' <summary>
    ''' Builds a "Row" element from the shared SerializeXMLDocument, with base data first and then
    ''' each cell's node in key order; Clone replaces that shared document before calling this.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim serializedNode As XmlElement
            Dim lCell As RDCell

            serializedNode = SerializeXMLDocument.CreateElement("Row")
            SerializeBase(serializedNode)

            For Each lCell In pCells.Values
                serializedNode.AppendChild(lCell.GetSerializedNode)
            Next

            Return serializedNode
        End Get
    End Property

    ''' <summary>
    ''' The name is the shared prefix, a space and the current position.
    ''' </summary>
    Private Sub GenerateName()

        Name = mNamePrefix & " " & PositionInCollection

    End Sub


    ''' <summary>
    ''' The cell's position and key are both Count+1.
    ''' </summary>
    Public Sub AddCell(ByVal lCell As RDCell)
        lCell.SetPositionInCollection(pCells.Count + 1)
        pCells.Add(pCells.Count + 1, lCell)
    End Sub


    ''' <summary>
    ''' Right inserts after iColumn and Left inserts at it; for example, iColumn 3 to the right puts
    ''' the new cell at 4. The new cell takes the reference cell's visible format only when that
    ''' cell has its own format. Height comes from cell 1, or from cell 2 when the new cell is
    ''' itself at 1. Width is set only when a positive one is given.
    ''' </summary>
    Public Sub InsertColumn(ByVal iColumn As Integer, Optional ByVal iLocation As RDReportCommon.InsertDirection = RDReportCommon.InsertDirection.Right, Optional ByVal iWidth As Integer = -1)
        Dim lCell As RDCell
        Dim lFirstCell As RDCell
        Dim lInsertPos As Integer

        If iLocation = RDReportCommon.InsertDirection.Right Then
            lInsertPos = iColumn + 1
        Else
            lInsertPos = iColumn
        End If

        lCell = New RDCell(Me)
        lCell.CreateEmptyCell(lInsertPos)

        If cRDCell(getCells.Item(iColumn)).OwnFormat IsNot Nothing Then
            lCell.Format = cRDCell(getCells.Item(iColumn)).VisibleFormat
        End If

        pCells.InsertAt(lCell, lInsertPos)

        If lInsertPos > 1 Then
            lFirstCell = cRDCell(pCells.Item(1))
        Else
            lFirstCell = cRDCell(pCells.Item(2))
        End If

        lCell.Height = lFirstCell.Height
        If iWidth > 0 Then
            lCell.Width = iWidth
        End If

    End Sub

    Public Sub DeleteColumn(ByVal iColumn As Integer)
        Dim lCell As RDCell

        ' Column numbers below 1 are ignored.
        If iColumn > 0 Then
            lCell = cRDCell(pCells.Item(iColumn))
            pCells.Remove(iColumn)
        End If

    End Sub

    ''' <summary>
    ''' Appends this row's cell at iColumn to the collection passed in.
    ''' </summary>
    Public Sub CollectCells(ByVal eCells As RDCells, ByVal iColumn As Integer)
        eCells.Add(cRDCell(pCells.Item(iColumn)))
    End Sub

    ''' <summary>
    ''' Sets the row's top-left and its right edge to the cell count, then places cells one after
    ''' another. Each cell starts at the previous cell's Bottom and one column past its Left, and
    ''' the row's bottom becomes the last cell's Bottom. The row is registered in the grid, and its
    ''' tree node is rebuilt with only cells that are not merge followers.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        Dim lGridCoordinates As RDCommon.GridCordinates = Nothing
        Dim c As RDCell = Nothing
        Dim lCell As RDCell = Nothing

        pCoordinates.Top = Top
        pCoordinates.Left = left
        lGridCoordinates.Top = Top
        lGridCoordinates.Left = left

        'the cell location (row/col) is dependant on the cell area?
        lGridCoordinates.Bottom = Top
        pCoordinates.Right = pCells.Count


        If pTreeNode Is Nothing Then
            pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        End If
        pTreeNode.Nodes.Clear()

        GenerateName()

        pTreeNode.Text = Name
        pTreeNode.Tag = Me

        SetNodeImage(pTreeNode, C_RD_IMAGE_List.XLROW, C_RD_IMAGE_List.ROW_GREY, C_RD_IMAGE_List.ROW_GREY)

        For Each c In getCells.Values
            c.setCoordinates(lGridCoordinates.Bottom, lGridCoordinates.Left)
            lGridCoordinates = c.GetCoordinates
            lGridCoordinates.Left = lGridCoordinates.Left + 1
        Next

        pCoordinates.Bottom = lGridCoordinates.Bottom
        RDGridRepository.addItem(Me, pCoordinates)


        For Each lCell In getCells.Values
            If Not lCell.isMergedFollow Then
                pTreeNode.Nodes.Add(lCell.GetTreenode)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies by serializing this row into a fresh shared document and reading it back into a new
    ''' row under the same pattern. When the copy has its own format, a clone of that format is
    ''' registered in the format list, and the copy takes its cell and text styles from that clone
    ''' after its GUIDs are cleared.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim clonedRow As RDRow = New RDRow(cRDRowPattern(Parent))
        RDReportCommon.SerializeXMLDocument = New XmlDocument
        Dim RowElement As XmlElement = Me.GetSerializedNode
        clonedRow.Deserialize(RowElement, True, cRDRowPattern(Parent))

        'Clone the format 
        If clonedRow.OwnFormat IsNot Nothing Then
            Dim clonedFormat As RDFormat = clonedRow.OwnFormat.Clone()
            RDReportCommon.RDFormats.AddFormat(clonedFormat)
            clonedRow.OwnFormat.ClearGuids()
            clonedRow.OwnFormat.CellStyle = clonedFormat.CellStyle
            clonedRow.OwnFormat.TextStyle = clonedFormat.TextStyle
        End If

        Return clonedRow

    End Function

#Region "Merge/Unmerge"

    ''' <summary>
    ''' Builds a merge range spanning the whole row on every read, using the row's coordinates,
    ''' cells, Width and Height.
    ''' </summary>
    Public ReadOnly Property CanMerge() As Boolean
        Get
            Dim lMergeRange As RDRange = New RDRange(GetCoordinates, pCells, Width, Height)
            Return lMergeRange.CanMerge
        End Get

    End Property

    Public Sub MergeRow(ByVal sender As Object, ByVal e As EventArgs)
        Dim lMergeRange As RDRange = New RDRange(GetCoordinates, pCells, Width, Height)

        lMergeRange.Merge()

        ' The four redraw flags are added together and converted into a single RedrawMode value.
        OnElementChanged(CType(RDCommon.RedrawMode.VALUES_CHANGED + RDCommon.RedrawMode.SIZE_CHANGED + RDCommon.RedrawMode.SELECTION_CHANGED + RDCommon.RedrawMode.BORDERS_CHANGED, RDCommon.RedrawMode), GetCorrespondingBlock, Nothing)
    End Sub

#End Region


    ''' <summary>
    ''' Puts a selection holding only this row on the clipboard, together with the cut flag.
    ''' </summary>
    Public Overrides Sub Copy(ByVal iCutMode As Boolean)
        Dim lSelectedElements As RDSelection = New RDSelection(Me)

        RDClipBoard.SetClipBoardEntry(lSelectedElements, iCutMode)

    End Sub

    Public Overrides Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)

        ' Pasting is handed to the block at this row's coordinates.
        GetCorrespondingBlock.PasteAt(iElement, iCut, iOnlyContents, Me.GetCoordinates)

    End Sub


End Class
