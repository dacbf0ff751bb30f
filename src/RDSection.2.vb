' Models one report section (group header, footer or detail, or a report or page band) that owns
' an ordered collection of row patterns. It fills that collection from the block's query, places
' it on the grid and in the tree, and writes it out both as report XML and as a serialization
' node. CreateFromQuery and Deserialize fill the section, and setCoordinates then stacks the row
' patterns vertically and rebuilds the tree node. Clone round-trips the section through
' GetSerializedNode and Deserialize using a fresh shared serialization document. The "Conditional
' Formatting" menu item lets the user pick a dimension member and appends a rule row pattern
' copied from a temporary group.
Imports System.Xml

Public Class RDSection
    Inherits RDbElement
    Implements IRD_Section


    Private WithEvents mRowPatterns As New RDRowpatterns
    ''' <summary>
    ''' Append_XML also handles "ReportHeader", "ReportFooter", "PageHeader", "PageFooter" and
    ''' empty. The value picks the XML shape, the tree icon and the section of the temporary group
    ''' used as a rule template.
    ''' </summary>
    Private mType As String 'header footer detail
    ''' <summary>
    ''' Only carried through GetSerializedNode and Deserialize; nothing else reads it.
    ''' </summary>
    Private mMatches As String
    ''' <summary>
    ''' Set by CreateFromQuery from the query's row dimension at this section's level, or by
    ''' Deserialize from the stored InfoObject name.
    ''' </summary>
    Private pRowDimension As RDDimension
    Private pPageBreakAfter As Boolean
    Private pPagebreakBefore As Boolean

   

    Public Property Rules() As RDRules
        Get
        End Get
        Set(ByVal Value As RDRules)
        End Set
    End Property

  
    Public Property RowPatterns() As RDRowpatterns Implements IRD_Section.RowPatterns
        Get
            Return mRowPatterns
        End Get
        Set(ByVal Value As RDRowpatterns)
            mRowPatterns = Value
        End Set
    End Property

    Public Overloads Property Type() As String Implements IRD_Section.Type
        Get
            Return mType
        End Get
        Set(ByVal Value As String)
            mType = Value
        End Set
    End Property

    Public ReadOnly Property RowDimension() As RDDimension Implements IRD_Section.RowDimension
        Get
            Return pRowDimension
        End Get
    End Property

    Public Overloads Property PageBreakAfter() As Boolean
        Get
            Return pPageBreakAfter
        End Get
        Set(ByVal Value As Boolean)
            pPageBreakAfter = Value
        End Set
    End Property
    Public Overloads Property PageBreakBefore() As Boolean
        Get
            Return pPagebreakBefore
        End Get
        Set(ByVal Value As Boolean)
            pPagebreakBefore = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as a non-rule, collapsed element with no row patterns; CreateFromQuery or Deserialize
    ''' must run before the section has content.
    ''' </summary>
    Public Sub New(ByVal iParent As IRD_Element)
        MyBase.New()
        pIsRule = False
        pParent = iParent
        pExspandState = False
    End Sub

    ''' <summary>
    ''' Format comes from the section type, and an unknown type leaves Format unchanged. Level is
    ''' copied from the parent and indexes the query's row dimensions. The section type then decides
    ''' how many row patterns are built.
    ''' </summary>
    Public Sub CreateFromQuery(ByVal iSectiontype As String, Optional ByVal iStructMember As RDMember = Nothing, Optional ByVal iHierlevel As Boolean = False)
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("036", "Building Section"), 1)

        Dim lBWMember As RDMember
        Dim lBlock As RDBlock = Me.GetCorrespondingBlock
        If iSectiontype = "header" Then
            Format = RDReportCommon.DefaultHeadCellStyle
        ElseIf iSectiontype = "footer" Then
            Format = RDReportCommon.DefaultFootCellStyle
        ElseIf iSectiontype = "detail" Then
            Format = RDReportCommon.DefaultDetailCellStyle
        End If
        Type = iSectiontype
        Level = Parent.Level
        ' Level must be a valid key into RowDimensions; level 0 is the overall result row.
        pRowDimension = lBlock.Query.RowDimensions(Level)
        Select Case iSectiontype
            Case "header"
                Name = RDCommon.GetTextFromBW("085", "Group Header") + " " + Level.ToString
                If iHierlevel = False Then
                    CreateRowPattern(iStructMember, iHierlevel)
                Else
                    'hier node Rowpattern
                    CreateHierNodeRowpattern()

                End If
            Case "footer"
                Name = RDCommon.GetTextFromBW("086", "Group Footer") + " " + Level.ToString
                If Level > 0 Then
                    ' Example: a level 2 footer whose row dimension is a structure with Posit 2
                    ' and three members, called with no member, gets three row patterns, one per
                    ' member in Members order.
                    If RowDimension.IsStructure And RowDimension.Posit > 1 And iStructMember Is Nothing Then
                        For Each lBWMember In RowDimension.Members.Values
                            CreateRowPattern(lBWMember)
                        Next
                    Else
                        CreateRowPattern(iStructMember)
                    End If
                Else
                    ' The level 0 footer gets one pattern over the rows structure only when that
                    ' structure has Posit above 1. If the structure has Posit 1 or less, no
                    ' pattern is built. Without a structure, one generic pattern is built.
                    If lBlock.Query.ContainsStructureInRows Then
                        If lBlock.Query.RowsStructureDimension.Posit > 1 Then
                            CreateRowPattern(Nothing, False, lBlock.Query.RowsStructureDimension)
                        End If
                    Else
                        CreateRowPattern(Nothing)
                    End If

                End If
            Case "detail"
                Name = RDCommon.GetTextFromBW("087", "Details")
                If RowDimension.IsStructure Then
                    ' lBWMember is still Nothing here. CreateRowPattern ignores the member
                    ' whenever a structure dimension is passed.
                    CreateRowPattern(lBWMember, False, lBlock.Query.RowsStructureDimension)
                ElseIf RowDimension.HierarchyActive Then
                    CreateHierNodeRowpattern()
                Else
                    'normal detail
                    CreateRowPattern(iStructMember)
                End If
        End Select
        ' Built last because the menu reads Level and Format, which are set above.
        CreateContextmenu()
    End Sub

    ''' <summary>
    ''' Adds one rule row pattern per hierarchy node type, named after the node key and built as a
    ''' generic text node. The second constructor argument is True only for header sections. These
    ''' patterns go only into RowPatterns: they get no DeleteRowPattern handler and are not passed
    ''' to the block's addRowPattern.
    ''' </summary>
    Private Sub CreateHierNodeRowpattern()
        Dim lHiernode As String

        Dim lRowPattern As RDRowpattern
        For Each lHiernode In RowDimension.Hierarchy.NodeTypes.Values
            lRowPattern = New RDRowpattern(Me, CBool(IIf(SectionType = "header", True, False)))
            lRowPattern.HierNode = New RDHierNode 'kann laenger live weil zugewiesene Dimension das Obersten dimensionslevel hat
            lRowPattern.HierNode.NodeKey = lHiernode
            lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericTextNode)
            lRowPattern.IsRule = True
            lRowPattern.Name = lHiernode
            ' Count + 1 taken before Add gives 1-based positions, and DeleteRowPattern later
            ' passes this position to RowPatterns.Remove.
            lRowPattern.SetPositionInCollection(RowPatterns.Count + 1)
            RowPatterns.Add(lRowPattern)
        Next

    End Sub

    ''' <summary>
    ''' A structure dimension takes precedence, and the member is then ignored. Otherwise, when
    ''' iHierlevel is False, the pattern is built from the member, or built generically when the
    ''' member is Nothing. When iHierlevel is True and there is no structure, the pattern is added
    ''' without CreateFromQuery.
    ''' </summary>
    Private Sub CreateRowPattern(Optional ByVal iStructMember As RDMember = Nothing, Optional ByVal iHierlevel As Boolean = False, Optional ByVal iRowsStructureDimension As RDDimension = Nothing)
        Dim lRowPattern As New RDRowpattern(Me, False)
        If Not iRowsStructureDimension Is Nothing Then
            lRowPattern.CreateFromQuery(Nothing, False, iRowsStructureDimension)

        ElseIf iHierlevel = False Then 'generic rowpattern

            lRowPattern.CreateFromQuery(iStructMember, False, Nothing)

        End If

        ' Registration order is block first, then position, then the delete handler, then the
        ' section's own collection.
        Me.GetCorrespondingBlock.addRowPattern(lRowPattern)
        lRowPattern.SetPositionInCollection(RowPatterns.Count + 1)
        AddHandler lRowPattern.DeleteRowPattern, AddressOf DeleteRowPattern
        RowPatterns.Add(lRowPattern)
    End Sub

    ''' <summary>
    ''' Collects the rows of each row pattern in collection order and skips patterns that return
    ''' Nothing; a section without patterns yields an empty RDRows.
    ''' </summary>
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Dim lResult As New RDRows
            Dim lRowpattern As RDRowpattern
            For Each lRowpattern In RowPatterns.Values
                If Not lRowpattern.GetRows Is Nothing Then
                    lResult.Add(lRowpattern.GetRows)
                End If
            Next
            Return lResult

        End Get
    End Property

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return mType
        End Get
    End Property

    ''' <summary>
    ''' Sections whose type is not listed below add nothing to the parent node. In every branch the
    ''' page break elements precede the row pattern XML inside the band.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal iParentNode As XmlElement)
        Dim lBandXML As XmlElement

        Select Case Type
            Case "header", "footer"
                ' Header and footer bands are wrapped in an element named after the type. Example:
                ' a level 2 header becomes header > band name="header2".
                Dim HeadFoot As XmlElement = RDReportCommon.RIXMLDocument.CreateElement(Type)
                lBandXML = RDReportCommon.RIXMLDocument.CreateElement("band")
                lBandXML.SetAttribute("name", Type + Level.ToString)
                If PageBreakBefore Then
                    AppendPageBreaksXML(True, lBandXML)
                End If
                If PageBreakAfter Then
                    AppendPageBreaksXML(False, lBandXML)
                End If

                RowPatterns.Append_XML(lBandXML)
                HeadFoot.AppendChild(lBandXML)
                iParentNode.AppendChild(HeadFoot)
            Case "detail"
                lBandXML = RDReportCommon.RIXMLDocument.CreateElement("band")
                lBandXML.SetAttribute("name", Type)
                If PageBreakBefore Then
                    AppendPageBreaksXML(True, lBandXML)
                End If
                If PageBreakAfter Then
                    AppendPageBreaksXML(False, lBandXML)
                End If
                RowPatterns.Append_XML(lBandXML)
                iParentNode.AppendChild(lBandXML)
            ' An empty type falls back to the element's Name for the band name.
            Case "ReportHeader", "ReportFooter", "PageHeader", "PageFooter", ""
                lBandXML = RDReportCommon.RIXMLDocument.CreateElement("band")
                If Not Type = "" Then
                    lBandXML.SetAttribute("name", Type)
                Else
                    lBandXML.SetAttribute("name", Name)
                End If

                If PageBreakBefore Then
                    AppendPageBreaksXML(True, lBandXML)
                End If
                If PageBreakAfter Then
                    AppendPageBreaksXML(False, lBandXML)
                End If
                RowPatterns.Append_XML(lBandXML)
                iParentNode.AppendChild(lBandXML)
        End Select

    End Sub
    ''' <summary>
    ''' Writes pagebreakbefore or pagebreakafter holding a child element named by the lower-cased
    ''' Boolean. Callers invoke it only when the flag is True, so that child is always "true".
    ''' </summary>
    Private Sub AppendPageBreaksXML(ByVal iBefore As Boolean, ByVal iBandXML As XmlElement)
        Dim PageBreakXml As XmlElement
        Dim PageBreakValueXml As XmlElement
        If iBefore Then
            PageBreakXml = RDReportCommon.RIXMLDocument.CreateElement("pagebreakbefore")
            PageBreakValueXml = RDReportCommon.RIXMLDocument.CreateElement(Me.PageBreakBefore.ToString.ToLower)
            PageBreakXml.AppendChild(PageBreakValueXml)
        Else
            PageBreakXml = RDReportCommon.RIXMLDocument.CreateElement("pagebreakafter")
            PageBreakValueXml = RDReportCommon.RIXMLDocument.CreateElement(Me.PageBreakAfter.ToString.ToLower)
            PageBreakXml.AppendChild(PageBreakValueXml)
        End If
        iBandXML.AppendChild(PageBreakXml)
    End Sub

    ''' <summary>
    ''' Replaces any earlier menu on every call. The rule item appears only from level 1 on, and the
    ''' format submenu is always added, so Format must already be set.
    ''' </summary>
    Friend Overrides Sub CreateContextmenu()
        Dim lMenuItem As New System.Windows.Forms.MenuItem
        pContextmenu = New System.Windows.Forms.ContextMenu
        If Level >= 1 Then
            lMenuItem.Text = RDCommon.GetTextFromBW("370", "Conditional Formatting ...")
            pContextmenu.MenuItems.Add(lMenuItem)
            AddHandler lMenuItem.Click, AddressOf ContextmenuCreateRule
        End If

        pContextmenu.MenuItems.Add(Format.getContextMenu)
    End Sub

    ''' <summary>
    ''' Positions of the remaining patterns are not renumbered here.
    ''' </summary>
    Private Sub DeleteRowPattern(ByVal iRowpattern As RDRowpattern)
        RowPatterns.Remove(iRowpattern.PositionInCollection)
    End Sub

    ''' <summary>
    ''' Places the section at Top/Left and spans it to the block's column count. Row patterns are
    ''' stacked so that each starts one row below the previous one's bottom. Example: Top 5, with
    ''' pattern A on rows 5-6 and pattern B on row 7, gives a section bottom of 7. With no patterns
    ''' the bottom is Top - 1.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        Dim lRCord As RDCommon.GridCordinates
        Dim lRowPattern As RDRowpattern

        pCoordinates.Top = Top
        pCoordinates.Left = left

        lRCord.Top = Top
        lRCord.Left = left
        lRCord.Bottom = Top
        pCoordinates.Right = Me.GetCorrespondingBlock.GetCols
        ' Requires an existing tree node. Clearing it detaches the old row pattern nodes so the
        ' loop can attach them to the new node.
        pTreeNode.Nodes.Clear()
        pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        If Not Name Is Nothing Then
            pTreeNode.Text = Name
        End If
        pTreeNode.Tag = Me
        ' Any type other than header or footer gets the detail icon.
        If Me.Type = "header" Then
            RDReportCommon.SetNodeImage(pTreeNode, com.sap.bi.et.common.BExIcons.RD_GROUP_HEAD, 0, 0)
        ElseIf Me.Type = "footer" Then
            RDReportCommon.SetNodeImage(pTreeNode, com.sap.bi.et.common.BExIcons.RD_GROUP_FOOT, 0, 0)
        Else
            RDReportCommon.SetNodeImage(pTreeNode, com.sap.bi.et.common.BExIcons.RD_GROUP_DETAIL, 0, 0)
        End If

        For Each lRowPattern In RowPatterns.Values
            lRowPattern.setCoordinates(lRCord.Bottom, lRCord.Left)
            lRCord = lRowPattern.GetCoordinates
            lRCord.Bottom += 1
            pTreeNode.Nodes.Add(lRowPattern.GetTreenode)
        Next
        pCoordinates.Bottom = lRCord.Bottom - 1
    End Sub

    ''' <summary>
    ''' iWithSubObjects is not used; row patterns are always copied through serialization. Parent
    ''' must be an RDGroup, or CType throws. Resetting the shared SerializeXMLDocument is required
    ''' before GetSerializedNode, which creates its elements there.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim lSection As New RDSection(CType(Parent, RDGroup))
        RDReportCommon.SerializeXMLDocument = New XmlDocument
        Dim ln As XmlElement = Me.GetSerializedNode
        lSection.Deserialize(ln, True, CType(Parent, RDGroup))

        Return lSection
    End Function

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDSection)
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
    ''' Writes Type, Matches and the row dimension's InfoObject, then one child node per row pattern
    ''' in collection order. RowDimension stays empty when no dimension is set.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim rpNode As XmlElement
            Dim lObjNode As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Section")
            SerializeBase(lObjNode)
            rpNode = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
            rpNode.InnerText = Type
            lObjNode.AppendChild(rpNode)

            rpNode = RDReportCommon.SerializeXMLDocument.CreateElement("Matches")
            rpNode.InnerText = mMatches
            lObjNode.AppendChild(rpNode)

            rpNode = RDReportCommon.SerializeXMLDocument.CreateElement("RowDimension")
            If Not RowDimension Is Nothing Then
                rpNode.InnerText = RowDimension.InfoObject
            End If

            lObjNode.AppendChild(rpNode)


            Dim lRowPattern As RDRowpattern
            For Each lRowPattern In Me.RowPatterns.Values
                lObjNode.AppendChild(lRowPattern.GetSerializedNode)
            Next


            Return lObjNode
        End Get

    End Property

    ''' <summary>
    ''' The Type, Matches, RowDimension and Format child nodes must all exist, or SelectSingleNode
    ''' returns Nothing and reading InnerText fails. The row dimension is looked up by name in the
    ''' block's query.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        DeserializeBase(iNode, iClone)
        Type = iNode.SelectSingleNode("Type").InnerText
        mMatches = iNode.SelectSingleNode("Matches").InnerText
        pRowDimension = RDReportCommon.GetDimensionByName(iNode.SelectSingleNode("RowDimension").InnerText, GetCorrespondingBlock.Query.QueryID)
        pFormat = iNode.SelectSingleNode("Format").InnerText


        Dim lNodeList As XmlNodeList = iNode.SelectNodes("RowPattern")
        For Each lNode As XmlNode In lNodeList
            ' Empty RowPattern nodes are skipped. Positions are not set here, unlike in
            ' CreateRowPattern.
            If lNode.HasChildNodes Then
                Dim lRowPattern As New RDRowpattern(Me, False)

                lRowPattern.Deserialize(CType(lNode, XmlElement), iClone, Me)
                AddHandler lRowPattern.DeleteRowPattern, AddressOf DeleteRowPattern
                RowPatterns.Add(lRowPattern)
                GetCorrespondingBlock.addRowPattern(lRowPattern)
            End If
        Next

        CreateContextmenu()
    End Sub
    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Type
        End Get
    End Property

    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return mRowPatterns
        End Get
    End Property


    ''' <summary>
    ''' Only levels 1 and above support rules. The method logs on if needed, lets the user choose a
    ''' member of the row dimension, and builds a temporary group at this level for that member. It
    ''' then takes the first row pattern of the matching section as the new rule and appends it with
    ''' the widths and height of this section's first pattern.
    ''' </summary>
    Public Sub ContextmenuCreateRule(ByVal sender As Object, ByVal eArgs As EventArgs)
        If Me.Level < 1 Then Exit Sub
        If Not com.sap.bi.et.Communication.CommunicationFactory.Connected Then
            com.sap.bi.et.Communication.CommunicationFactory.LogOn(Nothing, False)
        End If


        Dim lNewRowpattern As RDRowpattern
        ' Nothing means no usable member (a structure dimension, a cancelled dialog, an empty
        ' selection or an error), so no rule is added.
        Dim lBWMember As RDMember = SelectDimensionMember(pRowDimension, Me.GetCorrespondingBlock.Query.InfoCube)
        If lBWMember Is Nothing Then Exit Sub

        ' An existing rule for the same member is deleted only after OK; Cancel aborts the whole
        ' operation.
        For Each lNewRowpattern In RowPatterns.Values
            If lNewRowpattern.IsRule AndAlso lNewRowpattern.StructMember.Member = lBWMember.Member Then
                Select Case MsgBox("xxx Do you want to overwrite Rule", MsgBoxStyle.OKCancel)
                    Case MsgBoxResult.Ok
                        DeleteRowPattern(lNewRowpattern)
                        Exit For
                    Case Else
                        Exit Sub
                End Select
            End If
        Next

        Dim lBWNavd As New RDGroup(Parent)
        Dim lStruct As New RDMember(pRowDimension, lBWMember.Text, lBWMember.Member)

        lBWNavd.CreateFromQuery(Level, lStruct, False)
        Dim lCurrentRowPattern As RDRowpattern
        Dim lRStruct As RDSection

        If Me.Type = "detail" Then
            lRStruct = RDReportCommon.cRDSection(lBWNavd.GetDetails.Item(1))
        ElseIf Me.Type = "header" Then
            lRStruct = RDReportCommon.cRDSection(lBWNavd.GetHead)
        ElseIf Me.Type = "footer" Then
            lRStruct = RDReportCommon.cRDSection(lBWNavd.GetFoot)
        End If
        lNewRowpattern = RDReportCommon.cRDRowPattern(lRStruct.GetChildCollection.Item(1))
        lNewRowpattern.IsRule = True
        lNewRowpattern.Parent = Me
        ' Widths and the first row's height are taken from this section's first pattern, so at
        ' least one pattern must exist. Events are suppressed while the height is set and switched
        ' back on right after.
        lCurrentRowPattern = RDReportCommon.cRDRowPattern(Me.RowPatterns.Item(1))
        lNewRowpattern.CopyCellWidths(lCurrentRowPattern)

        'copy Row and cellheights
        RDCommon.SuppressEvents = True
        RDReportCommon.cRDRow(lNewRowpattern.GetRows.Item(1)).SetHeight(RDReportCommon.cRDRow(lCurrentRowPattern.GetRows.Item(1)).Height)
        RDCommon.SuppressEvents = False
        Me.GetCorrespondingBlock.addRowPattern(lNewRowpattern)
        lNewRowpattern.SetPositionInCollection(RowPatterns.Count + 1)
        AddHandler lNewRowpattern.DeleteRowPattern, AddressOf DeleteRowPattern
        RowPatterns.Add(lNewRowpattern)

        ' Both redraw modes are requested because the grid and the tree both gained a row pattern.
        RDReportCommon.OnElementChanged(RDCommon.Redrawmode.Both, Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' Returns a member built from the low value's text and external key of the first selection
    ''' only. The result is Nothing for structure dimensions, when the dialog is cancelled or
    ''' nothing is selected, and after any exception, which shows a message. An active hierarchy
    ''' adds its name to the selector context.
    ''' </summary>
    Private Function SelectDimensionMember(ByVal iDimension As RDDimension, ByVal iInfoCube As String) As RDMember
        If iDimension.IsStructure Then
            Exit Function
        End If
        Try
            Dim lSelContext As com.sap.bi.et.selector.api.ISelContext
            Dim lBWMember As RDMember
            Dim lSelResult As com.sap.bi.et.selector.api.ISelFullSelectedValue
            Dim lSelDialog As New com.sap.bi.et.selector.BExSelectorDialog.SelUIDialog
            If iDimension.HierarchyActive = False Then
                lSelContext = com.sap.bi.et.selector.api.SELContextFactory.GetDefaultContext(com.sap.bi.et.selector.api.SELTCaller.cCALLER_LISTOFVALUES, iDimension.InfoObject, iInfoCube)
            Else
                lSelContext = com.sap.bi.et.selector.api.SELContextFactory.GetDefaultContext(com.sap.bi.et.selector.api.SELTCaller.cCALLER_LISTOFVALUES, iDimension.InfoObject, iInfoCube, iDimension.Hiername, "", DateTime.MinValue, "", "")
            End If
            lSelContext.SelectorType = com.sap.bi.et.selector.api.SELTSelectorType.cSELECTOR_TYPE_VAR
            lSelContext.SelectionObject.ReadMode = com.sap.bi.et.selector.api.SELTReadMode.cREADMODE_ALL
            lSelDialog.SelectorContext = lSelContext
            If lSelDialog.ShowSelector() Then
                If lSelDialog.Selections.Count > 0 Then
                    For Each lSelResult In lSelDialog.Selections
                        lBWMember = New RDMember(iDimension, lSelResult.ValueLowText, lSelResult.ValueLowExt)
                        Return lBWMember
                    Next

                End If

            End If
        Catch exc As Exception
            MsgBox("xxx Error in Selector")
        End Try
    End Function

End Class
