' Models one row pattern of a report section: a run of grid rows (pRow_Coll) plus merged areas,
' flags for header, rule and hierarchy node, and an optional structure member or hierarchy node.
' Rows are built in one of two ways. CreateFromQuery builds them from the query and picks head,
' detail or foot creation by the parent section's Type. CreateGenericRowPattern builds them
' independently of the query. Both rely on the Level copied from the section in the constructor.
' setCoordinates then stacks the rows from a top grid line, Append_XML writes the optional rule
' and the grid to the output document, and GetSerializedNode with Deserialize round-trip the
' state, which Clone relies on.
Imports System.Windows.Forms
Imports System.Xml
Imports com.sap.bi.et.common
Imports com.sap.bi.et.ReportDesigner.RDCommon
Imports com.sap.bi.et.ReportDesigner.RDReportCommon
Imports Syncfusion.Windows.Forms.Tools

Partial Public Class RDRowpattern
    Inherits RDbElement

#Region "Members"

    ''' <summary>
    ''' Merged areas as grid coordinates, keyed by addMerge in the order they are added; serialized
    ''' only when non-empty and rebuilt from scratch by Deserialize.
    ''' </summary>
    Private pMerges As RDMerges
    ''' <summary>
    ''' True for header and footer patterns; forced to True by the constructor when there is no
    ''' parent section, and read back through isHeaderOrFooter.
    ''' </summary>
    Private pIsHeader As Boolean
    ''' <summary>
    ''' When set, Append_XML writes a rule element before the row pattern, provided a row dimension
    ''' exists.
    ''' </summary>
    Private pIsRule As Boolean
    ''' <summary>
    ''' Chooses between the hierarchy-node rule and the string-comparison rule in Append_XML; set by
    ''' CreateFromQuery from iHierlevel and by the generic types other than GenericStructMember.
    ''' </summary>
    Private pIsHiernode As Boolean
    ''' <summary>
    ''' Structure member the rows are built for; persisted only as its Member name and resolved
    ''' again by that name against the row dimension in Deserialize.
    ''' </summary>
    Private pStructMember As RDMember
    ''' <summary>
    ''' Hierarchy node; Append_XML reads its NodeKey whenever isHierNode is true, so it has to be
    ''' set in that case.
    ''' </summary>
    Private pHierNode As RDHierNode
    Private pPageBreakAfter As Boolean
    Private pPageBreakBefore As Boolean
    Private pHeaderFooterType As eHeaderFooterType
    ''' <summary>
    ''' Generic kind of this pattern; assigned only by CreateGenericRowPattern and Deserialize,
    ''' otherwise it keeps the enum's default value.
    ''' </summary>
    Private pGenericType As eGenericRowPatternType

#End Region

#Region "events"
    ''' <summary>
    ''' Raised only after the user answers Yes in the delete dialog; the handler, not this class,
    ''' removes the pattern from its section.
    ''' </summary>
    Public Event DeleteRowPattern(ByVal irp As RDRowpattern)
    ''' <summary>
    ''' Raised at the end of CreateFromQuery, once the rows, the bottom coordinate and the context
    ''' menu exist.
    ''' </summary>
    Public Event RowPatternCreated(ByVal irp As RDRowpattern)

#End Region

