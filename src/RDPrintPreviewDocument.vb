Imports System.Drawing.Printing

' Represents a custom print document
Partial Public Class RDPrintPreviewDocument
    Inherits PrintDocument
    ' The report to be printed
    Private pReport As RDReport
    ''' <summary>
    ''' Page, row and top position are kept in fields because PrintPage is raised once per page
    ''' and must carry on where the last page stopped.
    ''' </summary>
    Private pCurrentPage As Integer = 1
    Private pGraphics As Graphics
    Private pArgs As PrintPageEventArgs
    ''' <summary>
    ''' BeginPrint replaces this with the top margin before the first page.
    ''' </summary>
    Private pTop As Integer = 40
    Private pSpaceForFooters As Integer
    Private pSpaceForPageFooter As Integer
    Private pRows As New SortedList ' collection of rows to be printed
    Private pCurrentRow As Integer = 1
    Private pPagesettings As PageSettings
    ''' <summary>
    ''' Header and footer patterns given to New; any of them may be Nothing.
    ''' </summary>
    Private pReportheader As RDRowpattern
    Private pPageheader As RDRowpattern
    Private pPageFooter As RDRowpattern
    Private pReportFooter As RDRowpattern
    ''' <summary>
    ''' Set when a page has just ended on a break. A BreakAfter on one row followed by a
    ''' BreakBefore on the next then ends only one page, not two. Drawing a row clears it.
    ''' </summary>
    Private pBreakperformed As Boolean = False
    ' Rowobj is an internal class used to arrange the rows
    Public Class RowObj
        Public BreakBefore As Boolean
        Public BreakAfter As Boolean
        Public Row As RDRow
    End Class
    ' the event that is fired for each page

    Private Sub RDPrintPreviewDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Me.PrintPage
        pGraphics = e.Graphics ' get the graphics object for this page
        pArgs = e
        ' Is this the first page? if yes then print the report header 
        If pCurrentPage = 1 AndAlso Not pReportheader Is Nothing Then
            ' Report header rows print only on the first page, above the page header.
            PrintReportHeader() ' Print report header 
            ' Are we to add a page break
            If pReportheader.PageBreakAfter Then
                ' set the top back to 0
                pTop = DefaultPageSettings.Margins.Top
                ' The report header fills this page by itself, and rows start on the next one.
                e.HasMorePages = True
                pCurrentPage += 1
                pBreakperformed = True
                Exit Sub ' exit sub
            End If
        End If
        ' Print the page header
        If Not pPageheader Is Nothing Then
            Call PrintPageHeader()
        End If

        ' Loop thru' all the rows and draw them one after the other
        Dim lRow As RowObj
        ' Read once per page, since all rows are gathered in BeginPrint.
        Dim lMaxRows = pRows.Count ' the rowcollection can grow as more rows may be reguired to support the block break 
        While pCurrentRow <= lMaxRows
            ' Items are keyed by the 1-based position given in DrawRowpattern.
            lRow = CType(pRows.Item(pCurrentRow), RowObj)
            If lRow Is Nothing Then
                Exit While
            End If
            ' pCurrentRow is not advanced, so this row prints first on the next page. There
            ' pBreakperformed stops it from breaking again.
            If lRow.BreakBefore And Not pBreakperformed Then
                PrintPageFooter()
                pTop = DefaultPageSettings.Margins.Top
                e.HasMorePages = True
                pCurrentPage += 1
                pBreakperformed = True
                Exit Sub
            End If
            'Is space available on the current page
            If SpaceAvailable(lRow.Row.Height) Then
                DrawRow(lRow.Row)
                pBreakperformed = False ' follow the logic : after break, next row set breakperformd to false so the next break can happen
                ' The top moves down by the first cell's height, so all cells in a row are
                ' taken to share that height. Cells are keyed from 1.
                pTop = pTop + CType(lRow.Row.getCells(1), RDCell).Height
            Else
                'Print the page footer
                PrintPageFooter()
                pTop = DefaultPageSettings.Margins.Top
                e.HasMorePages = True ' indicate that more pages needs to be printed
                pCurrentPage = pCurrentPage + 1
                Exit Sub ' exit sub
            End If
            If lRow.BreakAfter And Not pBreakperformed Then
                PrintPageFooter()
                pTop = DefaultPageSettings.Margins.Top
                e.HasMorePages = True ' indicate that more pages needs to be printed
                pCurrentPage = pCurrentPage + 1
                ' This row is already drawn on this page, so the next page starts with the
                ' following row.
                pCurrentRow = pCurrentRow + 1
                pBreakperformed = True

                Exit Sub
                ' Print page footer
                ' Set Top as margin top. 
                ' Set more pages as true
                ' increment pagecounter
                ' increment rowcounter by 1 -- if there is a brak after this record then no need to print it again on the next page
            End If
            pCurrentRow = pCurrentRow + 1
        End While


        ' No more rows left and we are done printing the whole report bar the footer
        e.HasMorePages = False
        ' does the report footer fit in the available space
        If SpaceAvailableForReportFooter(pSpaceForFooters - pSpaceForPageFooter) Then
            'If yes then print the report footer
            PrintReportFooter()
        Else
            ' On the next page the row loop is skipped because pCurrentRow is past the last
            ' row. Only the page header and the report footer print there.
            PrintPageFooter()
            e.HasMorePages = True
            pTop = DefaultPageSettings.Margins.Top
            pCurrentPage = pCurrentPage + 1
            Exit Sub
            'if no then exit sub
        End If
        'print the page footer
        PrintPageFooter()
    End Sub
    Public Property PageSettings As PageSettings
        Get
            Return pPagesettings
        End Get
        Set(value As PageSettings)
            pPagesettings = value
        End Set
    End Property
    ''' <summary>
    ''' Any header or footer pattern may be Nothing. PrintPage and the Print routines check each
    ''' one before use.
    ''' </summary>
    Public Sub New(ByVal iRdReport As RDReport, ByVal iReportHeader As RDRowpattern, ByVal iPageheader As RDRowpattern, _
                    ByVal iPageFooter As RDRowpattern, ByVal iReportFooter As RDRowpattern, ByVal iPageSettings As PageSettings)

        If Not iPageSettings Is Nothing Then
            Me.PageSettings = iPageSettings
            DefaultPageSettings.Margins = iPageSettings.Margins
            DefaultPageSettings.PaperSize = iPageSettings.PaperSize
        End If
        pReport = iRdReport
        pPageheader = iPageheader
        pReportheader = iReportHeader
        pPageFooter = iPageFooter
        pReportFooter = iReportFooter
        pPagesettings = DefaultPageSettings
    End Sub
    Private Function SpaceAvailable(ByVal irowheight As Integer) As Boolean
        ' true if space available for this rowheight
        ' Check if this is the first page then we need to make allowance for the report and page footers
        If pCurrentPage = 1 Then
            ' A row fits only if the space left below it, after the row, the page footer and
            ' the bottom margin, is still more than the page footer height. Example: bottom
            ' 1100, top 900, footer 50, row 40 and margin 100 leave 10, which is not more than
            ' 50, so False.
            If pSpaceForPageFooter >= pArgs.PageBounds.Bottom - (pTop + (pSpaceForPageFooter + irowheight + pPagesettings.Margins.Bottom)) Then
                Return False
            End If
            Return True
            ' If this is not the first page then are we running into the page footer?
        Else
            If pSpaceForPageFooter >= pArgs.PageBounds.Bottom - (pTop + (pSpaceForPageFooter + irowheight + pPagesettings.Margins.Bottom)) Then
                Return False
            End If
            Return True
        End If
    End Function
    Private Function SpaceAvailableForReportFooter(ByVal irowheight As Integer) As Boolean
        ' returns true if sufficient space is available for the report footer
        If pSpaceForFooters >= pArgs.PageBounds.Bottom - (pTop + (pSpaceForFooters + pPagesettings.Margins.Bottom)) Then
            Return False
        End If
        Return True
    End Function
    Private Sub PrintReportFooter()
        If Not pReportFooter Is Nothing Then
            For Each lRow As RDRow In pReportFooter.GetRows.Values
                DrawRow(lRow)
                pTop = pTop + CType(lRow.getCells(1), RDCell).Height
            Next
        End If
    End Sub
    Private Sub PrintPageFooter()
        'Are we going to print to the bottom of the page?
        Dim lLeft As Integer = pPagesettings.Margins.Bottom ' go from the margin to the bottom -- footers have to be printed at the bottom
        ' The page footer sits at a fixed place above the bottom margin, whatever pTop is.
        ' Example: height 1100, margin 100 and footer 50 give 950.
        Dim lTop As Integer = pArgs.PageSettings.Bounds.Height - lLeft - pSpaceForPageFooter

        If Not pPageFooter Is Nothing Then
            For Each lRow As RDRow In pPageFooter.GetRows.Values
                DrawRow(lRow, lTop)
                lTop = lTop + lRow.Height
                pTop = pTop + CType(lRow.getCells(1), RDCell).Height
            Next
        End If
    End Sub
    Private Sub PrintReportHeader()
        For Each lRow As RDRow In pReportheader.GetRows.Values
            DrawRow(lRow)
            pTop = pTop + CType(lRow.getCells(1), RDCell).Height
        Next
    End Sub
    Private Sub PrintPageHeader()

        For Each lRow As RDRow In pPageheader.GetRows.Values
            DrawRow(lRow)
            pTop = pTop + CType(lRow.getCells(1), RDCell).Height
        Next
    End Sub

    Public Sub DrawReport()
        ' This only collects rows into pRows. Nothing is drawn until PrintPage.
        For Each lBlock As RDBlock In pReport.Blocks.Values
            DrawBlock(lBlock)
        Next
    End Sub
    Private Sub DrawBlock(ByVal iBlock As RDBlock)
        ' The block draw function gets called recursively for all the groups within the vblock
        If iBlock.BlockType = "dynamic" Then
            For Each lGroup As RDGroup In CType(iBlock.GetChildCollection, RDGroups).Values

                DrawGroup(lGroup)
            Next
        ElseIf iBlock.BlockType = "static" Then
            DrawSection(iBlock.StaticBlockSection)
        End If
    End Sub
    Private Sub DrawGroup(ByVal iGroup As RDGroup)
        ' Rows are gathered as head, then details, then foot, which fixes their print order.
        If Not iGroup.GetHead Is Nothing Then
            DrawSection(iGroup.GetHead)
        End If
        ' The draw group function gets called recursively for all the groups within the vblock
        If TypeOf iGroup.GetDetails Is RDGroups Then
            For Each lGroup As RDGroup In CType(iGroup.GetDetails, RDGroups).Values
                DrawGroup(lGroup)
            Next
        Else
            For Each lSection As RDSection In CType(iGroup.GetDetails, RDSections).Values
                DrawSection(lSection)
            Next
        End If
        If Not iGroup.GetFoot Is Nothing Then
            DrawSection(iGroup.GetFoot)


        End If
    End Sub
    Private Sub DrawSection(ByVal iSection As RDSection)
        For Each lRowPattern As RDRowpattern In iSection.RowPatterns.Values
            DrawRowpattern(lRowPattern)
        Next
    End Sub
    Private Sub DrawRowpattern(ByVal iRowPattern As RDRowpattern)
        ' The draw rowpattern adds the rows of the rowpattern to a collection of rows to be printed 

        Dim lIsfirstrow As Boolean = True
        Dim lrowobj As RowObj
        For Each lRow As RDRow In iRowPattern.GetRows.Values
            lrowobj = New RowObj
            lrowobj.Row = lRow
            ' Only the first row of a pattern carries the pattern's break before.
            If lIsfirstrow Then
                lrowobj.BreakBefore = iRowPattern.PageBreakbefore
            End If
            lIsfirstrow = False
            ' Count + 1 keeps the keys running from 1 with no gaps, which the PrintPage lookup
            ' by pCurrentRow relies on.
            pRows.Add(pRows.Count + 1, lrowobj)

        Next
        ' Every rowpattern must hold at least one row, or lrowobj is Nothing here.
        lrowobj.BreakAfter = iRowPattern.PageBreakAfter 'set the pagebreak true for the last row object only
    End Sub
    Private Sub DrawRow(ByVal iRow As RDRow, Optional ByVal iTop As Integer = 0)
        ' The print row function writes each element from the row object into the output stream till all the elements have been printed
        If iTop = 0 Then
            ' A top of 0 means the running position, so a row cannot be drawn at exactly 0.
            iTop = pTop
        End If


        Dim lLeft As Integer = pPagesettings.Margins.Left
        ' draw the cells
        For Each lcell As RDCell In iRow.getCells.Values
            ' Cells start one unit below the top and run left to right from the left margin.
            ' Each one is shifted by the widths of the cells before it.
            DrawCell(lcell, lLeft, iTop + 1)
            lLeft = lLeft + lcell.Width
        Next
    End Sub

    ''' <summary>
    ''' Footer heights are summed by the first cell of each row, matching how rows advance pTop.
    ''' </summary>
    Private Function CalculateSpaceForFooters() As Integer
        ' calculates the height occupied by all the footers
        Dim lSpace As Integer

        If Not pPageFooter Is Nothing Then
            For Each lRow As RDRow In pPageFooter.GetRows.Values
                lSpace = lSpace + CType(lRow.getCells(1), RDCell).Height
            Next
        End If
        If Not pReportFooter Is Nothing Then
            For Each lRow As RDRow In pReportFooter.GetRows.Values
                lSpace = lSpace + CType(lRow.getCells(1), RDCell).Height
            Next
        End If
        Return lSpace
    End Function
    Private Function CalculateSpaceForPageFooters() As Integer
        ' calculates the height occupied by all the footers
        Dim lSpace As Integer
        If Not pPageFooter Is Nothing Then
            For Each lRow As RDRow In pPageFooter.GetRows.Values
                lSpace = lSpace + CType(lRow.getCells(1), RDCell).Height
            Next
        End If
        Return lSpace
    End Function

    Private Sub DrawCell(ByVal iCell As RDCell, ByVal iLeft As Integer, ByVal iTop As Integer)
        ' The print cell function writes each element from the cell object to the print stream till all the elements have been written
        Dim lCurrentLeft As Integer = iLeft
        Dim lRect As Rectangle = New Rectangle(iLeft, iTop, iCell.Width, iCell.Height)
        Dim lRect1 As System.Drawing.RectangleF
        Dim sf As New StringFormat(StringFormatFlags.NoClip)
        Dim lSize As SizeF
        ' write all the components of this cell
        For Each lComponent As RDCellComponent In iCell.Components.Values
            Select Case lComponent.Type
                Case RDCellComponent.eComponentType.BWField
                    ' This is the width left in the cell after the earlier components.
                    ' Example: a cell at 50 with width 200 and current left 120 leaves 130.
                    lRect1 = New System.Drawing.RectangleF(lCurrentLeft, iTop, (lRect.Width - lCurrentLeft + iLeft), lRect.Height)
                    pGraphics.DrawString(lComponent.DisplayString, lComponent.Font, Brushes.Black, lRect1, sf)
                    lSize = pGraphics.MeasureString(lComponent.DisplayString, lComponent.Font, lRect1.Size, sf)
                    lCurrentLeft = lCurrentLeft + CInt(lSize.Width)
                Case RDCellComponent.eComponentType.CustomText
                    lRect1 = New System.Drawing.RectangleF(lCurrentLeft, iTop, (lRect.Width - lCurrentLeft + iLeft), lRect.Height)
                    pGraphics.DrawString(lComponent.DisplayString, lComponent.Font, Brushes.Black, lRect1, sf)
                    lSize = pGraphics.MeasureString(lComponent.DisplayString, lComponent.Font, lRect1.Size, sf)
                    lCurrentLeft = lCurrentLeft + CInt(lSize.Width)
                Case RDCellComponent.eComponentType.Image, RDCellComponent.eComponentType.BWChart
                    pGraphics.DrawImage(lComponent.Image, lCurrentLeft, iTop)
                    ' ImageWidth, not the drawn size, moves the next component along.
                    lCurrentLeft = lCurrentLeft + lComponent.ImageWidth
            End Select
        Next
    End Sub
    Private Sub RDPrintPreviewDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles Me.BeginPrint
        ' A fresh collection and fresh counters each run stop a repeated print or preview from
        ' adding the rows twice or going on from where the last run ended.
        pRows = New SortedList
        pCurrentRow = 1
        pCurrentPage = 1
        Me.DrawReport() ' the draw function is called once to gather the rows to be printed
        pSpaceForFooters = Me.CalculateSpaceForFooters()
        pSpaceForPageFooter = Me.CalculateSpaceForPageFooters()
        ' Printing starts at the top margin, not at the starting value of 40.
        pTop = pPagesettings.Margins.Top
    End Sub


End Class
