' Shows a print preview of an RDReport and handles the toolbar commands for zoom, paging, page
' setup and closing. The form builds an RDPrintPreviewDocument from the stored report, the shared
' RDReportCommon header and footer sections, and the page setup dialog's PageSettings. It does
' this on Load and again whenever page setup is confirmed. The report reference comes from the
' constructor, and the zoom factor is kept between toolbar clicks.
Option Explicit On 
Option Strict On

Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Resources
Imports System.ComponentModel

Public Class RDPrintPreview

    Public Sub New(ByVal iRDReport As RDReport)
        MyBase.New()

        ' The report is stored here because Load and PageSetup both build preview documents from
        ' it.
        pReport = iRDReport

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    'The main FrameBarmanager of the Designer form
    Private Sub MainFrameBarManager1_ItemClicked(ByVal sender As Object, ByVal args As Syncfusion.Windows.Forms.Tools.XPMenus.BarItemClickedEventArgs) Handles MainFrameBarManager1.ItemClicked

        Select Case args.ClickedBarItem.ID
            Case "Close"
                Me.Close()
            Case "Zoom"
                ' The combo text must match exactly, including the leading spaces on the two-digit
                ' entries. Text that matches no case leaves the previous zoom in place.
                Select Case DirectCast(args.ClickedBarItem, Syncfusion.Windows.Forms.Tools.XPMenus.ComboBoxBarItem).TextBoxValue
                    Case "500%"
                        pCurrentzoom = 5
                    Case "200%"
                        pCurrentzoom = 2
                    Case "150%"
                        pCurrentzoom = 1.5
                    Case "100%"
                        pCurrentzoom = 1
                    Case "  75%"
                        pCurrentzoom = 0.75
                    Case "  50%"
                        pCurrentzoom = 0.5
                    Case "  25%"
                        pCurrentzoom = 0.25
                End Select
                PrintPreviewControl1.Zoom = pCurrentzoom
            Case "ZoomIn"
                ' Each step multiplies the current factor, so 0.75 becomes 0.9 after one ZoomIn.
                ' ZoomOut divides by the same 1.2 and undoes it.
                pCurrentzoom *= 1.2
                PrintPreviewControl1.Zoom = pCurrentzoom
            Case "ZoomOut"
                pCurrentzoom /= 1.2
                PrintPreviewControl1.Zoom = pCurrentzoom
            Case "PageSetup"

                ' The cast relies on Load having assigned an RDPrintPreviewDocument to the
                ' control.
                Dim lpreview As RDPrintPreviewDocument = CType(PrintPreviewControl1.Document, RDPrintPreviewDocument)
                PageSetupDialog1.Document = lpreview
                PageSetupDialog1.AllowPrinter = False
                Dim lmargins As New System.Drawing.Printing.Margins

                ' Each margin is divided by 3.95, rounded to a whole number, then multiplied by
                ' ten. For example, 100 / 3.95 = 25.3, which rounds to 25 and gives 250.
                lmargins.Top = CInt(lpreview.PageSettings.Margins.Top / 3.95) * 10
                lmargins.Bottom = CInt(lpreview.PageSettings.Margins.Bottom / 3.95) * 10
                lmargins.Left = CInt(lpreview.PageSettings.Margins.Left / 3.95) * 10
                lmargins.Right = CInt(lpreview.PageSettings.Margins.Right / 3.95) * 10

                PageSetupDialog1.PageSettings.Margins = lmargins
                PageSetupDialog1.PageSettings = lpreview.PageSettings
                If PageSetupDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    ' On OK, a new document is built from the dialog's settings rather than
                    ' changing the displayed one.
                    lpreview = New RDPrintPreviewDocument(pReport, RDReportCommon.ReportHeader, RDReportCommon.PageHeader, _
                                                          RDReportCommon.PageFooter, RDReportCommon.ReportFooter, _
                                                          PageSetupDialog1.PageSettings)

                    PrintPreviewControl1.Document = lpreview

                    'In Uniprint conf.if the pagesetting is landscape format then code has to give landscape page otherwise 
                    'the print is showing landscape but printing in protrait Object reference not set to an instance of an object erro has come if u check the landscape checkbox
                    lpreview.PageSettings.Landscape = PageSetupDialog1.PageSettings.Landscape
                    Me.PrintPreviewControl1.Update()
                    Me.PrintPreviewControl1.Refresh()

                Else
                    ' On Cancel, the method returns and leaves the current document and settings
                    ' unchanged.
                    Exit Sub
                End If

            Case "PageUp"
                ' This guard keeps StartPage from going below the first page, 0.
                If Me.PrintPreviewControl1.StartPage > 0 Then
                    Me.PrintPreviewControl1.StartPage = Me.PrintPreviewControl1.StartPage - 1
                End If

            Case "PageDown"
                Me.PrintPreviewControl1.StartPage = Me.PrintPreviewControl1.StartPage + 1
        End Select
    End Sub
    'interface of the PrintPreview
    Dim pReport As RDReport
    ''' <summary>
    ''' A factor of 1 means 100%. The starting value of 0.75 matches the "  75%" combo entry.
    ''' </summary>
    Private pCurrentzoom As Double = 0.75
    Private Sub RDPrintPreview_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim myPreview As New RDPrintPreviewDocument(pReport, _
                                RDReportCommon.ReportHeader, RDReportCommon.PageHeader, RDReportCommon.PageFooter, _
                                RDReportCommon.ReportFooter, PageSetupDialog1.PageSettings)

        Me.PrintPreviewControl1.Document = myPreview
    End Sub
End Class