#Region "Constructor(s)"

    ''' <summary>
    ''' iIsHeader is overridden to True when iParentSection is Nothing; otherwise Level is copied
    ''' from the section, and the create methods use it as the index into the query's row
    ''' dimensions.
    ''' </summary>
    Public Sub New(ByVal iParentSection As RDSection, Optional ByVal iIsHeader As Boolean = False)

        pRow_Coll = New RDRows
        pMerges = New RDMerges(Me)
        pParent = iParentSection
        pIsHeader = iIsHeader
        pIsRule = False
        If Parent Is Nothing Then
            pIsHeader = True
        Else
            Level = pParent.Level
        End If

    End Sub

    ''' <summary>
    ''' Keys are Count + 1, so with two merges stored the next one is added under key 3.
    ''' </summary>
    Public Sub addMerge(ByVal iMerge As GridCordinates)
        pMerges.Add(pMerges.Count + 1, iMerge)
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property GetGenericRowPatternType() As eGenericRowPatternType
        'to differentiate generic generic rowpatern in case of genericTextNode and structure member
        Get
            Return pGenericType
        End Get
    End Property

    Public Property PageBreakAfter() As Boolean
        Get
            Return pPageBreakAfter
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the pattern flag also overwrites the section's flag, so the section carries
            ' whatever value was set last through any of its patterns.
            pPageBreakAfter = Value
            cRDSection(Parent).PageBreakAfter = pPageBreakAfter
        End Set
    End Property
    Public Property PageBreakbefore() As Boolean
        Get
            Return pPageBreakBefore
        End Get
        Set(ByVal Value As Boolean)
            ' Same propagation to the section as PageBreakAfter, for the break before.
            pPageBreakBefore = Value
            cRDSection(Parent).PageBreakBefore = pPageBreakBefore
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; it takes effect in Append_XML and in Deserialize, where a rule without a
    ''' matching structure member gets a member rebuilt.
    ''' </summary>
    Public Property IsRule() As Boolean
        Get
            Return pIsRule
        End Get
        Set(ByVal value As Boolean)
            pIsRule = value
        End Set
    End Property
    ''' <summary>
    ''' collection holding merged area as gridcoordinates
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Merges() As RDMerges
        Get
            Return pMerges
        End Get
    End Property
    Public ReadOnly Property isHeaderOrFooter() As Boolean
        Get
            Return pIsHeader
        End Get
    End Property
    Public Property StructMember() As RDMember
        Get
            Return pStructMember
        End Get
        Set(ByVal Value As RDMember)
            pStructMember = Value
        End Set
    End Property
    Public ReadOnly Property isHierNode() As Boolean
        Get
            Return pIsHiernode
        End Get
    End Property
    Public Property HierNode() As RDHierNode
        Get
            Return pHierNode
        End Get
        Set(ByVal iVal As RDHierNode)
            pHierNode = iVal
        End Set
    End Property
    ''' <summary>
    ''' type of header or footer if
    ''' </summary>
    ''' <value></value>
    ''' <remarks>undefined if not header or footer</remarks>
    Public Property HeaderFooterType() As eHeaderFooterType
        Get
            Return pHeaderFooterType
        End Get
        Set(ByVal Value As eHeaderFooterType)
            pHeaderFooterType = Value
        End Set
    End Property

#End Region

#Region "Methods"
#Region "Create Methodes"

    ''' <summary>
    ''' create new row in collection
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateHead()
        ' Builds a single query-based row. Level 0 is named with the localized head rows text,
        ' while deeper levels are named after the InfoObject of the section's row dimension.
        Dim newRow As New RDRow(Me)

        newRow.CreateFromQuery(False, Nothing)
        If Level = 0 Then
            pName = GetTextFromBW("052", "Head rows")
        Else
            pName = CType(Parent, RDSection).RowDimension.InfoObject
        End If
        newRow.Name = GetTextFromBW("015", "Row") & " " & pRow_Coll.Count + 1
        newRow.SetPositionInCollection(pRow_Coll.Count + 1)
        ' The row is stored under key 1, while its name and position use Count + 1, which is also
        ' 1 on a pattern that has no rows yet.
        pRow_Coll.Add(1, newRow)

    End Sub  'create header

    ''' <summary>
    ''' Adds one detail row built for iMember. The row dimension is picked by Level from the query,
    ''' so Level must be a valid index into RowDimensions. With a structure of three members it is
    ''' called three times and yields Row 1, Row 2 and Row 3.
    ''' </summary>
    Private Sub CreateDetail(Optional ByVal iMember As RDMember = Nothing)

        Dim rowDim As RDDimension
        Dim newRow As RDRow
        rowDim = GetCorrespondingBlock.Query.RowDimensions.Item(Level)
        newRow = New RDRow(Me)
        newRow.CreateFromQuery(False, iMember)
        pName = rowDim.InfoObject
        ' Name, position and key all come from Count + 1; with two rows present the new row is Row
        ' 3 at position 3.
        newRow.Name = GetTextFromBW("015", "Row") & " " & pRow_Coll.Count + 1
        newRow.SetPositionInCollection(pRow_Coll.Count + 1)
        pRow_Coll.Add(pRow_Coll.Count + 1, newRow)

    End Sub 'create detail

    ''' <summary>
    ''' With a structure dimension, one foot row is made per member in the order of Members.Values;
    ''' without one, a single foot row is made for iSuccDimStructMember, which may be Nothing.
    ''' </summary>
    Private Sub CreateFoot(Optional ByVal iSuccDimStructMember As RDMember = Nothing, Optional ByVal iRowsStructureDimension As RDDimension = Nothing)

        If iRowsStructureDimension Is Nothing Then
            CreateFootRow(iSuccDimStructMember)
        Else
            For Each structmember As RDMember In iRowsStructureDimension.Members.Values
                CreateFootRow(structmember)
            Next
        End If
    End Sub ' create foot

    ''' <summary>
    ''' creates footRow
    ''' </summary>
    ''' <param name="iStructMember">structmember is optional param for footrow of hierarchy</param>
    ''' <remarks></remarks>
    Private Sub CreateFootRow(ByVal iStructMember As RDMember)

        ' Works like CreateDetail except that level 0 gets the localized foot rows text as its
        ' name; rowDim is looked up before the level check, so the lookup runs at level 0 as well.
        Dim rowDim As RDDimension
        Dim newRow As RDRow
        rowDim = GetCorrespondingBlock.Query.RowDimensions.Item(Level)
        newRow = New RDRow(Me)
        newRow.CreateFromQuery(False, iStructMember)
        If Level = 0 Then
            pName = GetTextFromBW("053", "Foot rows")
        Else
            pName = rowDim.InfoObject
        End If
        newRow.Name = GetTextFromBW("015", "Row") & " " & pRow_Coll.Count + 1
        newRow.SetPositionInCollection(pRow_Coll.Count + 1)
        pRow_Coll.Add(pRow_Coll.Count + 1, newRow)
    End Sub


    ''' <summary>
    ''' create Generic RowPattern independent from query
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CreateGenericRowPattern(ByVal iType As eGenericRowPatternType)

        '** Type is taken over from the section
        Type = cRDSection(Parent).Type
        ' Type is taken from the section, so the generic pattern serializes with the same Type
        ' text as a query-built one.
        pGenericType = iType

        '** define and create actual rows
        Dim newRow As New RDRow(Me)

        ' GenericStructMember leaves pIsHiernode as it was; the other generic types set it
        ' to True.
        Select Case iType
            Case eGenericRowPatternType.GenericTextNode
                pName = "Generic_TExtnode"
                pIsHiernode = True
            Case eGenericRowPatternType.GenericStructMember
                pName = "Generic_StructMember"
            Case eGenericRowPatternType.GenericMembernode
                pName = "Generic_MemberNode"
                pIsHiernode = True
            Case eGenericRowPatternType.GenericLeaf
                pName = "Generic_Leaf"
                pIsHiernode = True
            Case eGenericRowPatternType.GenericRest
                pName = "Generic_Rest"
                pIsHiernode = True
        End Select

        ' The row is built without a member and added with the single-argument Add, leaving its
        ' key to RDRows; no row name is set here.
        newRow.CreateFromQuery(False, Nothing)
        newRow.SetPositionInCollection(pRow_Coll.Count + 1)
        pRow_Coll.Add(newRow)

    End Sub 'Generic Rowpattern

    ''' <summary>
    ''' create Rowpattern depending on query
    ''' </summary>
    ''' <param name="iStructMember">optional structure member is used for Columnpattern</param>
    ''' <param name="iHierlevel">set if dimension is hierarchy</param>
    ''' <remarks>iHiedimension is dimension Columns if occurs only for footer, else nothing</remarks>
    Public Sub CreateFromQuery(Optional ByVal iStructMember As RDMember = Nothing, Optional ByVal iHierlevel As Boolean = False, Optional ByVal iRowsStructureDimension As RDDimension = Nothing)

        ' Both fields are set before dispatching because CreateDetail and CreateFoot read
        ' pStructMember.
        pStructMember = iStructMember
        pIsHiernode = iHierlevel
        OnCurrentOperationChanged(GetTextFromBW("038", "Building Rowpattern"), 1)
        Type = cRDSection(Parent).Type
        ' header builds one head row. detail builds one row per structure member, or one row for
        ' pStructMember when there is no structure dimension. footer delegates to CreateFoot. Any
        ' other type creates no rows, while the Bottom read below expects at least one.
        Select Case Type
        Case "header"
            CreateHead()
        Case "detail"
            If iRowsStructureDimension Is Nothing Then
                CreateDetail(pStructMember)
            Else
                For Each structmember As RDMember In iRowsStructureDimension.Members.Values
                    CreateDetail(structmember)
                Next
            End If

        Case "footer"
            CreateFoot(pStructMember, iRowsStructureDimension)
        End Select
        pCoordinates.Bottom = CType(pRow_Coll.Item(pRow_Coll.Count), RDRow).GetCoordinates.Bottom
        CreateContextmenu()

        RaiseEvent RowPatternCreated(Me)
    End Sub

    ''' <summary>
    ''' RowDimension of the Rowpattern
    ''' </summary>
    ''' <value></value>
    ''' <remarks>Rowdimension is the dimension of the associated section</remarks>
    Public ReadOnly Property RowDimension() As RDDimension
        Get
            ' Nothing when the pattern has no parent, which makes Append_XML skip the rule and
            ' Deserialize skip resolving the structure member.
            If Parent IsNot Nothing Then
                Return cRDSection(Parent).RowDimension
            End If
            Return Nothing
        End Get
    End Property

