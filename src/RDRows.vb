Public Class RDRowpatterns
    Inherits RDbElements


    Public Sub New()

        MyBase.New
    End Sub

    ''' <summary>
    ''' Append corresponding XML-Nodes to the given Xml-Node. Create and append childnodes of this element individually
    ''' </summary>
    ''' <param name="iVersion">Report interface version</param>
    ''' <param name="iParentNode">Parent XML-node</param>
    Public Overrides Sub Append_XML(ByVal iVersion As RIVersion, ByVal iParentNode As System.Xml.XmlElement)
        Dim xRowPattern As RDRowpattern
        Dim xElement As System.Xml.XmlElement
        ' The element is built before its content is known. It is attached to the parent further
        ' down only if some rowpattern wrote a child into it.
        xElement = RIXMLDocument.CreateElement("rowpatternrules")

        For Each xRowPattern In Me.Values
            If xRowPattern.GetRows.Count > 0 Then   'Do not export rowpatterns without rows
                xRowPattern.Append_XML(iVersion, xElement)
            End If
        Next xRowPattern

        'Append the rowpatternrules xml-element if and only if at least one rowpattern xml-element is created
        If xElement.HasChildNodes = True Then
            iParentNode.AppendChild(xElement)
        End If

    End Sub

    ''' <summary>
    ''' Every rowpattern is refreshed, including those without rows.
    ''' </summary>
    Public Sub UpdateMergeInformation()
        Dim cRowPattern As RDRowpattern

        For Each cRowPattern In Me.Values
            cRowPattern.UpdateMergeInformation()
        Next
    End Sub


End Class

Public Class RDRows
    Inherits RDbElements

    Public Sub New()

        MyBase.New
    End Sub

    Public ReadOnly Property ColumnsCount() As Integer
        Get
            ' An empty collection returns 0 without looking up any row.
            If Me.Count = 0 Then
                Return 0
            Else
                ' Only the cells of the row stored at 1 are counted, so rows of differing width
                ' are not reflected. MaximumColumnsCount scans every row.
                Return cRDRow(Me.Item(1)).getCells.Count()
            End If
        End Get
    End Property

    Public ReadOnly Property MaximumColumnsCount() As Integer
        Get
            Dim iCurrentColumns As Integer = 0
            ' Stays 0 when there are no rows, so an empty collection reports 0 columns.
            Dim xColumns As Integer = 0
            Dim xRow As RDRow
            For Each xRow In Me.Values
                iCurrentColumns = xRow.getCells.Count
                If iCurrentColumns > xColumns Then
                    xColumns = iCurrentColumns
                End If
            Next xRow
            Return xColumns
        End Get
    End Property

    Public Sub DeleteContent()
        Dim xRow As RDRow
        For Each xRow In Me.Values
            xRow.DeleteContent()
        Next
    End Sub
End Class

Public Class RDRules
    Inherits RDbElements

    ' Parent object
    Private pParent As RDSection

    ''' <summary>
    ''' Constructor for the class RDRules
    ''' </summary>
    ''' <param name="iParent">Parent object</param>
    Public Sub New(ByVal iParent As RDSection)
        'Save the parent object
        pParent = iParent
    End Sub

    ''' <summary>
    ''' Get the Treenode for the class RDRules
    ''' </summary>
    Public ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Dim xTreeNode As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
            Dim K_RULES As String

            'Get the text of the root node
            K_RULES = RDCommon.GetTextFromBW("051", "Rules", "", "", "", "") ' Rules

            'create the root node
            xTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv(K_RULES)

            'Add the node for each rowpattern
            Dim xRowpattern As RDRowpattern
            ' Child nodes appear in the order the rowpatterns are enumerated. Patterns without
            ' rows are still listed, unlike in the XML export.
            For Each xRowpattern In Me.Values
                xTreeNode.Nodes.Add(xRowpattern.GetTreenode)
            Next xRowpattern

            'Return the root node
            GetTreenode = xTreeNode
        End Get
    End Property 'GetTreenode
End Class
