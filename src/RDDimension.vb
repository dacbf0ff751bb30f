' Models one dimension of a query result layout, built either from a BICS XML dimension node or
' from a previously saved report element, and able to write itself back as XML. The BICS
' constructor reads result visibility, structure members, presentation choices and active
' presentations, visible attributes and an optional active hierarchy, then assigns a column range
' that continues from the row dimension before it in the query. The deserializing constructor
' reads the same values back, chooses the presentation format by RDReportCommon.Version, and
' finally registers the object with its query through addDimension. GetSerializedNode and
' GetSerializedPresentations write the elements that the deserializing constructor reads, but
' Selection is never written. Column allocation reads the query's RowDimensions entry at Posit -
' 1, so that entry must already be present when a later row dimension is built from BICS XML.
Option Explicit On

Imports System.Xml

Imports Syncfusion.Windows.Forms

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.analyzer.api


''' <summary>
''' Holds the layout data of one dimension: its presentations, attributes, structure members,
''' hierarchy settings and, on the rows axis, the range of columns it occupies.
''' </summary>
Public Class RDDimension
    ''' <summary>
    ''' First column (1-based) taken by this dimension; the BICS constructor sets it only for the
    ''' ROWS axis, so on other axes it stays 0 unless read back from a saved report.
    ''' </summary>
    Private pStartCol As Integer
    Public ReadOnly Property StartCol() As Integer
        Get
            Return pStartCol
        End Get
    End Property

    ''' <summary>
    ''' Last column taken, inclusive; after BICS construction EndCol - StartCol + 1 equals
    ''' getColCount, so a dimension with three columns starting at 4 ends at 6.
    ''' </summary>
    Private pEndCol As Integer
    Public ReadOnly Property EndCol() As Integer
        Get
            Return pEndCol
        End Get
    End Property

    ''' <summary>
    ''' True when the BICS result visibility is HIDDEN, is an unrecognised value, or is missing
    ''' altogether; VISIBLE and CONDITIONAL both leave it False.
    ''' </summary>
    Private pSuppressResult As Boolean
    Public ReadOnly Property SuppressResult() As Boolean
        Get
            Return pSuppressResult
        End Get
    End Property

    Private pIsStructure As Boolean
    Public ReadOnly Property IsStructure() As Boolean
        Get
            Return pIsStructure
        End Get
    End Property

    ''' <summary>
    ''' Written to XML as the enum's integer value and parsed back from that integer by the
    ''' deserializing constructor.
    ''' </summary>
    Private pAxis As BExDimension.BExAxis
    Public ReadOnly Property Axis() As BExDimension.BExAxis
        Get
            Return pAxis
        End Get
    End Property

    ''' <summary>
    ''' Position of the dimension on its axis; on the rows axis the value 1 makes the column range
    ''' start at column 1.
    ''' </summary>
    Private pPosit As Integer
    Public ReadOnly Property Posit() As Integer
        Get
            Return pPosit
        End Get
    End Property

    ''' <summary>
    ''' Keys are the 1-based positions handed out in ExtractAttributes, so values enumerate in
    ''' display order; SortedList.Add throws if two entries share a key.
    ''' </summary>
    Private pAttributes As New SortedList ' of RDAttributes by Position
    ''' <summary>
    ''' Keys come from RDMember.Position; on the BICS path only structure nodes of type MEMBER are
    ''' added.
    ''' </summary>
    Private pMembers As New SortedList ' of RDMembers by Position

    ''' <summary>
    ''' Kept only in memory: GetSerializedNode does not write it, so a reloaded dimension starts
    ''' with an empty list unless a caller assigns one.
    ''' </summary>
    Private pSelection As New SortedList
    Public Property Selection() As SortedList
        Get
            Return pSelection
        End Get
        Set(ByVal value As SortedList)
            pSelection = value
        End Set
    End Property

    Private pInfoobject As String
    Public ReadOnly Property InfoObject() As String
        Get
            Return pInfoobject
        End Get
    End Property

    ''' <summary>
    ''' Active presentations, one report column each; getColCount adds their count to the column
    ''' width.
    ''' </summary>
    Private pPresentations As New Collection
    ''' <summary>
    ''' Presentations offered for choice; remains an empty collection when the source has no
    ''' PRESENTATIONS node or when an older saved report is loaded.
    ''' </summary>
    Private pPresentationsChoice As New Collection


    Public ReadOnly Property Presentations() As Collection
        Get
            Return pPresentations
        End Get
    End Property

    Public ReadOnly Property PresentationsChoice() As Collection
        Get
            Return pPresentationsChoice
        End Get
    End Property

    Public ReadOnly Property Attributes() As SortedList
        Get
            Return pAttributes
        End Get
    End Property


    ' from XMLAnalyzerReport
    Public ReadOnly Property Members() As SortedList
        Get
            Return pMembers
        End Get
    End Property

    ' from XMLAnalyzerReport
    Private pHierActive As Boolean
    ''' <summary>
    ''' Set whenever the BICS HIERARCHY node has children, even when the hierarchy is not active.
    ''' </summary>
    Private pHierName As String
    ''' <summary>
    ''' Created only when the hierarchy is active; otherwise it stays Nothing, and GetSerializedNode
    ''' only reads it when pHierActive is True.
    ''' </summary>
    Private pHierarchy As RDHierarchy
    Public ReadOnly Property Hierarchy() As RDHierarchy
        Get
            Return pHierarchy
        End Get
    End Property
    Public ReadOnly Property HierarchyActive() As Boolean
        Get
            Return pHierActive
        End Get
    End Property
    Public ReadOnly Property Hiername() As String
        Get
            Return pHierName
        End Get
    End Property
    Private pHiernodeLevels As New SortedList ' of RDHiernodeLevels by Min(Position)
    Private pHierNodeAlignmentTop As Boolean
    Public ReadOnly Property HierNodeLevels() As SortedList
        Get
            Return pHiernodeLevels
        End Get
    End Property
    Public ReadOnly Property HierNodeAlignmentTop() As Boolean
        Get
            Return pHierNodeAlignmentTop
        End Get
    End Property

    ''' <summary>
    ''' Both levels are read back from MinLevel and MaxLevel by the deserializing constructor and
    ''' written out under the same names by GetSerializedNode.
    ''' </summary>
    Private pMaxTlevel As Integer
    Private pMinTlevel As Integer
    Public ReadOnly Property MaxTLevel() As Integer
        Get
            Return pMaxTlevel
        End Get
    End Property
    Public ReadOnly Property MinTLevel() As Integer
        Get
            Return pMinTlevel
        End Get
    End Property
    ' from XMLAnalyzerReport 'REPORT' node

    Private pSumable As Boolean
    ''' <summary>
    ''' True for ordinary dimensions; the BICS constructor sets it to False for structures.
    ''' </summary>
    Public ReadOnly Property Sumable() As Boolean
        Get
            Return pSumable
        End Get
    End Property

    Private pText As String
    Public ReadOnly Property Text() As String
        Get
            Return pText
        End Get
    End Property

    ''' <summary>
    ''' Only determined for structures; for ordinary dimensions it keeps its default False.
    ''' </summary>
    Private pContainsKeyfigure As Boolean
    Public ReadOnly Property ContainsKeyfigure() As Boolean
        Get
            Return pContainsKeyfigure
        End Get
    End Property

    ''' <summary>
    ''' Owning query, used to find the preceding row dimension when allocating columns and, after
    ''' deserialization, to register this dimension.
    ''' </summary>
    Private pQuery As RDQuery 'QueryDefinition

#Region " Serialization "
    ''' <summary>
    ''' Builds a "Dimension" element in the shared RDReportCommon.SerializeXMLDocument, so that
    ''' document must exist before this is read; Boolean and Integer fields become text through
    ''' implicit conversion, and the deserializing constructor converts them back with CType and
    ''' CInt.
    ''' </summary>
    Public ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim xmlnodeInfoObject, xmlnodeAxis, xmlnodeSuppressResult, xmlnodeIsStructure, xmlnodePosition, xmlnodeHiername, xmlnodeHiershow, xmlnodeUseLevelFrom, xmlnodeUseLevelTo, xmlnodeLevelFrom, xmlnodeLevelTo, xmlnodeShowHierarchy, xmlnodeMinLevel, xmlnodeMaxLevel, xmlnodeStartCol, xmlnodeEndCol, xmlnodeShowDimensionText, xmlHierarchy As XmlElement
            Dim xmlnodePresentation, xmlnodeSummable As XmlElement
            Dim element As XmlElement
            Dim lAttribute As RDAttribute
            Dim lMember As RDMember
            Dim lAttributeEnumerator, lMemberEnumerator, lHierarchyEnumerator As IEnumerator
            element = RDReportCommon.SerializeXMLDocument.CreateElement("Dimension")
            xmlnodeInfoObject = RDReportCommon.SerializeXMLDocument.CreateElement("InfoObject")
            xmlnodeInfoObject.InnerText = pInfoobject
            element.AppendChild(xmlnodeInfoObject)

            xmlnodeInfoObject = RDReportCommon.SerializeXMLDocument.CreateElement("Text")
            xmlnodeInfoObject.InnerText = pText
            element.AppendChild(xmlnodeInfoObject)

            xmlnodeInfoObject = RDReportCommon.SerializeXMLDocument.CreateElement("ContainsKeyfigure")
            xmlnodeInfoObject.InnerText = pContainsKeyfigure
            element.AppendChild(xmlnodeInfoObject)

            xmlnodeAxis = RDReportCommon.SerializeXMLDocument.CreateElement("Axis")
            ' The enum is stored as its number; the deserializer checks that number with
            ' Enum.IsDefined before parsing it.
            xmlnodeAxis.InnerText = pAxis ' InternalValue !
            element.AppendChild(xmlnodeAxis)

            xmlnodeSummable = RDReportCommon.SerializeXMLDocument.CreateElement("Summable")
            xmlnodeSummable.InnerText = pSumable
            element.AppendChild(xmlnodeSummable)

            ' The element added here depends on RDReportCommon.Version: a single "Presentation"
            ' byte code below 24, otherwise a "Presentations" element.
            element.AppendChild(GetSerializedPresentations())

            xmlnodeSuppressResult = RDReportCommon.SerializeXMLDocument.CreateElement("SuppressResult")
            xmlnodeSuppressResult.InnerText = pSuppressResult
            element.AppendChild(xmlnodeSuppressResult)

            xmlnodeIsStructure = RDReportCommon.SerializeXMLDocument.CreateElement("IsStructure")
            xmlnodeIsStructure.InnerText = pIsStructure
            element.AppendChild(xmlnodeIsStructure)

            ' dimension.Selection not serialized: Selections are defined by the selector and are not transparent

            xmlnodePosition = RDReportCommon.SerializeXMLDocument.CreateElement("Position")
            xmlnodePosition.InnerText = pPosit
            element.AppendChild(xmlnodePosition)

            xmlnodeHiername = RDReportCommon.SerializeXMLDocument.CreateElement("HierarchyName")
            xmlnodeHiername.InnerText = pHierName
            element.AppendChild(xmlnodeHiername)

            xmlnodeHiershow = RDReportCommon.SerializeXMLDocument.CreateElement("HierarchyActive")
            xmlnodeHiershow.InnerText = pHierActive
            element.AppendChild(xmlnodeHiershow)

            ' The Hierarchy child is written only for an active hierarchy; if it is missing on
            ' load, the deserializer logs an error and builds a minimal hierarchy instead.
            If pHierActive Then
                element.AppendChild(Hierarchy.GetSerializedNode)
            End If

            xmlnodeMinLevel = RDReportCommon.SerializeXMLDocument.CreateElement("MinLevel")
            xmlnodeMinLevel.InnerText = pMinTlevel
            element.AppendChild(xmlnodeMinLevel)

            xmlnodeMaxLevel = RDReportCommon.SerializeXMLDocument.CreateElement("MaxLevel")
            xmlnodeMaxLevel.InnerText = pMaxTlevel
            element.AppendChild(xmlnodeMaxLevel)

            xmlnodeStartCol = RDReportCommon.SerializeXMLDocument.CreateElement("StartCol")
            xmlnodeStartCol.InnerText = pStartCol
            element.AppendChild(xmlnodeStartCol)

            xmlnodeEndCol = RDReportCommon.SerializeXMLDocument.CreateElement("EndCol")
            xmlnodeEndCol.InnerText = pEndCol
            element.AppendChild(xmlnodeEndCol)

            ' Values of a SortedList enumerate in key order, so attributes are written in
            ' ascending position and reloaded with the same keys.
            xmlnodeShowDimensionText = RDReportCommon.SerializeXMLDocument.CreateElement("Attributes")
            lAttributeEnumerator = pAttributes.Values.GetEnumerator
            While lAttributeEnumerator.MoveNext
                lAttribute = CType(lAttributeEnumerator.Current, RDAttribute)
                xmlnodeShowDimensionText.AppendChild(lAttribute.GetSerializedNode)
            End While
            element.AppendChild(xmlnodeShowDimensionText)

            xmlnodeShowDimensionText = RDReportCommon.SerializeXMLDocument.CreateElement("Members")
            lMemberEnumerator = pMembers.Values.GetEnumerator
            While lMemberEnumerator.MoveNext
                lMember = CType(lMemberEnumerator.Current, RDMember)
                ' Each member is serialized with an empty string argument; only members that
                ' produce child nodes are read back on load.
                xmlnodeShowDimensionText.AppendChild(lMember.GetSerializedNode(""))
            End While
            element.AppendChild(xmlnodeShowDimensionText)

            Return element
        End Get
    End Property
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Builds the dimension from a BICS dimension node. The node must carry name and text
    ''' attributes and contain IS_STRUCTURE and RESULT_SET/PRESENTATIONS; if any of these is
    ''' missing, a NullReferenceException is thrown.
    ''' </summary>
    Public Sub New(ByVal iQuery As RDQuery, ByVal iXMLDimension As XmlNode, ByVal iAxis As BExDimension.BExAxis, ByVal iPosit As Integer)

        ' common code
        pQuery = iQuery
        pAxis = iAxis
        pInfoobject = iXMLDimension.Attributes("name").InnerText
        pText = iXMLDimension.Attributes("text").InnerText
        pPosit = iPosit

        ' Maps BICS result visibility onto pSuppressResult, and treats both an unknown value and a
        ' missing node as hidden.
        If Not iXMLDimension.SelectSingleNode("RESULT_SET/RESULT_VISIBILITY") Is Nothing Then
            Select Case iXMLDimension.SelectSingleNode("RESULT_SET/RESULT_VISIBILITY").InnerText
                Case "VISIBLE"
                    pSuppressResult = False
                Case "CONDITIONAL"
                    pSuppressResult = False
                Case "HIDDEN"
                    pSuppressResult = True
                Case Else
                    ' The unknown value is reported through Log.Debug.Fail and then handled like
                    ' HIDDEN.
                    Log.Debug.Fail("Unknown BICS RESULT_VISIBILITY: " + iXMLDimension.SelectSingleNode("RESULT_SET/RESULT_VISIBILITY").InnerText, "")
                    pSuppressResult = True
            End Select
        Else
            Log.Push(Log.Level.Error, "BICS RESULT_VISIBILITY missing. Charachteristic: " + pInfoobject, Nothing)
            pSuppressResult = True
        End If

        ' Every dimension starts out as summable; only the structure branch below turns this off.
        pSumable = True


        ' The comparison is against exactly "true", so any other text, including a different case,
        ' counts as a non-structure.
        If iXMLDimension.SelectSingleNode("IS_STRUCTURE").InnerText = "true" Then

            pIsStructure = True
            pSumable = False
            If Not iXMLDimension.SelectSingleNode("CONTAINS_KEYFIGURES") Is Nothing Then
                ' A structure without a CONTAINS_KEYFIGURES node is treated as containing no key
                ' figures.
                pContainsKeyfigure = IIf(iXMLDimension.SelectSingleNode("CONTAINS_KEYFIGURES").InnerText = "true", True, False)
            Else
                pContainsKeyfigure = False
            End If
            Dim iXMLmemberell As XmlNode
            Dim oRDMember As RDMember
            ' Only nodes whose type attribute is MEMBER become RDMember entries; the key is the
            ' position the RDMember computes, so two members with the same position would make Add
            ' throw.
            For Each iXMLmemberell In iXMLDimension.SelectNodes("MEMBERS/MEMBER")
                ' ATTENTION: ALTERNATION EXISTS (Structure Member <=> Member )
                If iXMLmemberell.Attributes("type").InnerText = "MEMBER" Then
                    oRDMember = New RDMember(Me, iXMLmemberell.Attributes("text").InnerText, iXMLmemberell.Attributes("name").InnerText)
                    pMembers.Add(oRDMember.Position, oRDMember)
                End If
            Next
        Else
            pIsStructure = False
        End If

        ' Choices are read from the dimension's own PRESENTATIONS node; when it is absent,
        ' pPresentationsChoice keeps its empty collection, which is passed on to
        ' ExtractActivePresentations.
        If iXMLDimension.SelectSingleNode("PRESENTATIONS") IsNot Nothing Then
            pPresentationsChoice = ExtractPresentationChoices(iXMLDimension)
        Else
            Log.Push(Log.Level.Info, "BICS XML < SPS 13: 'Presentations' missing", Nothing)
        End If

        Dim lXMLPresentationNode As XmlNode = iXMLDimension.SelectSingleNode("RESULT_SET/PRESENTATIONS")
        ' A binding attribute names another path, relative to the dimension node, where the active
        ' presentations live; without it they are read from RESULT_SET itself.
        Dim PresentationPath As String = If(lXMLPresentationNode.Attributes("binding") IsNot Nothing, lXMLPresentationNode.Attributes("binding").InnerText, "RESULT_SET")
        pPresentations = RDReportCommon.ExtractActivePresentations(iXMLDimension.SelectSingleNode(PresentationPath), pPresentationsChoice, True)


        ' RESULT_SET/ATTRIBUTES with children is read directly; an empty node with a binding is
        ' followed to the bound node's ATTRIBUTES child; an empty node without a binding adds no
        ' attributes. In both cases the dimension's full ATTRIBUTES list supplies the definitions.
        lXMLPresentationNode = iXMLDimension.SelectSingleNode("RESULT_SET/ATTRIBUTES")
        If Not lXMLPresentationNode Is Nothing Then
            If lXMLPresentationNode.HasChildNodes Then
                ExtractAttributes(lXMLPresentationNode, iXMLDimension.SelectSingleNode("ATTRIBUTES"))
            Else
                If Not lXMLPresentationNode.Attributes("binding") Is Nothing Then
                    lXMLPresentationNode = iXMLDimension.SelectSingleNode(lXMLPresentationNode.Attributes("binding").InnerText)
                    ExtractAttributes(lXMLPresentationNode.SelectSingleNode("ATTRIBUTES"), iXMLDimension.SelectSingleNode("ATTRIBUTES"))
                End If
            End If
        End If

        Dim lXMLHierarchyNode As XmlNode = iXMLDimension.SelectSingleNode("HIERARCHY")
        If Not lXMLHierarchyNode Is Nothing Then
            If lXMLHierarchyNode.HasChildNodes Then
                ' The name attribute is required once HIERARCHY has children; a missing one throws
                ' before ACTIVE is checked.
                pHierName = lXMLHierarchyNode.Attributes("name").InnerText
                If Not lXMLHierarchyNode.SelectSingleNode("ACTIVE") Is Nothing Then
                    ' Only the exact text "true" activates the hierarchy.
                    pHierActive = IIf(lXMLHierarchyNode.SelectSingleNode("ACTIVE").InnerText = "true", True, False)
                    If pHierActive Then

                        pHierarchy = New RDHierarchy(Me, iQuery)
                        pHierarchy.Name = lXMLHierarchyNode.Attributes("text").InnerText
                        pHierarchy.TechName = pHierName
                        pHierarchy.InfoObjectName = Me.InfoObject
                        ' DRILL_LEVEL must be present and numeric; CInt throws otherwise.
                        pHierarchy.Startlevel = CInt(lXMLHierarchyNode.SelectSingleNode("DRILL_LEVEL").InnerText)
                        pHierarchy.NodeAlignmentTop = IIf(lXMLHierarchyNode.SelectSingleNode("NODE_ALIGNMENT").InnerText = "TOP", True, False)
                        ' In BICS Nodes are SORTED alphabetically!
                        pHierarchy.ReadNodeTypes(lXMLHierarchyNode.SelectSingleNode("NODE_TYPES"))
                        pHierarchy.ReadLevels(lXMLHierarchyNode.SelectSingleNode("LEVELS"))

                        ' The formatting dialog is shown only for row-axis hierarchies and never
                        ' in unit-test mode; the user's choice is stored only when the dialog
                        ' returns OK.
                        If Me.Axis = BExDimension.BExAxis.ROWS AndAlso Not Log.Trace.UnitTestsMode Then
                            Dim frmRDfHiervchyFormatLevel As New RDfHierarchyFormatting
                            frmRDfHiervchyFormatLevel.InfoObject = Me
                            If frmRDfHiervchyFormatLevel.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                                pHierarchy.UserOptionIsLevel = frmRDfHiervchyFormatLevel.HierFormatOption
                                frmRDfHiervchyFormatLevel.Dispose()
                            End If
                        End If
                    End If
                Else
                    ' Without an ACTIVE node the user sees an error message, pHierActive stays
                    ' False and no RDHierarchy is created.
                    Message.Error("BICS Hierarchy Extraction", "XMl Node 'Active'is missing.")
                End If
            End If
        End If


        ' Allocating the Cols range:
        If Me.Axis = BExDimension.BExAxis.ROWS Then
            ' This must run after presentations and attributes are read, because getColCount
            ' counts them. Example: the preceding row dimension ends at column 3, and this one has
            ' 2 presentations plus a visible attribute with 1, so StartCol = 4 and EndCol = 4 + 3
            ' - 1 = 6.
            If Posit = 1 Then
                pStartCol = 1
            Else
                pStartCol = CType(pQuery.RowDimensions(Posit - 1), RDDimension).EndCol + 1
            End If
            pEndCol = pStartCol + Me.getColCount() - 1
        End If
    End Sub

    ' Deserialization of a dimension
    Public Sub New(ByVal iSerializedNode As XmlElement, ByVal iQuery As RDQuery)

        ' common code
        pQuery = iQuery
        ' Rebuilds a dimension from an element written by GetSerializedNode; every required child
        ' element must be present, because each is read without a null check.
        pInfoobject = iSerializedNode.SelectSingleNode("InfoObject").InnerText
        pText = iSerializedNode.SelectSingleNode("Text").InnerText
        pContainsKeyfigure = CType(iSerializedNode.SelectSingleNode("ContainsKeyfigure").InnerText, Boolean)

        Dim axisValue As String = iSerializedNode.SelectSingleNode("Axis").InnerText
        ' The axis text must be an integer that BExAxis defines; otherwise a debug failure is
        ' logged and pAxis keeps its default value.
        If [Enum].IsDefined(GetType(BExDimension.BExAxis), CInt(axisValue)) Then
            pAxis = CType([Enum].Parse(GetType(BExDimension.BExAxis), axisValue), BExDimension.BExAxis)
        Else
            Log.Debug.Fail("undefined BExAxis: " + axisValue, "")
        End If
        pSumable = CType(iSerializedNode.SelectSingleNode("Summable").InnerText, Boolean)

        ' Presentations are read before the remaining fields, in the format chosen by the report
        ' version.
        DeserializePresentationsByReportVersion(iSerializedNode)

        pSuppressResult = CType(iSerializedNode.SelectSingleNode("SuppressResult").InnerText, Boolean)
        pIsStructure = CType(iSerializedNode.SelectSingleNode("IsStructure").InnerText, Boolean)
        pPosit = CInt(iSerializedNode.SelectSingleNode("Position").InnerText)
        pHierName = CType(iSerializedNode.SelectSingleNode("HierarchyName").InnerText, String)
        pHierActive = CType(iSerializedNode.SelectSingleNode("HierarchyActive").InnerText, Boolean)
        ' If an active hierarchy has no Hierarchy element, a fallback is built from the stored
        ' name and the InfoObject, starting at level 1.
        If pHierActive Then
            pHierarchy = New RDHierarchy(Me, pQuery)
            If Not iSerializedNode.SelectSingleNode("Hierarchy") Is Nothing Then
                pHierarchy.Deserialize(CType(iSerializedNode.SelectSingleNode("Hierarchy"), XmlElement))
            Else
                Log.Push(Log.Level.Error, "Error in loading Hierarchy info: " + pHierName + "." + ControlChars.NewLine + "Report might be corrupted.", Nothing)
                pHierarchy.TechName = pHierName
                pHierarchy.InfoObjectName = pInfoobject
                pHierarchy.Startlevel = 1
            End If
        End If
        pMinTlevel = CInt(iSerializedNode.SelectSingleNode("MinLevel").InnerText)
        pMaxTlevel = CInt(iSerializedNode.SelectSingleNode("MaxLevel").InnerText)
        pStartCol = CInt(iSerializedNode.SelectSingleNode("StartCol").InnerText)
        pEndCol = CInt(iSerializedNode.SelectSingleNode("EndCol").InnerText)

        ' Only Member nodes with children are loaded; each one is keyed by the position it
        ' restores, exactly as the BICS path keys them.
        Dim xmlNodeList As XmlNodeList = iSerializedNode.SelectSingleNode("Members").SelectNodes("Member")
        Dim xmlMemberNode, xmlAttributeNode As XmlNode
        Dim lRDMember As RDMember
        For Each xmlMemberNode In xmlNodeList
            ' Old style Reports, selected is not stored for empty members lists
            If xmlMemberNode.HasChildNodes Then
                lRDMember = New RDMember(Me, xmlMemberNode)
                pMembers.Add(lRDMember.Position, lRDMember)
            End If
        Next

        Dim lRDAttribute As RDAttribute
        ' Attributes follow the same rule: empty Attribute nodes are skipped and the rest are
        ' keyed by their restored position.
        xmlNodeList = iSerializedNode.SelectSingleNode("Attributes").SelectNodes("Attribute")
        For Each xmlAttributeNode In xmlNodeList
            ' Old style Reports, selected is not stored for empty members lists
            If xmlAttributeNode.HasChildNodes Then
                lRDAttribute = New RDAttribute(xmlAttributeNode)
                pAttributes.Add(lRDAttribute.Position, lRDAttribute)
            End If
        Next
        ' Registration happens last, so the query only ever receives a fully populated dimension.
        pQuery.addDimension(Me)
    End Sub

    ''' <summary>
    ''' Chooses the presentation format by RDReportCommon.Version. Below 24 a single byte code is
    ''' used; from 24 up to 26 (exclusive) only active presentations are stored; from 26 on, choices
    ''' and active presentations are both stored. In the first two cases pPresentationsChoice stays
    ''' empty.
    ''' </summary>
    Private Sub DeserializePresentationsByReportVersion(ByVal iSerializedNode As XmlNode)
        If RDReportCommon.Version < 24 Then
            If iSerializedNode.SelectSingleNode("Presentation") IsNot Nothing Then
                Log.Debug.Assert(RDReportCommon.Version < 24, "Version Inconsistency", "unexpected Presentation")
                ' Deserialize pre-sps 13 node
                pPresentations = ConvertDimensionPresentation(CType(iSerializedNode.SelectSingleNode("Presentation").InnerText, Byte))
                ' The pPresentation is not a display representation. pPresentationsChoice remains empty.
            End If

        ElseIf RDReportCommon.Version >= 24 And RDReportCommon.Version < 26 Then

            ' The v24 format has no choice list, so only pPresentations is filled here.
            Dim node As XmlNode = iSerializedNode.SelectSingleNode("Presentations")
            ' Deserialize sps 13 to 15 node
            pPresentations = RDReportCommon.DeserializePresentations_v24(node)
            ' In this version the pPresentations is build in "Key,Text,KeyText,TextKey" order 
            ' The pPresentationsChoice doesn't exist in the report, is built only in case of pre sps 13. remains empty.

        Else
            ' Deserialize of the presentation node
            pPresentationsChoice = RDReportCommon.DeserializePresentationsChoice(iSerializedNode)
            ' The final False argument differs from the BICS path, which passes True when reading
            ' live XML.
            pPresentations = RDReportCommon.ExtractActivePresentations(iSerializedNode, pPresentationsChoice, False)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Reads the choices under the PRESENTATIONS child of the given node, which can be a dimension
    ''' or an attribute definition. Standard presentations are kept only when they are display
    ''' presentations. Unrecognised ones become CUSTOM presentations, with missing flags defaulting
    ''' to True. The caller must make sure PRESENTATIONS exists.
    ''' </summary>
    Private Function ExtractPresentationChoices(ByVal iXmlPresentations As XmlNode) As Collection
        Dim lPresentation As RDPresentation
        Dim lPresentations As New Collection
        Dim lCustomPres, lNodeVisibility, lKeyPresentation As Boolean

        lPresentation = Nothing

        ' A PRESENTATIONS node with no children yields an empty collection rather than Nothing.
        If Not iXmlPresentations.SelectSingleNode("PRESENTATIONS").HasChildNodes Then Return lPresentations 'No presentationchoices found
        Dim lXMLPresentation As XmlNode, lPresentationText As String
        For Each lXMLPresentation In iXmlPresentations.SelectNodes("PRESENTATIONS/PRESENTATION")
            ' work the standard  presentations
            lPresentation = RDReportCommon.ExtractStandardPresentation(lXMLPresentation)
            If Not lPresentation Is Nothing Then
                If lPresentation.IsDisplay Then
                    lPresentations.Add(lPresentation)
                End If
            Else
                ' handle the custom presentations
                If Not lXMLPresentation.Attributes("isDisplayPresentation") Is Nothing Then
                    ' A custom presentation explicitly flagged as not a display presentation is
                    ' skipped entirely.
                    lNodeVisibility = CType(lXMLPresentation.Attributes("isDisplayPresentation").InnerText, Boolean)
                Else
                    ' date formatting for instance is not delivered with the isDisplayPresenatation attribut
                    lNodeVisibility = True
                End If

                If lNodeVisibility Then
                    If Not lXMLPresentation.Attributes("isCustomPresentation") Is Nothing Then
                        lCustomPres = CType(lXMLPresentation.Attributes("isCustomPresentation").InnerText, Boolean)
                    Else
                        lCustomPres = True
                    End If
                    Log.Push(Log.Level.Info, "Custom Presentation = " + lCustomPres.ToString, Nothing)
                    If Not lXMLPresentation.Attributes("text") Is Nothing Then
                        lPresentationText = lXMLPresentation.Attributes("text").InnerText
                    Else
                        lPresentationText = "Custom Presentation"
                    End If
                    If Not lXMLPresentation.Attributes("isKeyPresentation") Is Nothing Then
                        lKeyPresentation = CType(lXMLPresentation.Attributes("isKeyPresentation").InnerText, Boolean)
                    End If
                    Dim lIsTextPres As Boolean
                    If Not lXMLPresentation.Attributes("isTextPresentation") Is Nothing Then
                        lIsTextPres = CType(lXMLPresentation.Attributes("isTextPresentation").InnerText, Boolean)
                    Else
                        lIsTextPres = True
                    End If
                    ' The node's inner text becomes the presentation name, and the text attribute,
                    ' or "Custom Presentation" when it is absent, becomes its label.
                    lPresentation = New RDPresentation(lXMLPresentation.InnerText, lPresentationText, RDPresentation.ePresentation.CUSTOM, lKeyPresentation, lIsTextPres, lNodeVisibility)
                    lPresentations.Add(lPresentation)
                End If
            End If
        Next
        Return lPresentations
    End Function

    ''' <summary>
    ''' Walks the names in the visible-attributes node and looks each one up in the full attribute
    ''' list. An attribute is kept only if it ends up with at least one active presentation, and
    ''' kept attributes get consecutive 1-based positions. Any exception is logged, and the
    ''' attributes added before it remain in place.
    ''' </summary>
    Private Sub ExtractAttributes(ByVal iXmlVisibileAttributes As XmlNode, ByVal iXmlAttributeList As XmlNode)
        If iXmlVisibileAttributes Is Nothing Then Exit Sub
        Dim lAttribute As RDAttribute
        Dim lXMLAttributeList, lXMLAttribute As XmlElement
        Dim lAttributePresentationPath As String
        Try
            For Each lXMLAttribute In iXmlVisibileAttributes.SelectNodes("ATTRIBUTE")
                ' Definitions are found by matching the name attribute against the listed text, so
                ' a repeated definition elsewhere cannot produce a second entry.
                lXMLAttributeList = CType(iXmlAttributeList.SelectSingleNode("ATTRIBUTE[@name='" + lXMLAttribute.InnerText + "']"), XmlElement)
                ' Fetch attribute defs from list of all attributes - otherwise could be doubles from doubles of structures
                If Not lXMLAttributeList Is Nothing Then
                    lAttribute = New RDAttribute()
                    lAttribute.AttributeName = lXMLAttributeList.GetAttribute("name")
                    lAttribute.Text = lXMLAttributeList.GetAttribute("text")

                    ' choice lists
                    If lXMLAttributeList.SelectSingleNode("PRESENTATIONS") IsNot Nothing Then
                        lAttribute.PresentationsChoice = ExtractPresentationChoices(lXMLAttributeList)
                    Else
                        Log.Push(Log.Level.Info, "BICS XML < SPS 13: 'Attribute Presentations' missing", Nothing)
                    End If

                    ' actual presentations
                    Dim lXMLPresentation As XmlElement = lXMLAttributeList.SelectSingleNode("RESULT_SET/PRESENTATIONS")
                    ' The same binding rule as for the dimension: a binding attribute redirects
                    ' the lookup of active presentations, otherwise RESULT_SET is used.
                    lAttributePresentationPath = If(lXMLPresentation.Attributes("binding") IsNot Nothing, lXMLPresentation.GetAttribute("binding"), "RESULT_SET")
                    lAttribute.Presentations = RDReportCommon.ExtractActivePresentations(lXMLAttributeList.SelectSingleNode(lAttributePresentationPath), lAttribute.PresentationsChoice, True)

                    ' Visibility
                    lAttribute.Visible = IIf(lAttribute.Presentations.Count > 0, True, False)
                    If lAttribute.Visible Then
                        ' Positions follow the current count, so if three attributes are listed
                        ' and the second has no presentations, the first gets 1 and the third gets
                        ' 2.
                        lAttribute.Position = (Attributes.Count + 1) ' index is always 1-based
                        Attributes.Add(lAttribute.Position, lAttribute)
                    End If
                Else
                    ' A listed name with no matching definition is reported and skipped; the loop
                    ' continues with the next name.
                    Log.Debug.Fail("Attribute not found in Characteristic Attribute node: " + lXMLAttribute.InnerText, "")
                End If
            Next

        Catch ex As Exception
            Log.Debug.Exception(ex, "Extracting Attributes from Dimension")
        End Try
    End Sub

    ''' <summary>
    ''' A linear scan in position order that returns the first member whose Member value equals
    ''' iName, or Nothing when none does.
    ''' </summary>
    Public Function GetMemberByName(ByVal iName As String) As RDMember
        Dim lRDMember As RDMember

        For Each lRDMember In Members.Values
            If lRDMember.Member = iName Then
                Return lRDMember
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A linear scan in position order that returns the first attribute with the given
    ''' AttributeName, or Nothing when none does.
    ''' </summary>
    Public Function GetAttributeByName(ByVal iName As String) As RDAttribute
        Dim lRDAttribute As RDAttribute

        For Each lRDAttribute In Attributes.Values
            If lRDAttribute.AttributeName = iName Then
                Return lRDAttribute
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Width in columns: one per active presentation of the dimension, plus each visible
    ''' attribute's presentation count; 2 own presentations and attributes with 1 and 2 give 5.
    ''' </summary>
    Private Function getColCount() As Integer
        Dim lattribute As RDAttribute
        Dim value As Integer = Presentations.Count
        If Attributes.Count > 0 Then
            For Each lattribute In Attributes.Values
                If lattribute.Visible Then
                    value += lattribute.Presentations.Count
                End If
            Next
        End If
        Return value
    End Function

    ''' <summary>
    ''' Reverses ConvertDimensionPresentation for old report versions. No presentations gives 6, a
    ''' single one gives 0, 1, 4, 5 or 7, key followed by a text gives 3, 11, 12 or 13, and a text
    ''' followed by key gives 2, 8, 9 or 10. Any other combination is reported through
    ''' Log.Debug.StopHere.
    ''' </summary>
    Private Function ConvertToDimensionKeyTextPresentation(ByVal iPres As Collection) As Byte
        Dim iReturnValue As Byte
        Dim presentation2 As RDPresentation
        Dim presentation1 As RDPresentation

        If iPres.Count = 0 Then
            iReturnValue = 6
        ElseIf iPres.Count = 1 Then
            ' A VB Collection is 1-based, so iPres(1) is the first presentation.
            presentation1 = RDReportCommon.cRDPresentation(iPres(1))
            Select Case presentation1.Type
                Case RDPresentation.ePresentation.TEXT
                    iReturnValue = 0
                Case RDPresentation.ePresentation.DISPLAY_KEY
                    iReturnValue = 1
                Case RDPresentation.ePresentation.LONG_TEXT
                    iReturnValue = 4
                Case RDPresentation.ePresentation.MIDDLE_TEXT
                    iReturnValue = 5
                Case RDPresentation.ePresentation.SHORT_TEXT
                    iReturnValue = 7
                Case Else
                    Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
            End Select
        ElseIf iPres.Count = 2 Then
            presentation1 = RDReportCommon.cRDPresentation(iPres(1))
            presentation2 = RDReportCommon.cRDPresentation(iPres(2))

            Select Case presentation1.Type
                Case RDPresentation.ePresentation.DISPLAY_KEY

                    Select Case presentation2.Type
                        Case RDPresentation.ePresentation.TEXT
                            iReturnValue = 3
                        Case RDPresentation.ePresentation.SHORT_TEXT
                            iReturnValue = 11
                        Case RDPresentation.ePresentation.MIDDLE_TEXT
                            iReturnValue = 12
                        Case RDPresentation.ePresentation.LONG_TEXT
                            iReturnValue = 13

                        Case Else
                            Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
                    End Select

                Case RDPresentation.ePresentation.TEXT
                    iReturnValue = 2
                    If presentation2.Type <> RDPresentation.ePresentation.DISPLAY_KEY Then
                        Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
                    End If

                Case RDPresentation.ePresentation.SHORT_TEXT
                    If presentation2.Type <> RDPresentation.ePresentation.DISPLAY_KEY Then
                        Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
                    End If
                    iReturnValue = 8
                Case RDPresentation.ePresentation.MIDDLE_TEXT
                    If presentation2.Type <> RDPresentation.ePresentation.DISPLAY_KEY Then
                        Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
                    End If

                    iReturnValue = 9
                Case RDPresentation.ePresentation.LONG_TEXT
                    If presentation2.Type <> RDPresentation.ePresentation.DISPLAY_KEY Then
                        Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
                    End If
                    iReturnValue = 10
                Case Else
                    Log.Debug.StopHere("Inconsistent Value '" & CStr(CInt(presentation1.Type)) & "' : Dimension Presentation conversion")
            End Select

        Else
            Log.Debug.StopHere("Inconsistent Value: Dimension Presentation conversion")
        End If
        Return iReturnValue
    End Function

    ' converts the presentation for compatibility reasons
    Private Function ConvertDimensionPresentation(ByVal iPres As Byte) As Collection
        ' Turns an old byte code into a presentation collection in column order: 8 becomes
        ' SHORT_TEXT then DISPLAY_KEY, 11 becomes DISPLAY_KEY then SHORT_TEXT, and 6 gives an
        ' empty collection.
        Dim lColl As New Collection
        Select Case iPres
            Case 0
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
            Case 1
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 2
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 3
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.TEXT))
            Case 4
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.LONG_TEXT))
            Case 5
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT))
            Case 6
                ' Empty Presentation
            Case 7
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.SHORT_TEXT))
            Case 8
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.SHORT_TEXT))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 9
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 10
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.LONG_TEXT))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
            Case 11
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.SHORT_TEXT))
            Case 12
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.MIDDLE_TEXT))
            Case 13
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.DISPLAY_KEY))
                lColl.Add(New RDPresentation(RDPresentation.ePresentation.LONG_TEXT))
            Case Else
                Log.Debug.StopHere("Inconsistent Value '" & CStr(iPres) & "' : Dimension Presentation conversion")
        End Select
        Return lColl
    End Function

    ''' <summary>
    ''' Below version 24 this writes a single "Presentation" element holding the byte code.
    ''' Otherwise it writes a "Presentations" element, with a "PresentationsChoice" child only when
    ''' choices exist, followed by one "Presentation" element per active presentation.
    ''' </summary>
    Private Function GetSerializedPresentations() As XmlElement
        Dim element As XmlElement
        Dim lPres As RDPresentation

        If RDReportCommon.Version < 24 Then
            element = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")
            element.InnerText = ConvertToDimensionKeyTextPresentation(pPresentations)
            ' The pPresentationsChoice if built from the Properties if exists.
            Return element
        End If

        Dim childNode As XmlElement
        Dim pres As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Presentations")

        If pPresentationsChoice.Count > 0 Then
            childNode = RDReportCommon.SerializeXMLDocument.CreateElement("PresentationsChoice")
            pres.AppendChild(childNode)
            For Each lPres In pPresentationsChoice
                childNode.AppendChild(lPres.GetSerializedNode)
            Next
        End If

        ' Active presentations are written in collection order, each as its Name, so the column
        ' order is preserved in the saved report.
        For Each lPres In Presentations
            element = RDReportCommon.SerializeXMLDocument.CreateElement("Presentation")
            element.InnerText = lPres.Name
            pres.AppendChild(element)
        Next
        Return pres
    End Function


End Class
