Imports com.sap.bi.et.ReportDesigner

''' <summary>
''' The designer's texts and the status-bar name of a selection.
''' </summary>
Public Class RDCommonTests

    <Fact>
    Public Sub DefaultTextIsTheTextWithItsPlaceholdersReplaced()
        Assert.Equal("Query KM_1 of 3 is missing", RDCommon.GetTextFromBW("701", "Query &1 of &2 is missing", "KM_1", "3", "", ""))
        ' Ids are reused with other defaults, so the default decides, not the id.
        Assert.Equal("Redo", RDCommon.GetTextFromBW("222", "Redo", "", "", "", ""))
        Assert.Equal("Insert Rows", RDCommon.GetTextFromBW("229"))
    End Sub

    <Fact>
    Public Sub SelectionIsNamedByItsCornerCells()
        Dim lSelection As New RDCommon.GridCordinates
        lSelection.Top = 3 : lSelection.Left = 2 : lSelection.Bottom = 5 : lSelection.Right = 28
        Assert.Equal("B3:AB5", RDCommon.TranslateSelection(lSelection))
        lSelection.Bottom = 3 : lSelection.Right = 2
        Assert.Equal("B3", RDCommon.TranslateSelection(lSelection))
    End Sub

End Class