#End Region

    ''' <summary>
    ''' provide collection with all cells in Rowpattern
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property Cell_Coll() As RDCells
        Get
            Dim currentRow As RDRow
            ' Only the first row's cells are returned, and at least one row must exist.
            currentRow = pRow_Coll.Item(1)

            Return currentRow.getCells
        End Get
    End Property

    ''' <summary>
    ''' returns rowpattern type of underlying section object
    ''' </summary>
    ''' <value></value>
    ''' <remarks>type is QueryView,Data,Chart,Newline,Pagebreak,Column,Linkcell,textelement,image,core.Folder, Report, section or Rowpattern</remarks>
    Public Overrides ReadOnly Property getDetailType() As String
        Get
            ' Empty string when the pattern has no parent.
            If Parent IsNot Nothing Then
                Return Parent.getDetailType
            End If
            Return ""
        End Get

    End Property

    ''' <summary>
    ''' Writes an optional rule element and then a rowpattern element named by pGuid, which holds a
    ''' grid named grid_ plus the same guid into which the rows write themselves. Both go directly
    ''' under iParentNode with the rule first, so the rule precedes the pattern it governs.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RIVersion, ByVal iParentNode As XmlElement)

        Dim boolbindNode As XmlElement
        Dim currentNode As XmlElement
        Dim yNode As XmlElement
        Dim eqNode As XmlElement
        Dim characteristicNode As XmlElement
        Dim presentationNode As XmlElement
        Dim boolboolopNode As XmlElement
        Dim constantNode As XmlElement
        Dim rowPatternNode As XmlElement
        Dim gridNode As XmlElement

        Dim Node As XmlElement
        ' The total of level 0 (section without row dimension) is printed once and needs no rule.
        If IsRule AndAlso RowDimension IsNot Nothing Then
            ' Hierarchy branch: a boolboolop whose boolbind reads the current y member of the
            ' characteristic in isnode presentation, followed by eq and a boolean constant.
            Node = RIXMLDocument.CreateElement("rule")
            iParentNode.AppendChild(Node)
            If isHierNode Then
                boolboolopNode = RIXMLDocument.CreateElement("boolboolop")
                Node.AppendChild(boolboolopNode)
                boolbindNode = RIXMLDocument.CreateElement("boolbind")
                boolboolopNode.AppendChild(boolbindNode)
                characteristicNode = RIXMLDocument.CreateElement("characteristicmember")
                boolbindNode.AppendChild(characteristicNode)
                characteristicNode.SetAttribute("dataprovider", GetCorrespondingBlock.Query.QueryID)
                characteristicNode.SetAttribute("characname", RowDimension.InfoObject)
                presentationNode = RIXMLDocument.CreateElement("presentation")
                characteristicNode.AppendChild(presentationNode)
                presentationNode.SetAttribute("type", "isnode")
                yNode = RIXMLDocument.CreateElement("y")
                characteristicNode.AppendChild(yNode)
                currentNode = RIXMLDocument.CreateElement("current")
                yNode.AppendChild(currentNode)
                eqNode = RIXMLDocument.CreateElement("eq")
                boolboolopNode.AppendChild(eqNode)
                ' The constant is false when the node key equals the characteristic's InfoObject
                ' and true otherwise; InfoObject X with NodeKey X writes false, NodeKey Y writes
                ' true.
                If RowDimension.InfoObject = HierNode.NodeKey Then
                    constantNode = RIXMLDocument.CreateElement("false")
                    boolboolopNode.AppendChild(constantNode)
                Else
                    constantNode = RIXMLDocument.CreateElement("true")
                    boolboolopNode.AppendChild(constantNode)
                End If

            Else
                ' String branch: the same binding shape in key presentation, followed by eq and a
                ' stringconstant holding the structure member's name; without a structure member
                ' the constant stays empty.
                boolboolopNode = RIXMLDocument.CreateElement("boolstringop")
                Node.AppendChild(boolboolopNode)
                boolbindNode = RIXMLDocument.CreateElement("stringbind")
                boolboolopNode.AppendChild(boolbindNode)
                characteristicNode = RIXMLDocument.CreateElement("characteristicmember")
                boolbindNode.AppendChild(characteristicNode)
                characteristicNode.SetAttribute("dataprovider", GetCorrespondingBlock.Query.QueryID)
                characteristicNode.SetAttribute("characname", RowDimension.InfoObject)
                presentationNode = RIXMLDocument.CreateElement("presentation")
                characteristicNode.AppendChild(presentationNode)
                presentationNode.SetAttribute("type", "key")
                yNode = RIXMLDocument.CreateElement("y")
                characteristicNode.AppendChild(yNode)
                currentNode = RIXMLDocument.CreateElement("current")
                yNode.AppendChild(currentNode)
                eqNode = RIXMLDocument.CreateElement("eq")
                boolboolopNode.AppendChild(eqNode)

                constantNode = RIXMLDocument.CreateElement("stringconstant")
                boolboolopNode.AppendChild(constantNode)
                If Not StructMember Is Nothing Then
                    constantNode.InnerText = StructMember.Member
                End If

            End If
        End If

        ' Written for every pattern, whether or not a rule was written.
        rowPatternNode = RIXMLDocument.CreateElement("rowpattern")
        rowPatternNode.SetAttribute("name", pGuid)
        gridNode = RIXMLDocument.CreateElement("grid")
        gridNode.SetAttribute("name", "grid_" & pGuid)
        pRow_Coll.Append_XML(lVersion, gridNode)
        rowPatternNode.AppendChild(gridNode)
        iParentNode.AppendChild(rowPatternNode)

    End Sub

    Public Sub DeleteRow(ByVal iPos As Integer)      'Delete Row

        ' Removes by position without updating merges or raising change events, unlike the
        ' DeleteRow overload that takes a row.
        pRow_Coll.Remove(iPos)
    End Sub

    ''' <summary>
    ''' set Backgroundcolor
    ''' </summary>
    ''' <param name="iColor">color to be set</param>
    ''' <remarks>color can be rgb or color Color.Transparent indicating to delete color formatting and use
    ''' color defined in format of section.</remarks>
    Public Sub Set_BGColor(ByVal iColor As Color)

        Dim actCell As RDCell
        For Each currentRow As RDRow In pRow_Coll.Values
            For Each actCell In currentRow.getCells.Values
            Next
        Next
    End Sub

    Private Sub ContextMenuInsertRowClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Events are suppressed while the row is built, so a single OnElementChanged with
        ' Redrawmode.Both covers the whole insert. The new row takes the first row's cell count,
        ' so at least one row must exist.
        SuppressEvents = True
        CreateEmptyRow(cRDRow(pRow_Coll.Item(1)).getCells.Count)
        SuppressEvents = False
        'Call the OnElementChanged-Method
        OnElementChanged(Redrawmode.Both, Nothing, Nothing)

    End Sub

    Private Sub ContextMenuDeleteRowPatternClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' The event is raised only on Yes; nothing is removed in this method.
        If MsgBox(GetTextFromBW("014", "The Rowpattern Contains sub Objects. Do you really want to Delete?"), MsgBoxStyle.YesNo, GetTextFromBW("013", "Delete")) = MsgBoxResult.Yes Then
            RaiseEvent DeleteRowPattern(Me)
        End If

    End Sub

    ''' <summary>
    ''' The menu is rebuilt from scratch on each call, replacing any earlier pContextmenu, with a
    ''' single Insert Row item. CreateFromQuery and Deserialize both end by calling it.
    ''' </summary>
    Friend Overrides Sub CreateContextmenu()
        Dim newMenuItem As XPMenus.BarItem
        pContextmenu = New XPMenus.PopupMenu
        pContextmenu.ParentBarItem = New XPMenus.ParentBarItem("")

        newMenuItem = New XPMenus.BarItem
        newMenuItem.Text = GetTextFromBW("003", "Insert Row")
        AddHandler newMenuItem.Click, AddressOf Me.ContextMenuInsertRowClick
        pContextmenu.ParentBarItem.Items.Add(newMenuItem)

    End Sub

    '** create specific contextmenu for Rowpattern
    Public Sub CreateContextMenuHeaderRp()
        ' Same single-item menu as CreateContextmenu but wired to ContextMenuInsertRowClickRP;
        ' whichever of the two runs last owns pContextmenu.
        Dim newMenuItem As XPMenus.BarItem
        pContextmenu = New XPMenus.PopupMenu
        pContextmenu.ParentBarItem = New XPMenus.ParentBarItem("")

        newMenuItem = New XPMenus.BarItem
        newMenuItem.Text = GetTextFromBW("003", "Insert Row")
        AddHandler newMenuItem.Click, AddressOf Me.ContextMenuInsertRowClickRP
        pContextmenu.ParentBarItem.Items.Add(newMenuItem)
    End Sub

    Private Sub ContextMenuInsertRowClickRP(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Same sequence as ContextMenuInsertRowClick: suppress events, append a row with as many
        ' cells as row 1, then one redraw.
        SuppressEvents = True
        CreateEmptyRow(cRDRow(pRow_Coll.Item(1)).getCells.Count)
        SuppressEvents = False
        'Call the OnElementChanged-Method
        OnElementChanged(Redrawmode.Both, Nothing, Nothing)

    End Sub

    Private Sub contextMenuSaveAsReusableElement(ByVal sender As Object, ByVal e As System.EventArgs)
        OnSaveAsReusableElement(Me)
    End Sub

    Private Sub contextMenuOpenReusableElement(ByVal sender As Object, ByVal e As System.EventArgs)
        OnOpenReusableElement(Me)
    End Sub

    ''' <summary>
    ''' Without iRow, a new row is built from the query, optionally copying iRowToCopy. It is placed
    ''' at iPos when iPos is positive, otherwise appended for Below or put first otherwise; iPos 0
    ''' with Above puts it at 1. With iRow, the given row is put back under its own
    ''' PositionInCollection. Either way the change is reported with a command object.
    ''' </summary>
    Public Sub InsertRow(Optional ByVal iRow As RDRow = Nothing, Optional ByVal iRowToCopy As RDRow = Nothing, Optional ByVal iLocation As RDReportCommon.InsertDirection = RDReportCommon.InsertDirection.Below, Optional ByVal iPos As Integer = 0)
        Dim row As New RDRow(Me)
        If iRow Is Nothing Then
            ' The position is set to Count + 1 before CreateFromQuery, whichever insertion branch
            ' follows.
            row.SetPositionInCollection(pRow_Coll.Count + 1)
            row.CreateFromQuery(True, Nothing, iRowToCopy)
            'default: insert below
            If iPos > 0 Then
                pRow_Coll.InsertAt(row, iPos)
            Else
                If iLocation = InsertDirection.Below Then
                    pRow_Coll.Add(pRow_Coll.Count + 1, row)
                Else
                    pRow_Coll.InsertAt(row, 1)
                End If
            End If
            ' The name is taken after insertion, from the row's PositionInCollection.
            row.Name = GetTextFromBW("015", "Row") & " " & row.PositionInCollection
        Else
            row = iRow
            pRow_Coll.Add(iRow.PositionInCollection, row)
        End If

        ' The command object lists DeleteRow before InsertRow, the reverse order of the one built
        ' in DeleteRow, with the row's parameters taken from RDCommand.InsertRow.
        Dim iCommand As New RDCommand.InsertRow(row)
        Dim commandObject As New RDCommandObject(Me, "Create Row", "DeleteRow", "InsertRow", iCommand.GetParams)

        'compile Event args

        OnElementChanged(Redrawmode.Both, Me, commandObject)
    End Sub

    ''' <summary>
    ''' Removes by the row's own position, then has the block recompute its merge information before
    ''' the command is built and the change is reported.
    ''' </summary>
    Public Sub DeleteRow(ByVal iRdRow As RDRow)
        pRow_Coll.Remove(iRdRow.PositionInCollection)
        GetCorrespondingBlock.UpdateMergeInformation()

        'Instantiate Command Pattern
        Dim iCommand As New RDCommand.DeleteRow(iRdRow)
        Dim commandObject As New RDCommandObject(Me, "Delete Row", "InsertRow", "DeleteRow", iCommand.GetParams)
        'compile Event args; the block, as the grid re-renders only the cells left in a row pattern
        OnElementChanged(Redrawmode.Both, GetCorrespondingBlock, commandObject)
    End Sub

    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        ' Stacks the rows downwards from Top: the first row starts at Top and each later row one
        ' line below the previous row's bottom. With Top 5 and three one-line rows they land on 5,
        ' 6 and 7, and Bottom becomes 5 + 3 - 1 = 7. The Bottom formula counts one line per row.
        ' Right is the first row's cell count.
        Dim actRowCoordinates As New GridCordinates
        Dim currentRow As RDRow
        'Begin initialize
        pCoordinates.Top = Top
        pCoordinates.Left = left
        actRowCoordinates.Top = Top
        actRowCoordinates.Left = left
        ' Bottom starts equal to Top so that the first row is placed on Top itself.
        actRowCoordinates.Bottom = Top
        If pRow_Coll.Count > 0 Then
            pCoordinates.Right = cRDRow(pRow_Coll.Item(1)).getCells.Count
        Else
            Console.WriteLine("Oh, Oh, nor Rows in Rowpattern")
        End If

        'End initialize

        pTreeNode = New TreeNodeAdv
        ' A fresh tree node is made on every call, tagged with this pattern, with one child per
        ' row in collection order.
        pTreeNode.Nodes.Clear()
        If Not Name Is Nothing Then
            pTreeNode.Text = Name
        End If

        pTreeNode.Tag = Me
        SetNodeImage(pTreeNode, BExIcons.RD_ROWPATTERN, 0, 0)
        For Each currentRow In pRow_Coll.Values
            currentRow.setCoordinates(actRowCoordinates.Bottom, actRowCoordinates.Left)
            actRowCoordinates = currentRow.GetCoordinates
            actRowCoordinates.Bottom = actRowCoordinates.Bottom + 1
            pTreeNode.Nodes.Add(currentRow.GetTreenode)
        Next
        pCoordinates.Bottom = Top + pRow_Coll.Count - 1
        ' Registered only after Bottom has its final value.
        RDGridRepository.addItem(Me, pCoordinates)

    End Sub

    ''' <summary>
    ''' clones this Rowpattern
    ''' </summary>
    ''' <param name="iWithSubObjects">if true all subobjects will be cloned, else no subobjects are cloned</param>
    ''' <returns>deep copy of this Rowpattern</returns>
    ''' <remarks>subobjects may be Column, cell, abritary element, formatables</remarks>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        ' Copies by round trip: this pattern is serialized and the node deserialized, with iClone
        ' True, into a new pattern under the same parent. Everything GetSerializedNode writes is
        ' therefore copied. SerializeXMLDocument is replaced first because GetSerializedNode
        ' creates all its elements from it. The copy is not added to the section's collection
        ' here.
        Dim prevSectionNode As XmlElement
        Dim newElmt As New RDRowpattern(cRDSection(Parent), False)
        SerializeXMLDocument = New XmlDocument
        prevSectionNode = GetSerializedNode
        newElmt.Deserialize(prevSectionNode, True, cRDSection(Parent))
        Return newElmt
    End Function

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDRowpattern)
        End Get
    End Property

    Public Sub setName(ByVal iString As String)
        MyBase.Name = iString
    End Sub


    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub SetFormat(ByVal iFormat As RDbFormat)
        Format = iFormat
    End Sub

    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim ibaseNode As System.Xml.XmlElement
            Dim iNode As System.Xml.XmlElement
            Dim RowNode, coordinatesNode As System.Xml.XmlElement
            Dim actRow As RDRow
            Dim actCoordinates As GridCordinates
            ' Booleans are written with ToString and enums by name, matching the comparison with
            ' True and the Enum.Parse calls in Deserialize, which finds each element by name.
            ibaseNode = SerializeXMLDocument.CreateElement("RowPattern")
            SerializeBase(ibaseNode)
            iNode = SerializeXMLDocument.CreateElement("Type")
            iNode.InnerText = Type
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("GenericType")
            iNode.InnerText = CType(pGenericType, eGenericRowPatternType).ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("IsHeader")
            iNode.InnerText = pIsHeader.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("IsRule")
            iNode.InnerText = pIsRule.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("IsConditionalSum")
            iNode.InnerText = pIsConditionalSum.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("IsHierNode")
            iNode.InnerText = pIsHiernode.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("PageBreakBefore")
            iNode.InnerText = pPageBreakBefore.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("PageBreakAfter")
            iNode.InnerText = pPageBreakAfter.ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("HeaderFooterType")
            iNode.InnerText = CType(pHeaderFooterType, eHeaderFooterType).ToString
            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("StructMember")
            ' Only the member's name is kept; with no member an empty StructMember element is
            ' written, and Deserialize still looks that text up by name.
            If StructMember IsNot Nothing Then
                iNode.InnerText = StructMember.Member
            End If

            ibaseNode.AppendChild(iNode)
            iNode = SerializeXMLDocument.CreateElement("HierNode")
            If pHierNode IsNot Nothing Then
                iNode.InnerText = HierNode.NodeKey
                ' The member of a hierarchy rule and the level of a level rule go with the node key.
                iNode.SetAttribute("NodeValue", HierNode.NodeValue)
                iNode.SetAttribute("Level", HierNode.Level)
            End If
            ibaseNode.AppendChild(iNode)
            ' The Merges element is omitted when there are none; Deserialize then keeps the
            ' collection made by the constructor.
            If pMerges.Count > 0 Then
                iNode = SerializeXMLDocument.CreateElement("Merges")
                For Each actCoordinates In pMerges.Values
                    RowNode = SerializeXMLDocument.CreateElement("Coordinates")
                    coordinatesNode = SerializeXMLDocument.CreateElement("Top")
                    coordinatesNode.InnerText = actCoordinates.Top
                    RowNode.AppendChild(coordinatesNode)
                    coordinatesNode = SerializeXMLDocument.CreateElement("Left")
                    coordinatesNode.InnerText = actCoordinates.Left
                    RowNode.AppendChild(coordinatesNode)
                    coordinatesNode = SerializeXMLDocument.CreateElement("Right")
                    coordinatesNode.InnerText = actCoordinates.Right
                    RowNode.AppendChild(coordinatesNode)
                    coordinatesNode = SerializeXMLDocument.CreateElement("Bottom")
                    coordinatesNode.InnerText = actCoordinates.Bottom
                    RowNode.AppendChild(coordinatesNode)
                    iNode.AppendChild(RowNode)
                Next 'item in merges
                ibaseNode.AppendChild(iNode)
            End If
            ' Rows are appended last, in collection order; Deserialize reads them back as Row
            ' children.
            For Each actRow In pRow_Coll.Values
                ibaseNode.AppendChild(actRow.GetSerializedNode)
            Next
            Return ibaseNode
        End Get
    End Property

    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        Dim actGridCordinates As New GridCordinates
        Dim celltype As String
        Dim rowNodes As XmlNodeList
        Dim rowNode As XmlNode
        Dim RowElement As XmlElement
        Dim newRow As RDRow
        Dim mergesNodes As System.Xml.XmlNodeList
        Dim mergesNode As XmlElement
        ' DeserializeBase runs first so that Name is available when a member is rebuilt below.
        ' Optional elements are checked for presence, so nodes written before an element existed
        ' still load, with that field left unchanged.
        DeserializeBase(iNode, iClone)
        Type = iNode.SelectSingleNode("Type").InnerText
        If iNode.SelectSingleNode("GenericType") IsNot Nothing Then
            celltype = iNode.SelectSingleNode("GenericType").InnerText
            pGenericType = [Enum].Parse(GetType(eGenericRowPatternType), celltype)
        End If
        If iNode.SelectSingleNode("IsHierNode") IsNot Nothing Then
            ' Only the exact text True counts. A hierarchy node is rebuilt only when the flag is
            ' true, and it then reads the HierNode element, which must exist.
            pIsHiernode = iNode.SelectSingleNode("IsHierNode").InnerText = "True"
            If pIsHiernode Then
                pHierNode = New RDHierNode
                pHierNode.NodeKey = iNode.SelectSingleNode("HierNode").InnerText
                ' NodeValue and Level are written together; reports saved before have neither.
                If iNode.SelectSingleNode("HierNode/@Level") IsNot Nothing Then
                    pHierNode.NodeValue = iNode.SelectSingleNode("HierNode/@NodeValue").Value
                    pHierNode.Level = iNode.SelectSingleNode("HierNode/@Level").Value
                End If
            End If
        End If
        If iNode.SelectSingleNode("IsHeader") IsNot Nothing Then
            pIsHeader = iNode.SelectSingleNode("IsHeader").InnerText = "True"
        End If
        If iNode.SelectSingleNode("IsRule") IsNot Nothing Then
            pIsRule = iNode.SelectSingleNode("IsRule").InnerText = "True"
        End If
        If iNode.SelectSingleNode("IsConditionalSum") IsNot Nothing Then
            pIsConditionalSum = iNode.SelectSingleNode("IsConditionalSum").InnerText = "True"
        End If

        If iNode.SelectSingleNode("PageBreakBefore") IsNot Nothing Then
            pPageBreakBefore = iNode.SelectSingleNode("PageBreakBefore").InnerText = "True"
            ' PageBreakAfter is read under the PageBreakBefore check because GetSerializedNode
            ' always writes both.
            pPageBreakAfter = iNode.SelectSingleNode("PageBreakAfter").InnerText = "True"
        End If
        If iNode.SelectSingleNode("HeaderFooterType") IsNot Nothing Then
            celltype = iNode.SelectSingleNode("HeaderFooterType").InnerText
            pHeaderFooterType = [Enum].Parse(GetType(eHeaderFooterType), celltype)
        End If

        ' The struct member is resolved by name against the row dimension of the Parent set in the
        ' constructor; with no row dimension it stays unchanged. The member of a member rule that is
        ' no structure member is made again as where the rule is made, with the rule's name as text.
        If RowDimension IsNot Nothing Then
            pStructMember = RowDimension.GetMemberByName(iNode.SelectSingleNode("StructMember").InnerText)
            If pStructMember Is Nothing AndAlso pIsRule AndAlso Not pIsConditionalSum AndAlso Not pIsHiernode Then
                pStructMember = New RDMember(RowDimension, Name, iNode.SelectSingleNode("StructMember").InnerText)
            End If
        End If

        If iNode.SelectSingleNode("Merges") IsNot Nothing Then
            ' Replaces any merges already present so they are not doubled; addMerge then keys them
            ' in document order.
            pMerges = New RDMerges(Me)
            mergesNodes = iNode.SelectSingleNode("Merges").SelectNodes("Coordinates")
            For Each mergesNode In mergesNodes
                actGridCordinates = New GridCordinates
                With actGridCordinates
                    .Top = CType(mergesNode.SelectSingleNode("Top").InnerText, Integer)
                    .Left = CType(mergesNode.SelectSingleNode("Left").InnerText, Integer)
                    .Right = CType(mergesNode.SelectSingleNode("Right").InnerText, Integer)
                    .Bottom = CType(mergesNode.SelectSingleNode("Bottom").InnerText, Integer)
                End With
                addMerge(actGridCordinates)
            Next
        End If

        ' Each Row child becomes a new RDRow owned by this pattern, appended in document order.
        rowNodes = iNode.SelectNodes("Row")
        For Each rowNode In rowNodes
            RowElement = rowNode
            newRow = New RDRow(Me)
            newRow.Deserialize(RowElement, iClone, Me)
            pRow_Coll.Add(newRow)
        Next

        CreateContextmenu()
    End Sub

    ''' <summary>
    ''' provides query type of RDquery object
    ''' query type is based or built on a BW Query
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property SectionType() As String
        Get
            If Parent IsNot Nothing Then
                ' Empty string when the pattern has no parent.
                Return Parent.SectionType
            End If
            Return ""
        End Get
    End Property


    Public Sub InsertColumn(ByVal iColumn As Integer, Optional ByVal iLocation As InsertDirection = InsertDirection.Right)

        'insert new column in every row of rowpattern
        Dim currentRow As RDRow
        ' Forwarding to every row keeps all rows at the same cell count, which setCoordinates, the
        ' insert handlers and CopyCellWidths read from the first row.
        For Each currentRow In pRow_Coll.Values
            currentRow.InsertColumn(iColumn, iLocation)
        Next
    End Sub

    Public Sub DeleteColumn(ByVal iColumn As Integer)

        'delete column in every row of rowpattern
        Dim currentRow As RDRow
        For Each currentRow In pRow_Coll.Values
            currentRow.DeleteColumn(iColumn)
        Next

    End Sub

    ''' <summary>
    ''' Appends a row of iCols header cells, 18 high and as wide as GetReportWidth, then gives its
    ''' cells the widths of the row above by cell index. The row above must have at least iCols
    ''' cells. With four rows present, the new row is Row 5 and copies its widths from row 4.
    ''' </summary>
    Public Sub CreateEmptyRow(ByVal iCols As Integer)
        Dim i As Integer
        Dim actRdRow, referenceRow As RDRow
        Dim sourceCell, targetCell As RDCell
        actRdRow = New RDRow(Me)
        actRdRow.Name = GetTextFromBW("015", "Row") & " " & pRow_Coll.Count + 1
        actRdRow.CreateHeaderCells(iCols)
        actRdRow.Width = GetReportWidth()
        actRdRow.Height = 18
        actRdRow.SetPositionInCollection(pRow_Coll.Count + 1)
        pRow_Coll.Add(pRow_Coll.Count + 1, actRdRow)
        'now setting the cell widths according to previous row
        referenceRow = cRDRow(GetRows.Item(actRdRow.PositionInCollection - 1))
        ' Without a row above, the widths set by CreateHeaderCells stay.
        If referenceRow Is Nothing Then Exit Sub
        For i = 1 To actRdRow.getCells.Count
            sourceCell = cRDCell(actRdRow.getCells.Item(i))
            targetCell = cRDCell(referenceRow.getCells.Item(i))
            sourceCell.Width = targetCell.Width
        Next
    End Sub

    ''' <summary>
    ''' The width is chosen in order of preference: the block's own width for a dynamic block,
    ''' otherwise the report's maximum block width. A lookup that throws is ignored and leaves 0,
    ''' and 0 from any path falls back to 500; for example, a static block whose report lookup
    ''' throws yields 500.
    ''' </summary>
    Private Function GetReportWidth() As Integer
        Dim block As RDBlock
        Dim width As Integer

        block = GetCorrespondingBlock
        If block IsNot Nothing Then
            If block.BlockType = "dynamic" Then
                width = block.Width
            Else
                Try
                    width = Controller.Report.Blocks.GetMaxReportWidth
                Catch
                End Try
            End If
        Else
            Try
                width = Controller.Report.Blocks.GetMaxReportWidth
            Catch
            End Try
        End If
        If width = 0 Then
            width = 500
        End If
        Return width
    End Function

    ''' <summary>
    ''' cells of column iColumn in every row, or all cells of the pattern when iColumn is 0
    ''' </summary>
    Public Function GetCells(Optional ByVal iColumn As Integer = 0) As RDCells
        Dim currentRow As RDRow
        Dim eCells As New RDCells
        For Each currentRow In GetRows.Values
            If iColumn > 0 Then
                currentRow.CollectCells(eCells, iColumn)
            Else
                eCells.Add(currentRow.getCells)
            End If
        Next
        Return eCells
    End Function
    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal Value As Integer)
            ' Moves the pattern within its parent section: it is removed under its old position,
            ' inserted at Value, and then the field is updated. Moving from 3 to 1 removes key 3
            ' and inserts at 1. The parent must be a section.
            cRDSection(Parent).RowPatterns.Remove(pPositionInCollection)
            cRDSection(Parent).RowPatterns.InsertAt(Me, Value)
            pPositionInCollection = Value
            OnElementChanged(Redrawmode.Both, Me, Nothing)
        End Set
    End Property
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Return pRow_Coll
        End Get
    End Property
    ''' <summary>
    ''' Takes the pattern format, pads this pattern with empty rows up to the reusable element's row
    ''' count, then copies each row's format from the row at the same position. Two rows against a
    ''' four-row element adds two empty rows with the first row's cell count, then formats rows 1 to
    ''' 4.
    ''' </summary>
    Public Overloads Sub ApplyFormatsFromReusableElement(ByVal iReuseElmt As RDRowpattern)
        Dim referenceRow, targetRow As RDRow
        Dim i As Integer
        Format = iReuseElmt.Format
        'create empty rows if existing rowpattern contains less rows than re-usable element
        If pRow_Coll.Count < iReuseElmt.GetRows.Count Then
            For i = 1 To iReuseElmt.GetRows.Count - pRow_Coll.Count
                Me.CreateEmptyRow(cRDRow(pRow_Coll.Item(1)).getCells.Count)
            Next
        End If
        'apply row formats
        For Each targetRow In pRow_Coll.Values
            ' Rows beyond the reusable element's row count keep their own format.
            If targetRow.PositionInCollection <= iReuseElmt.GetRows.Count Then
                referenceRow = cRDRow(iReuseElmt.GetRows.Item(targetRow.PositionInCollection))
                targetRow.Format = referenceRow.Format
            End If
        Next
        Elements.Remove(pGuid)
    End Sub

    Default Public ReadOnly Property GetCellAbsolute(ByVal iTop As Integer, ByVal iLeft As Integer) As RDCell
        Get
            Dim referenceCoordinates As GridCordinates
            ' Returns the cell of the row whose top grid line is iTop, using iLeft directly as the
            ' cell's key within that row; Nothing when no row starts at iTop. It depends on
            ' setCoordinates having placed the rows.
            For Each currentRow As RDRow In pRow_Coll.Values
                referenceCoordinates = currentRow.GetCoordinates
                If referenceCoordinates.Top = iTop Then
                    Return cRDCell(currentRow.getCells.Item(iLeft))
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Overrides Sub Delete_Children()
        ' Merges are cleared along with the rows, leaving a pattern with no merged areas.
        MyBase.Delete_Children()
        pMerges.Clear()
    End Sub

    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pRow_Coll
        End Get
    End Property

    Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            ' Only rows are accepted, and only from the same or a lower level number: a pattern at
            ' level 2 accepts rows at levels 0 to 2.
            If iElement.GetTypeofMe Is GetType(RDRow) Then
                If Level >= iElement.Level Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Sub DeleteChild(ByVal iElement As IRD_Element)
        ' Goes through DeleteRow(RDRow), so the merge update and the change notification both
        ' happen.
        DeleteRow(cRDRow(iElement))
    End Sub
    ''' <summary>
    ''' iteterates through each cell in rowpattern and sets the width of the cell to the width of ref rowpattern
    ''' </summary>
    ''' <param name="iRowpat">rowpattern with the widths that are to be used</param>
    ''' <remarks></remarks>
    Public Sub CopyCellWidths(ByVal iRowpat As RDRowpattern)
        Dim referenceRow, targetRow As RDRow
        Dim referenceCell As RDCell
        Dim i As Integer

        ' Only the first rows are involved: each cell of this pattern's first row takes the width
        ' of the cell at the same index in iRowpat's first row, which therefore needs at least as
        ' many cells.
        referenceRow = cRDRow(pRow_Coll.Item(1))
        targetRow = cRDRow(iRowpat.pRow_Coll.Item(1))

        For i = 1 To referenceRow.getCells.Count
            referenceCell = cRDCell(referenceRow.getCells.Item(i))
            referenceCell.Width = cRDCell(targetRow.getCells.Item(i)).Width
        Next

    End Sub

#End Region

#Region "Types"

#End Region

End Class 'RDRowpattern
