Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The docked Properties window: the report's description and the pages of a section, a column and a row.
''' </summary>
Public Class PropertiesTests

    <Fact>
    Public Sub PropertyPagesSetTheDescriptionASectionsPositionAColumnsWidthAndARowsHeight()
        ' Run(True) starts offline, so the report holds the offline query that the tree check
        ' below names.
        Dim lSeen As New List(Of String)
        DesignerSession.WhileShown(Sub() Call New RDbReportDesigner().Run(True),
                                   Sub(iController)
                                       Dim lContainer As RdPropertyContainer = CType(iController.RDControl.Controls.Find("RdPropertyContainer", True)(0), RdPropertyContainer)
                                       ' Report > Properties: the description is taken on Enter
                                       DesignerSession.Command("cmdEditDescription").PerformClick()
                                       Dim lDescription As TextBox = CType(lContainer.Controls.Find("txtDescription", True)(0), TextBox)
                                       lDescription.Text = "Quarterly figures"
                                       ' OnKeyDown is protected, so it is called through
                                       ' reflection with Enter. The description is taken only on
                                       ' that key.
                                       GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lDescription, {New KeyEventArgs(Keys.Enter)})
                                       lSeen.Add(iController.Report.Description)
                                       ' the pages of a section, a column and a row, as a selection shows them
                                       DesignerSession.Command("cmdInsertSection").PerformClick()
                                       Dim lBlock As RDBlock = RDReportCommon.cRDBlock(iController.Report.Blocks(1))
                                       ' A column object is built on the block's rows for column
                                       ' 1, so the page can be shown for a column.
                                       Dim lColumn As New RDColumn(lBlock.GetRows, 1)
                                       Dim lRow As RDRow = RDReportCommon.cRDRow(lBlock.GetRows(1))
                                       ' Each element is shown on its own page, and that page's
                                       ' number field is set to 2.
                                       For Each lChange As KeyValuePair(Of IRD_Element, String) In {New KeyValuePair(Of IRD_Element, String)(lBlock, "numPosition"), New KeyValuePair(Of IRD_Element, String)(lColumn, "numWidth"), New KeyValuePair(Of IRD_Element, String)(lRow, "numHeight")}
                                           lContainer.Initialize(lChange.Key)
                                           CType(lContainer.Controls.Find(lChange.Value, True)(0), NumericUpDown).Value = 2
                                       Next
                                       ' the Report Structure shows the sections in their new order
                                       Dim lTree As String = iController.RDControl.ReportTreeToString()
                                       ' The expected result is "True 2 2 True". Position 2 moves
                                       ' the section to Blocks(2), the column width reaches the
                                       ' row's first cell, and the row height becomes 2.
                                       lSeen.Add((iController.Report.Blocks(2) Is lBlock) & " " & RDReportCommon.cRDCell(lRow.getCells(1)).Width & " " & lRow.Height & " " & (lTree.IndexOf("Report Section") < lTree.IndexOf("ZPL_STATIC_Q01")))
                                   End Sub)
        Assert.Equal({"Quarterly figures", "True 2 2 True"}, lSeen)
    End Sub

End Class
