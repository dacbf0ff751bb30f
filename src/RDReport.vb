' Holds one report layout as an ordered collection of blocks (data-provider sections, static
' sections, page header and page footer) together with its page setup. It converts the layout
' between the designer's own XML (GetSerializedNode and Deserialize), report item XML output
' (GenerateRIXML) and the in-memory model changed by the insert, delete and move methods. Much
' state is shared through RDReportCommon: each constructor registers the instance as its Report,
' the page header and footer row patterns live there, and both XML documents are created there.
' Block keys are meant to be 1-based positions, and Deserialize renumbers them before computing
' coordinates.
Imports System.Xml
Imports Syncfusion.Windows.Forms
Imports com.sap.bi.et.common.appl

Public Class RDReport
    ''' <summary>
    ''' Blocks keyed by integer position. The collection is cast to SortedList in Clear and
    ''' BlockSequenceAlign, so Values and For Each follow ascending key order, and the serializers
    ''' and the repair step rely on that order.
    ''' </summary>
    Private pBlocks As New RDBlocks
    Private pDynBlock As RDBlock
    ''' <summary>
    ''' Declared WithEvents. Its only use here is asking for the RI version string in GenerateRIXML;
    ''' the context menu handlers go through RDReportCommon.Controller instead.
    ''' </summary>
    Private WithEvents pController As RDController
    Private pTechName As String
    Private pDescription As String
    Private pIsNew As Boolean = True
    Private pIsModified As Boolean
    ''' <summary>
    ''' Page setup of this report. Width and Height return its pixel sizes whatever its Unit is.
    ''' </summary>
    Private pPageSetup As New RDReportCommon.RDPageSetup
    ''' <summary>
    ''' Written out as the IsTemplate element by GetSerializedNode and exposed read-only through
    ''' isTemplate.
    ''' </summary>
    Private pIsTemplate As Boolean = False
    Private pLoadVersion As Integer
    Public Event ElementChanged(ByVal iRedrawMode As RDCommon.RedrawMode, ByVal iModifiedElement As IRD_Element)
    Public Event UndoStackChanged()
    ''' <summary>
    ''' Unit the designer works in, kept apart from the page unit. It is saved as
    ''' PageSetup/DesignUnit and becomes pixel on load when that element is absent or unknown.
    ''' </summary>
    Private mDesignUnit As RDReportCommon.eUnit = RDReportCommon.eUnit.pixel

#Region "Constructor"
    ''' <summary>
    ''' Builds a report around one query. The shared Report pointer is switched to this instance
    ''' first, and the page gets its own A4 setup. A single "dynamic" block is created from the
    ''' query, named after it and stored under key Count+1, which is 1 for the empty collection; its
    ''' PositionInCollection is set to match. The shared event handlers are attached last.
    ''' </summary>
    Public Sub New(ByVal iParent As RDController, ByVal iQuery As RDQuery)
        pController = iParent
        RDReportCommon.Report = Me
        PageSetup = DefaultPageSetup()

        Dim lBlock As New RDBlock("dynamic")
        lBlock.CreateFromQuery(iQuery)
        lBlock.Name = iQuery.QueryName
        pBlocks.Add(pBlocks.Count + 1, lBlock)
        lBlock.SetPositionInCollection(pBlocks.Count)
        pDynBlock = lBlock

        AddHandler RDReportCommon.ElementChanged, AddressOf ElementChangedHandler
        AddHandler RDReportCommon.UndoStackChanged, AddressOf UndoStackChangedHandler
    End Sub

    ''' <summary>
    ''' Creates a report with names and the default page but no blocks. Unlike the query
    ''' constructor, pDynBlock stays Nothing until Deserialize finds a block of type "dynamic".
    ''' </summary>
    Public Sub New(ByVal iParent As RDController, ByVal iTechname As String, ByVal iDescription As String)
        pController = iParent
        RDReportCommon.Report = Me
        PageSetup = DefaultPageSetup()

        TechName = iTechname
        Description = iDescription

        AddHandler RDReportCommon.ElementChanged, AddressOf ElementChangedHandler
        AddHandler RDReportCommon.UndoStackChanged, AddressOf UndoStackChangedHandler
    End Sub

    ''' <summary>
    ''' Returns the result of PageDinA4.Clone rather than the shared PageDinA4 object itself.
    ''' Deserialize also calls it to read the default width and height.
    ''' </summary>
    Private Function DefaultPageSetup() As RDReportCommon.RDPageSetup
        Return RDReportCommon.PageDinA4.Clone
    End Function
#End Region 'Constructor

#Region "Attributes"
    Public Property TechName() As String
        Get
            Return pTechName
        End Get
        Set(ByVal Value As String)
            pTechName = Value
        End Set
    End Property

    ''' <summary>
    ''' An empty description falls back to TechName; VB's = "" comparison also treats Nothing as
    ''' empty. The fallback is stored, so once Description has been read, later TechName changes no
    ''' longer show through.
    ''' </summary>
    Public Property Description() As String
        Get
            If pDescription = "" Then pDescription = TechName

            Return pDescription
        End Get
        Set(ByVal Value As String)
            pDescription = Value
        End Set
    End Property

    Public Property IsNew() As Boolean
        Get
            Return pIsNew
        End Get
        Set(ByVal Value As Boolean)
            pIsNew = Value
        End Set
    End Property

    Public Property IsModified() As Boolean
        Get
            Return pIsModified
        End Get
        Set(ByVal Value As Boolean)
            pIsModified = Value
        End Set
    End Property

    Public ReadOnly Property Width() As Int32
        Get
            Return pPageSetup.WidthPixel
        End Get
    End Property

    Public ReadOnly Property Height() As Int32
        Get
            Return pPageSetup.HeightPixel
        End Get
    End Property

    ''' <summary>
    ''' Sums the row count of every block, header and footer blocks included; a report without
    ''' blocks yields 0.
    ''' </summary>
    Public ReadOnly Property No_Rows() As Integer
        Get
            Dim lNoRows As Integer
            Dim lBlock As RDBlock

            For Each lBlock In Blocks.Values
                lNoRows += lBlock.GetRows.Count
            Next lBlock

            Return lNoRows
        End Get
    End Property

    ''' <summary>
    ''' Merges the rows of all blocks, in key order, into one new RDRows by adding each block's rows
    ''' in turn.
    ''' </summary>
    Public ReadOnly Property GetRows() As RDRows
        Get
            Dim lBlock As RDBlock
            Dim lRows As New RDRows

            For Each lBlock In pBlocks.Values
                lRows.Add(lBlock.GetRows)
            Next lBlock

            Return lRows
        End Get
    End Property

    ''' <summary>
    ''' Returns a new collection holding only the "dynamic" blocks, re-keyed 1..k in key order. The
    ''' keys do not keep the blocks' report positions: dynamic blocks at positions 2 and 4 come back
    ''' under keys 1 and 2.
    ''' </summary>
    Public Function getDynamicBlocks() As RDBlocks
        Dim lDynamicBlocks As New RDBlocks
        Dim lBlock As RDBlock

        For Each lBlock In pBlocks.Values
            If lBlock.BlockType = "dynamic" Then lDynamicBlocks.Add(lDynamicBlocks.Count + 1, lBlock)
        Next

        Return lDynamicBlocks
    End Function

    Public ReadOnly Property Blocks() As RDBlocks
        Get
            Return pBlocks
        End Get
    End Property

#End Region 'Attributes

#Region "Serialize"
    ''' <summary>
    ''' Builds the designer's save format as a Report element created in
    ''' RDReportCommon.SerializeXMLDocument but not attached to it; the caller must append it. Width
    ''' and height are written as pixel values. The page unit and the design unit are written by
    ''' enum name, which gives the strings Deserialize compares against (cm, inch, pixel, points).
    ''' </summary>
    Public ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim lNode As System.Xml.XmlElement
            Dim lContent As System.Xml.XmlElement

            With RDReportCommon.SerializeXMLDocument
                Dim lReportNode As System.Xml.XmlElement = .CreateElement("Report")

                lContent = .CreateElement("IsTemplate")
                lContent.InnerText = pIsTemplate.ToString
                lReportNode.AppendChild(lContent)

                lContent = .CreateElement("ReportWidth")
                lContent.InnerText = Width
                lReportNode.AppendChild(lContent)

                lContent = .CreateElement("ReportHeight")
                lContent.InnerText = Height
                lReportNode.AppendChild(lContent)

                Dim lPageSetup As RDReportCommon.RDPageSetup
                lNode = .CreateElement("PageSetup")
                lPageSetup = Me.PageSetup

                lContent = .CreateElement("SizeName")
                lContent.InnerText = lPageSetup.Name
                lNode.AppendChild(lContent)

                lContent = .CreateElement("Unit")
                lContent.InnerText = lPageSetup.Unit.ToString
                lNode.AppendChild(lContent)

                lContent = .CreateElement("DesignUnit")
                lContent.InnerText = DesignUnit.ToString
                lNode.AppendChild(lContent)

                lContent = .CreateElement("Orientation")
                lContent.InnerText = lPageSetup.PageOrientation.ToString
                lNode.AppendChild(lContent)

                lContent = .CreateElement("Margins")
                lContent.SetAttribute("Left", lPageSetup.MarginLeft)
                lContent.SetAttribute("Right", lPageSetup.MarginRight)
                lContent.SetAttribute("Top", lPageSetup.MarginTop)
                lContent.SetAttribute("Bottom", lPageSetup.MarginBottom)
                lNode.AppendChild(lContent)
                lReportNode.AppendChild(lNode)

                ' The theme is stored by name only; Deserialize resolves it again through
                ' BExThemes.Theme.
                If RDReportCommon.userSelectedTheme IsNot Nothing Then
                    lContent = .CreateElement("BExTheme")
                    lContent.InnerText = RDReportCommon.userSelectedTheme.Name
                    lReportNode.AppendChild(lContent)
                End If

                Dim lBlock As RDBlock
                Dim lBlockNode As XmlNode

                ' The header is written as a wrapper element holding the position of its block,
                ' when one exists, and the header row pattern node. Deserialize needs both to
                ' rebuild the row pattern and the block around it.
                If RDReportCommon.PageHeader IsNot Nothing Then
                    'pageheader on top of blocks
                    lNode = .CreateElement("PageHeader")
                    If RDReportCommon.PageHeader.GetCorrespondingBlock IsNot Nothing Then
                        Dim lPosInCol As XmlElement = .CreateElement("PositionInCollection")
                        lPosInCol.InnerText = RDReportCommon.PageHeader.GetCorrespondingBlock.PositionInCollection
                        lNode.AppendChild(lPosInCol)
                    End If
                    lNode.AppendChild(RDReportCommon.PageHeader.GetSerializedNode)
                    lReportNode.AppendChild(lNode)
                End If

                ' HeaderFooter blocks are skipped here because header and footer are written
                ' separately, before and after the blocks. A static block is written only when its
                ' section type is empty, and the node of its section's first row pattern is
                ' appended inside the block node. Deserialize looks for a RowPattern child in each
                ' staticBlock element.
                For Each lBlock In Blocks.Values
                    'static and dynamic blocks
                    If Not lBlock.BlockType = "HeaderFooter" Then
                        If lBlock.BlockType = "static" Then
                            If lBlock.StaticBlockSection.SectionType = "" Then
                                lNode = lBlock.GetSerializedNode
                                lBlockNode = RDReportCommon.cRDRowPattern(lBlock.StaticBlockSection.RowPatterns.Item(1)).GetSerializedNode
                                lNode.AppendChild(lBlockNode)

                                lReportNode.AppendChild(lNode)
                            End If
                        Else
                            lReportNode.AppendChild(lBlock.GetSerializedNode)
                        End If
                    End If
                Next lBlock

                ' The footer mirrors the header and is appended after all blocks.
                If RDReportCommon.PageFooter IsNot Nothing Then
                    'pagefooter at the end of blocks
                    lNode = .CreateElement("PageFooter")
                    If RDReportCommon.PageFooter.GetCorrespondingBlock IsNot Nothing Then
                        Dim lPosInCol As XmlElement = .CreateElement("PositionInCollection")
                        lPosInCol.InnerText = RDReportCommon.PageFooter.GetCorrespondingBlock.PositionInCollection
                        lNode.AppendChild(lPosInCol)
                    End If
                    lNode.AppendChild(RDReportCommon.PageFooter.GetSerializedNode)
                    lReportNode.AppendChild(lNode)
                End If

                Return lReportNode
            End With
        End Get
    End Property

#End Region 'Serialize

#Region "Deserialize"
    Public ReadOnly Property isTemplate() As Boolean
        Get
            Return pIsTemplate
        End Get
    End Property

    Public Property PageSetup() As RDReportCommon.RDPageSetup
        Get
            Return pPageSetup
        End Get
        Set(ByVal Value As RDReportCommon.RDPageSetup)
            pPageSetup = Value
        End Set
    End Property

    Public Property DesignUnit() As RDReportCommon.eUnit
        Get
            Return mDesignUnit
        End Get
        Set(ByVal Value As RDReportCommon.eUnit)
            mDesignUnit = Value
        End Set
    End Property

    Public Property LoadVersion() As Integer
        Get
            Return pLoadVersion
        End Get
        Set(ByVal value As Integer)
            pLoadVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Restores a report written by GetSerializedNode: page size and setup, then theme, then the
    ''' header, dynamic, static and footer blocks. Each block goes under its saved
    ''' PositionInCollection or, failing that, under a fallback key. BlockSequenceAlign then
    ''' renumbers all blocks from 1 and SetCoordinates lays them out. pBlocks is not cleared first,
    ''' and the shared PageHeader, PageFooter and theme in RDReportCommon are replaced.
    ''' </summary>
    Public Sub Deserialize(ByVal iNode As System.Xml.XmlElement)
        Dim lNodeList As XmlNodeList
        Dim lWebNode As XmlNode

        'size
        Dim lReportWidthNode As XmlNode = iNode.SelectSingleNode("ReportWidth")
        ' A missing or zero width falls back to the A4 default width; for example, ReportWidth "0"
        ' yields the default. Height is read only when a ReportWidth element was found. Otherwise
        ' the height keeps its current value, and a zero height likewise falls back to the
        ' default.
        If lReportWidthNode IsNot Nothing Then
            pPageSetup.Width = CInt(lReportWidthNode.InnerText)
        End If

        If pPageSetup.Width = 0 Then pPageSetup.Width = DefaultPageSetup.Width

        If lReportWidthNode IsNot Nothing Then
            lReportWidthNode = iNode.SelectSingleNode("ReportHeight")
            pPageSetup.Height = CInt(lReportWidthNode.InnerText)
        End If

        If pPageSetup.Height = 0 Then pPageSetup.Height = DefaultPageSetup.Height

        ' The new setup is built in a local variable that shadows the property name and is
        ' assigned to Me.PageSetup only at the end, so an exception partway keeps the previous
        ' setup. SizeName, Unit, Orientation and Margins must be present, because SelectSingleNode
        ' returns Nothing for a missing element and InnerText is read from it directly.
        lWebNode = iNode.SelectSingleNode("PageSetup")
        If lWebNode IsNot Nothing Then
            Dim PageSetup As New RDReportCommon.RDPageSetup

            'customdimension
            PageSetup.Name = lWebNode.SelectSingleNode("SizeName").InnerText
            ' Width and Height here are the pixel sizes of the setup sized above, copied into the
            ' new setup.
            PageSetup.Width = Width
            PageSetup.Height = Height

            ' An unknown unit string falls back to pixel, the same default used for DesignUnit.
            Dim sUnit As String = lWebNode.SelectSingleNode("Unit").InnerText
            If sUnit = "cm" Then
                PageSetup.Unit = RDReportCommon.eUnit.cm
            ElseIf sUnit = "inch" Then
                PageSetup.Unit = RDReportCommon.eUnit.inch
            ElseIf sUnit = "pixel" Then
                PageSetup.Unit = RDReportCommon.eUnit.pixel
            ElseIf sUnit = "points" Then
                PageSetup.Unit = RDReportCommon.eUnit.points
            Else
                PageSetup.Unit = RDReportCommon.eUnit.pixel
            End If

            If lWebNode.SelectSingleNode("DesignUnit") IsNot Nothing Then
                Dim Unit As String = lWebNode.SelectSingleNode("DesignUnit").InnerText
                If Unit = "cm" Then
                    DesignUnit = RDReportCommon.eUnit.cm
                ElseIf Unit = "inch" Then
                    DesignUnit = RDReportCommon.eUnit.inch
                ElseIf Unit = "pixel" Then
                    DesignUnit = RDReportCommon.eUnit.pixel
                ElseIf Unit = "points" Then
                    DesignUnit = RDReportCommon.eUnit.points
                Else
                    DesignUnit = RDReportCommon.eUnit.pixel
                End If
            Else
                DesignUnit = RDReportCommon.eUnit.pixel
            End If

            'page orientation
            If lWebNode.SelectSingleNode("Orientation").InnerText = RDReportCommon.eOrientation.Portrait.ToString Then
                ' Any value other than the name of Portrait, including an empty one, gives
                ' Landscape.
                PageSetup.PageOrientation = RDReportCommon.eOrientation.Portrait
            Else
                PageSetup.PageOrientation = RDReportCommon.eOrientation.Landscape
            End If

            'margins
            Dim lMarginsNode As XmlNode
            ' All four margin attributes must exist. Their text is converted implicitly to the
            ' type of the margin properties.
            lMarginsNode = lWebNode.SelectSingleNode("Margins")
            PageSetup.MarginLeft = lMarginsNode.Attributes("Left").InnerText
            PageSetup.MarginRight = lMarginsNode.Attributes("Right").InnerText
            PageSetup.MarginTop = lMarginsNode.Attributes("Top").InnerText
            PageSetup.MarginBottom = lMarginsNode.Attributes("Bottom").InnerText
            ' Replacing the object also changes what Width and Height return from here on.
            Me.PageSetup = PageSetup
        End If

        'theme
        lWebNode = iNode.SelectSingleNode("BExTheme")
        ' The theme is set on RDReportCommon, so it applies to every consumer of that shared
        ' value.
        If lWebNode IsNot Nothing Then
            RDReportCommon.userSelectedTheme = com.sap.bi.et.common.BExThemes.Theme(lWebNode.InnerText)
        End If

        'Blocks are stored as 'Block', 'staticBlock', 'PageHeader' or 'PageFooter'
        Dim lNoOfBlocks As Integer = iNode.SelectNodes("Block").Count + iNode.SelectNodes("staticBlock").Count + 2
        ' The fallback key is lNoOfBlocks + Count + 1. lNoOfBlocks counts the saved Block and
        ' staticBlock elements plus 2 for header and footer, so every fallback key lies above
        ' positions 1 to lNoOfBlocks. Because Count grows with each Add, fallback keys never
        ' repeat among themselves. Example: 2 Block and 1 staticBlock give 5, and a fallback with
        ' 3 blocks already stored uses key 9. BlockSequenceAlign later compacts these keys.
        lWebNode = iNode.SelectSingleNode("PageHeader")
        If lWebNode IsNot Nothing Then
            ' The header row pattern is read first and published as RDReportCommon.PageHeader. A
            ' block is then built around it from the same element. Its saved position is used
            ' without the duplicate-key check that the other branches make.
            Dim lRowPattern As New RDRowpattern(Nothing, True)
            lRowPattern.Deserialize(lWebNode.SelectSingleNode("RowPattern"), False, Nothing)
            lRowPattern.HeaderFooterType = RDCommon.eHeaderFooterType.PageHeader
            RDReportCommon.PageHeader = lRowPattern

            Dim lBlock As New RDBlock("")
            lBlock.DeserializeStaticBlock(lWebNode, False, Nothing)
            lBlock.CreateFromHeaderFooter(lRowPattern)

            If lWebNode.SelectSingleNode("PositionInCollection") IsNot Nothing Then
                Dim lPositionInCollection As Integer = CInt(lWebNode.SelectSingleNode("PositionInCollection").InnerText)
                lBlock.SetPositionInCollection(lPositionInCollection)
                pBlocks.Add(lPositionInCollection, lBlock)
            Else
                pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
            End If
        End If

        'dynamic blocks
        lNodeList = iNode.SelectNodes("Block")
        Dim lNode As XmlNode
        For Each lNode In lNodeList
            Dim lBlock As New RDBlock("")
            lBlock.Deserialize(lNode, False, Nothing)

            ' When several dynamic blocks are read, the last one becomes pDynBlock.
            If lBlock.BlockType = "dynamic" Then pDynBlock = lBlock

            If lNode.SelectSingleNode("PositionInCollection") IsNot Nothing Then
                Dim lPositionInCollection As Integer = CInt(lNode.SelectSingleNode("PositionInCollection").InnerText)
                ' A saved position that is already taken, for example by the header, sends the
                ' block to a fallback key instead of making SortedList.Add throw on a duplicate
                ' key.
                If Not pBlocks.ContainsKey(lPositionInCollection) Then
                    lBlock.SetPositionInCollection(lPositionInCollection)
                    pBlocks.Add(lPositionInCollection, lBlock)
                Else
                    pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
                End If
            Else
                pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
            End If
        Next lNode

        'static blocks
        lNodeList = iNode.SelectNodes("staticBlock")
        For Each lNode In lNodeList
            ' A static block rebuilds its section from the element's first RowPattern child, while
            ' DeserializeStaticBlock reads the block's own data from the element itself.
            Dim lRowPattern As New RDRowpattern(Nothing, True)
            lRowPattern.Deserialize(lNode.SelectSingleNode("RowPattern"), False, Nothing)

            Dim lBlock As New RDBlock("")
            lBlock.DeserializeStaticBlock(lNode, False, Nothing)
            lBlock.CreateStaticSection(lRowPattern)

            If lNode.SelectSingleNode("PositionInCollection") IsNot Nothing Then
                Dim lPositionInCollection As Integer = CInt(lNode.SelectSingleNode("PositionInCollection").InnerText)
                If Not pBlocks.ContainsKey(lPositionInCollection) Then
                    lBlock.SetPositionInCollection(lPositionInCollection)
                    pBlocks.Add(lPositionInCollection, lBlock)
                Else
                    pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
                End If
            Else
                pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
            End If
        Next lNode

        lWebNode = iNode.SelectSingleNode("PageFooter")
        If lWebNode IsNot Nothing Then
            Dim lRowPattern As New RDRowpattern(Nothing, True)
            lRowPattern.Deserialize(lWebNode.SelectSingleNode("RowPattern"), False, Nothing)
            lRowPattern.HeaderFooterType = RDCommon.eHeaderFooterType.PageFooter
            RDReportCommon.PageFooter = lRowPattern

            Dim lBlock As New RDBlock("")
            lBlock.DeserializeStaticBlock(lWebNode, False, Nothing)
            lBlock.CreateFromHeaderFooter(lRowPattern)

            If lWebNode.SelectSingleNode("PositionInCollection") IsNot Nothing Then
                Dim lPositionInCollection As Integer = CInt(lWebNode.SelectSingleNode("PositionInCollection").InnerText)
                If Not pBlocks.ContainsKey(lPositionInCollection) Then
                    lBlock.SetPositionInCollection(lPositionInCollection)
                    pBlocks.Add(lPositionInCollection, lBlock)
                Else
                    pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
                End If
            Else
                pBlocks.Add(lNoOfBlocks + pBlocks.Count + 1, lBlock)
            End If
        End If

        ' In debug mode, an error while aligning reaches the caller. Otherwise it is only logged,
        ' and the blocks keep their loaded keys, which may include fallback keys with gaps.
        ' SetCoordinates runs in both cases.
        If RDCommon.DebugMode Then
            BlockSequenceAlign()
        Else
            Try
                BlockSequenceAlign()
            Catch ex As Exception
                Log.Trace.Exception(ex, "Error in aligning positions of report sections")
            End Try
        End If

        SetCoordinates()
    End Sub 'Deserialize
#End Region 'Deserialize

#Region "GenerateRIXML"

    ''' <summary>
    ''' Generate RI XML V2.0
    ''' </summary>
    ''' <value>XML document V2.0</value>
    Public ReadOnly Property GenerateRIXML_V2_0() As XmlDocument
        Get
            Return GenerateRIXML(RDReportCommon.RIVersion.V2_0)
        End Get
    End Property

    ''' <summary>
    ''' Generate RI XML V1.0
    ''' </summary>
    ''' <value>XML document V1.0</value>
    Public ReadOnly Property GenerateRIXML_V1_0() As XmlDocument
        Get
            Return GenerateRIXML(RDReportCommon.RIVersion.V1_0)
        End Get
    End Property

    ''' <summary>
    ''' Generate RI XML V1.0 or V2.0
    ''' </summary>
    Default Public ReadOnly Property GenerateRIXML(ByVal lReportXMLVersion As RDReportCommon.RIVersion) As XmlDocument
        Get
            ' Each call replaces the shared RDReportCommon.RIXMLDocument with a new document and
            ' returns it, and all block Append_XML calls below run while the new document is the
            ' shared one. Because this is the Default property, indexing a report with a version
            ' calls it.
            RDReportCommon.RIXMLDocument = New XmlDocument

            With RDReportCommon.RIXMLDocument
                ' XML header
                Dim lDeclarationNode As XmlDeclaration = .CreateXmlDeclaration("1.0", Nothing, Nothing)
                lDeclarationNode.Encoding = "UTF-8"
                lDeclarationNode.Standalone = "no"
                .AppendChild(lDeclarationNode)
                ' The generator comment carries the assembly version and is left out in unit-test
                ' mode, so test output does not depend on that version.
                If Not Log.Trace.UnitTestsMode Then
                    .AppendChild(.CreateComment("Report Item XML generated by SAP BEx Report Designer " & RDCommon.RDAssemblyVersion))
                End If

                'page setup
                Dim lReportNode As XmlElement = .CreateElement("report")
                lReportNode.SetAttribute("xmlns", "http://xml.sap.com/2005/01/bi/rd")
                lReportNode.SetAttribute("xmlns:bi", "http://xml.sap.com/2005/01/bi/wad/bisp")
                ' V1.0 always writes "1.0", while V2.0 takes the version string from the
                ' controller based on the features used. Any other value goes to Log.Trace.Fail
                ' and sets no version attribute here.
                Select Case lReportXMLVersion
                    Case RDReportCommon.RIVersion.V1_0
                        lReportNode.SetAttribute("version", "1.0")
                    Case RDReportCommon.RIVersion.V2_0
                        'determine proper version based on the features used
                        lReportNode.SetAttribute("version", pController.Determine_RI_Version())
                    Case Else
                        Log.Trace.Fail("Unhandled RI XML Version", "")
                End Select

                Select Case lReportXMLVersion
                    Case RDReportCommon.RIVersion.V1_0
                        'size of entire report
                        If Height > 0 Then lReportNode.SetAttribute("pageheight", Height)
                        If Width > 0 Then lReportNode.SetAttribute("pagewidth", Width)

                    ' V2.0 writes a defaultpage element holding the custom size in pixels, a fixed
                    ' resolution of 96 pixels per inch for reading those pixels, and the four
                    ' margins. Left and right map to marginlead and margintrail.
                    Case RDReportCommon.RIVersion.V2_0
                        Dim lDefaultPage, lSize, lMargin As XmlElement
                        Dim lProperty As XmlElement
                        'Custom page size
                        lDefaultPage = .CreateElement("defaultpage")
                        lReportNode.AppendChild(lDefaultPage)
                        lSize = .CreateElement("size")
                        lDefaultPage.AppendChild(lSize)
                        lProperty = .CreateElement("custom")
                        lSize.AppendChild(lProperty)
                        lProperty.SetAttribute("width", Width)
                        lProperty.SetAttribute("height", Height)
                        lProperty = .CreateElement("resolution")
                        lDefaultPage.AppendChild(lProperty)
                        '96 pixel/inch
                        lProperty.SetAttribute("pixelsperinch", "96")
                        'Margins
                        lMargin = .CreateElement("margintop")
                        lDefaultPage.AppendChild(lMargin)
                        lMargin.SetAttribute("value", PageSetup.MarginTop)
                        lMargin = .CreateElement("marginbottom")
                        lDefaultPage.AppendChild(lMargin)
                        lMargin.SetAttribute("value", PageSetup.MarginBottom)
                        lMargin = .CreateElement("marginlead")
                        lDefaultPage.AppendChild(lMargin)
                        lMargin.SetAttribute("value", PageSetup.MarginLeft)
                        lMargin = .CreateElement("margintrail")
                        lDefaultPage.AppendChild(lMargin)
                        lMargin.SetAttribute("value", PageSetup.MarginRight)
                    Case Else
                        Log.Trace.Fail("Unhandled RI XML Version", "")
                End Select

                Dim lStylesNode, lNode As XmlElement
                'style definitions (only includes theme, not global stylings)
                lStylesNode = .CreateElement("styles")
                lReportNode.AppendChild(lStylesNode)
                ' Only the theme name is recorded, as an XML comment. The styles emitted are the
                ' six default cell and text styles for head, detail and foot from RDReportCommon.
                If RDReportCommon.userSelectedTheme IsNot Nothing Then lStylesNode.AppendChild(.CreateComment("Portal Theme: " & RDReportCommon.userSelectedTheme.Name))
                lNode = .CreateElement("cellstyles")
                lStylesNode.AppendChild(lNode)
                RDReportCommon.DefaultHeadCellStyle.appendXML(lNode, False)
                RDReportCommon.DefaultDetailCellStyle.appendXML(lNode, False)
                RDReportCommon.DefaultFootCellStyle.appendXML(lNode, False)
                lNode = .CreateElement("textstyles")
                lStylesNode.AppendChild(lNode)
                RDReportCommon.DefaultHeadTextStyle.appendXML(lNode, False)
                RDReportCommon.DefaultDetailTextStyle.appendXML(lNode, False)
                RDReportCommon.DefaultFootTextStyle.appendXML(lNode, False)

                '"pageheader" section (as of version 1.1)
                If RDReportCommon.PageHeader IsNot Nothing Then
                    ' The header is produced by the Append_XML of its corresponding block into a
                    ' pageheader element placed before sections. Unlike GetSerializedNode, this
                    ' path does not check GetCorrespondingBlock for Nothing.
                    Dim lPageHeader As XmlElement = .CreateElement("pageheader")
                    RDReportCommon.PageHeader.GetCorrespondingBlock.Append_XML(lReportXMLVersion, lPageHeader)

                    lReportNode.AppendChild(lPageHeader)
                End If

                Dim lSectionsNode As XmlElement = .CreateElement("sections")
                Dim lBlock As RDBlock
                ' Dynamic blocks always produce a section, and static blocks only when their
                ' section Type is empty. HeaderFooter blocks are left to the pageheader and
                ' pagefooter elements, and any other type is only reported to Log.Debug.Fail.
                For Each lBlock In Blocks.Values
                    'static and dynamic blocks
                    Select Case lBlock.BlockType
                        Case "dynamic"

                            lBlock.Append_XML(lReportXMLVersion, lSectionsNode)

                        Case "static"

                            If lBlock.StaticBlockSection.Type = "" Then
                                lBlock.Append_XML(lReportXMLVersion, lSectionsNode)
                            End If

                        Case "HeaderFooter"
                            ' do nothing

                        Case Else
                            Log.Debug.Fail("Case Else", "")

                    End Select
                Next lBlock

                lReportNode.AppendChild(lSectionsNode)

                '"pagefooter" section (as of version 1.1)
                If RDReportCommon.PageFooter IsNot Nothing Then
                    Dim lPageFooter As XmlElement = .CreateElement("pagefooter")
                    RDReportCommon.PageFooter.GetCorrespondingBlock.Append_XML(lReportXMLVersion, lPageFooter)
                    lReportNode.AppendChild(lPageFooter)
                End If

                .AppendChild(lReportNode)
            End With

            Return RDReportCommon.RIXMLDocument
        End Get
    End Property

#End Region 'GenerateRIXML

    ''' <summary>
    ''' Builds a new two-item popup on each call: insert data provider and insert report section.
    ''' Each text comes from GetTextFromBW with its English fallback. Because every call creates new
    ''' BarItems, the Click handlers never pile up on one item.
    ''' </summary>
    Public ReadOnly Property GetContextMenu() As Tools.XPMenus.PopupMenu
        Get
            Dim lPopupMenu As New Tools.XPMenus.PopupMenu
            lPopupMenu.ParentBarItem = New Tools.XPMenus.ParentBarItem("")

            Dim lBarItem As New Tools.XPMenus.BarItem()
            lBarItem.Text = RDCommon.GetTextFromBW("211", "Insert Dataprovider", "", "", "", "")
            lBarItem.ImageList = RDCommon.GlobalImageList
            lBarItem.ImageIndex = 212
            AddHandler lBarItem.Click, AddressOf ContextInsertDataProvider
            lPopupMenu.ParentBarItem.Items.Add(lBarItem)

            lBarItem = New Tools.XPMenus.BarItem()
            lBarItem.Text = RDCommon.GetTextFromBW("088", "Insert Report Section", "", "", "", "")
            lBarItem.ImageList = RDCommon.GlobalImageList
            lBarItem.ImageIndex = 210
            AddHandler lBarItem.Click, AddressOf ContextInsertStaticSection
            lPopupMenu.ParentBarItem.Items.Add(lBarItem)

            Return lPopupMenu
        End Get
    End Property

    ''' <summary>
    ''' Both menu handlers delegate to the shared RDReportCommon.Controller.
    ''' </summary>
    Private Sub ContextInsertDataProvider(ByVal sender As Object, ByVal e As EventArgs)
        RDReportCommon.Controller.InsertSectionWithDataProvider(Nothing)
    End Sub

    Private Sub ContextInsertStaticSection(ByVal sender As Object, ByVal e As EventArgs)
        RDReportCommon.Controller.InsertStaticSection()
    End Sub

#Region "InsertBlocks"
    ''' <summary>
    ''' Events are suppressed while the block is built. The previous flag is restored before one
    ''' ActualDataWithBlocks change is raised, so a caller that had already suppressed events keeps
    ''' them suppressed. With a page footer present, the position is Count, the footer's slot when
    ''' it is last: a header, two sections and a footer give Count 4. Without a footer, Count+1
    ''' appends.
    ''' </summary>
    Public Sub InsertQueryBlock(ByVal iQuery As RDQuery)
        Dim lSuppress As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        Dim lStaticBlock As RDBlock = RDReportCommon.CreateBlockAndGenerateCatalogBWFieldsAndFilterElementsForQuery(iQuery, True)
        Dim lPosition As Integer
        If RDReportCommon.PageFooter IsNot Nothing Then
            lPosition = pBlocks.Count
        Else
            lPosition = pBlocks.Count + 1
        End If
        Blocks.InsertAt(lStaticBlock, lPosition)

        RDCommon.SuppressEvents = lSuppress
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ActualDataWithBlocks, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Uses the same placement and event rules as InsertQueryBlock. The new section has one row
    ''' pattern at position 1 with one empty row, formatted with a clone of the default detail cell
    ''' and text styles. The sender/e signature lets it be wired directly to a Click event.
    ''' </summary>
    Public Sub InsertStaticBlock(ByVal sender As Object, ByVal e As EventArgs)
        Dim lSuppress As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        Dim lRowPattern As New RDRowpattern(Nothing, False)
        Dim lStaticBlock As New RDBlock("static")
        lRowPattern.Name = RDCommon.GetTextFromBW("0xx", "Static Block", "", "", "", "")
        lRowPattern.OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
        lRowPattern.SetPositionInCollection(1)
        lRowPattern.CreateEmptyRow(1)
        lStaticBlock.CreateStaticSection(lRowPattern)

        Dim lPosition As Integer
        If RDReportCommon.PageFooter IsNot Nothing Then
            lPosition = pBlocks.Count
        Else
            lPosition = pBlocks.Count + 1
        End If
        Blocks.InsertAt(lStaticBlock, lPosition)

        RDCommon.SuppressEvents = lSuppress
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ActualDataWithBlocks, Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The header block is inserted at key 1 and the footer block at Count+1, and the new row
    ''' pattern replaces the shared PageHeader or PageFooter. For any other type, only
    ''' Log.Debug.Fail is called and no block is inserted, yet CreateFromHeaderFooter still runs on
    ''' the new block.
    ''' </summary>
    Public Sub InsertHeaderFooter(ByVal iType As RDCommon.eHeaderFooterType)
        Dim lBlock As New RDBlock("static")

        Dim lSuppress As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        Dim lRowPattern As New RDRowpattern(Nothing, True)
        lRowPattern.HeaderFooterType = iType
        lRowPattern.Name = RDCommon.GetTextFromBW("0xx", "Header / Footer", "", "", "", "")
        lRowPattern.OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
        lRowPattern.CreateEmptyRow(1)
        Select Case iType
            Case RDCommon.eHeaderFooterType.PageHeader
                RDReportCommon.PageHeader = lRowPattern
                'insert at the beginning of the list
                pBlocks.InsertAt(lBlock, 1)

            Case RDCommon.eHeaderFooterType.PageFooter
                RDReportCommon.PageFooter = lRowPattern
                'insert at the end of the list
                pBlocks.InsertAt(lBlock, pBlocks.Count + 1)
            Case Else
                Log.Debug.Fail("type: " & CInt(iType), "")
        End Select

        lBlock.CreateFromHeaderFooter(lRowPattern)

        RDCommon.SuppressEvents = lSuppress
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ActualDataWithBlocks, Nothing, Nothing)
    End Sub
#End Region 'InsertBlocks

#Region "DeleteBlocks"
    ''' <summary>
    ''' Children are deleted through the entry stored under the block's PositionInCollection, so
    ''' that key must still point to this block. The block is then removed from the collection and
    ''' from the shared element registry by Guid. This method raises no change event and does not
    ''' renumber the remaining blocks.
    ''' </summary>
    Public Sub DeleteBlock(ByVal iBlock As RDBlock)
        Dim lSuppress As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        'remove references to children in global collections
        RDReportCommon.cRDBlock(Blocks(iBlock.PositionInCollection)).Delete_Children()

        Blocks.Remove(iBlock.PositionInCollection)

        iBlock.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(iBlock.Guid)

        ' The shared PageHeader or PageFooter is cleared only when its corresponding block is the
        ' one being deleted, so deleting another header/footer block leaves them intact.
        Select Case iBlock.BlockType
            Case "HeaderFooter"
                If RDReportCommon.PageHeader IsNot Nothing Then
                    If RDReportCommon.PageHeader.GetCorrespondingBlock Is iBlock Then
                        RDReportCommon.PageHeader = Nothing
                    End If
                End If
                If RDReportCommon.PageFooter IsNot Nothing Then
                    If RDReportCommon.PageFooter.GetCorrespondingBlock Is iBlock Then
                        RDReportCommon.PageFooter = Nothing
                    End If
                End If

            Case "static", "dynamic"
                'no action needed

            Case Else
                Log.Debug.Fail("Case Else", "")

        End Select

        iBlock = Nothing

        RDCommon.SuppressEvents = lSuppress
    End Sub

#End Region 'DeleteBlocks

    ''' <summary>
    ''' Removes the entry at key iFrom and inserts it at iTo. Every element's PositionInCollection
    ''' is then reset to its 1-based place in iteration order: the first entry gets 1, the second 2,
    ''' and so on. Only PositionInCollection is reset here; the keys are whatever Remove and
    ''' InsertAt leave.
    ''' </summary>
    Public Sub MoveBlocks(ByVal iFrom As Integer, ByVal iTo As Integer)
        Dim lBlocks As RDBlocks = Blocks
        Dim lBlock As RDbElement = lBlocks(iFrom)

        'move to new place
        lBlocks.Remove(iFrom)
        lBlocks.InsertAt(lBlock, iTo)

        'correct BlockIDs
        Dim lCnt As Integer = 1
        For Each lEntry As DictionaryEntry In lBlocks
            Dim lElement As RDbElement = lEntry.Value
            lElement.SetPositionInCollection(lCnt)
            lCnt += 1
        Next lEntry
    End Sub

#Region "Events"
    ''' <summary>
    ''' Relays the shared event to this report's listeners, dropping the command object.
    ''' </summary>
    Private Sub ElementChangedHandler(ByVal iRedrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element, ByVal iCommand As RDCommandObject)
        Log.Push(Log.Level.jedi, "Report: Event handler for RDReportCommon.ElementChanged", Nothing)

        'propagate event
        RaiseEvent ElementChanged(iRedrawNeccessary, iElement)
    End Sub

#End Region 'Events
    ''' <summary>
    ''' Every block receives the same starting arguments (1, 1).
    ''' </summary>
    Public Sub SetCoordinates()
        Dim lBlock As RDBlock

        For Each lBlock In Blocks.Values
            lBlock.setCoordinates(1, 1)
        Next lBlock
    End Sub

#Region "UndoRedo"
    ''' <summary>
    ''' Relays the shared undo-stack notification to this report's listeners.
    ''' </summary>
    Public Sub UndoStackChangedHandler()
        RaiseEvent UndoStackChanged()
    End Sub

#End Region 'UndoRedo

#Region "Clear/Remove"
    ''' <summary>
    ''' The shared events hold delegates to this instance, so without this call a discarded report
    ''' stays reachable and keeps relaying events. Calling it twice does no harm, because
    ''' RemoveHandler ignores a delegate that is not attached.
    ''' </summary>
    Public Sub RemoveEventHandlers()
        RemoveHandler RDReportCommon.ElementChanged, AddressOf ElementChangedHandler
        RemoveHandler RDReportCommon.UndoStackChanged, AddressOf UndoStackChangedHandler
    End Sub

    ''' <summary>
    ''' Empties the block collection through SortedList.Clear and detaches the event handlers. The
    ''' shared PageHeader, PageFooter and Report in RDReportCommon are left as they are.
    ''' </summary>
    Public Sub Clear()
        Log.Push(Log.Level.jedi, "Clear Report", Nothing)
        CType(Blocks, SortedList).Clear()


        RemoveEventHandlers()
    End Sub

#End Region 'Clear/Remove

#Region "Repair"
    ''' <summary>
    ''' Rebuilds pBlocks with consecutive keys from 1: the header block first, then every
    ''' non-HeaderFooter block in current key order, then the footer block last. Each block's
    ''' PositionInCollection is set to its new key, and a warning is logged whenever the old value
    ''' differs. HeaderFooter blocks matching neither shared row pattern are not carried over.
    ''' Example: keys 1 (header), 2, 9 and 12 (footer) become 1, 2, 3 and 4.
    ''' </summary>
    Private Sub BlockSequenceAlign()
        Dim lNode As DictionaryEntry
        Dim lBlocksNew As New RDBlocks
        Dim lDataBlock As RDBlock

        If RDReportCommon.PageHeader IsNot Nothing Then
            ' Only the first HeaderFooter block in key order is examined. It is placed at 1 only
            ' when the Guid of its first row pattern equals the shared page header's.
            For Each lNode In pBlocks
                lDataBlock = RDReportCommon.cRDBlock(lNode.Value)
                If lDataBlock.BlockType = "HeaderFooter" Then
                    If RDReportCommon.cRDRowPattern(lDataBlock.StaticBlockSection.RowPatterns.Item(1)).Guid = RDReportCommon.PageHeader.Guid Then
                        lDataBlock.SetPositionInCollection(1)
                        lBlocksNew.Add(lDataBlock.PositionInCollection, lDataBlock)
                    End If
                    Exit For
                End If
            Next lNode
        End If

        For Each lNode In pBlocks
            lDataBlock = RDReportCommon.cRDBlock(lNode.Value)
            If Not lDataBlock.BlockType = "HeaderFooter" Then
                If lBlocksNew.Count + 1 <> lDataBlock.PositionInCollection Then
                    Log.Push(Log.Level.warning, "RDReport.BlockSequenceAlign: mismatch in order of sections: " & lBlocksNew.Count + 1, Nothing)
                End If

                lDataBlock.SetPositionInCollection(lBlocksNew.Count + 1)
                lBlocksNew.Add(lDataBlock.PositionInCollection, lDataBlock)
            End If
        Next lNode

        ' The footer search continues past HeaderFooter blocks that do not match. A severe message
        ' is logged when the footer's new number differs from the old block count, as happens when
        ' a block was not carried over.
        If RDReportCommon.PageFooter IsNot Nothing Then
            For Each lNode In pBlocks
                lDataBlock = RDReportCommon.cRDBlock(lNode.Value)
                If lDataBlock.BlockType = "HeaderFooter" Then
                    If RDReportCommon.cRDRowPattern(lDataBlock.StaticBlockSection.RowPatterns.Item(1)).Guid = RDReportCommon.PageFooter.Guid Then
                        If lBlocksNew.Count + 1 > pBlocks.Count Then
                            Log.Push(Log.Level.severe, "RDReport.BlockSequenceAlign: mismatch in no. of sections: " & lBlocksNew.Count + 1, Nothing)
                        ElseIf lBlocksNew.Count + 1 < Blocks.Count Then
                            Log.Push(Log.Level.severe, "RDReport.BlockSequenceAlign: mismatch in no. of sections: " & lBlocksNew.Count + 1, Nothing)
                        End If
                        lDataBlock.SetPositionInCollection(lBlocksNew.Count + 1)
                        lBlocksNew.Add(lDataBlock.PositionInCollection, lDataBlock)
                        Exit For
                    End If
                End If
            Next lNode
        End If

        ' The old collection is cleared before the reference is replaced, so any other holder of
        ' that RDBlocks object sees it empty.
        CType(pBlocks, SortedList).Clear()
        pBlocks = lBlocksNew
    End Sub

    ''' <summary>
    ''' Checks each rule row pattern of the block that is not a conditional sum. A rule stays as it
    ''' is if a DimensionY catalog field of the block's query still carries its structure member.
    ''' Otherwise its cells are searched for a BW field whose member is still in the rows structure,
    ''' and the rule adopts that member and uses its text as the rule name. The first match wins. An
    ''' unrepaired rule is only logged, and a Nothing block returns at once.
    ''' </summary>
    Public Sub RepairCondRowpatterns(ByVal iBlock As RDBlock)
        Dim lRule As RDRowpattern
        Dim lRuleMember As RDMember
        Dim lCell As RDCell
        Dim lField As RDCellComponent
        Dim lMember As RDMember
        Dim lCondMemberIsValid As Boolean
        Dim lRuleWasRepaired As Boolean 'for the rule being repaired at the moment

        If iBlock Is Nothing Then Exit Sub

        'get all non-subordinate condrowpatterns and check whether the BW field which the condition is based on is still contained in the dataprovider (e.g. the condition is still available)
        For Each lRule In iBlock.RowPatterns.Values
            If lRule.IsRule AndAlso Not lRule.IsConditionalSum Then
                lCondMemberIsValid = False
                lRuleMember = lRule.StructMember
                Log.Debug.Assert(lRuleMember IsNot Nothing, "Rule Member is nothing", "")
                For Each lField In iBlock.Query.CatalogBWFields.Values
                    If lField.CellContext.Type = RDResultSetContext.ResultSetType.DimensionY Then
                        If lField.CellContext.MemberX.Member = lRuleMember.Member Then
                            lCondMemberIsValid = True
                            Exit For
                        End If
                    End If
                Next lField

                'if no field with the rulemember was found in the dataprovider, check whether there
                'is another BW field of the reporting object used for this rowpattern and apply this
                'field to the rowpattern.
                If Not lCondMemberIsValid Then
                    If lRule.Cell_Coll IsNot Nothing Then
                        For Each lCell In lRule.Cell_Coll.Values
                            lRuleWasRepaired = False
                            'find the new rule-memberdisplayvalue, first: get BWFields in this cell
                            For Each lField In lCell.Components.Values
                                ' A field qualifies only if it is a BW field from the query of the
                                ' rule's own block and has the same row InfoObject as the rule.
                                If lField.Type = RDCellComponent.eComponentType.BWField AndAlso (lField.CellContext.QueryID = lRule.GetCorrespondingBlock.Query.QueryID And _
                                   lField.CellContext.RowDimension.InfoObject = lRule.RowDimension.InfoObject) Then
                                    'second: is one of the BWFields of the current RPT ..Dimension in the dataprovider
                                    For Each lMember In iBlock.Query.RowsStructureDimension.Members.Values
                                        ' A field without a MemberX is only logged here; it stays
                                        ' in the cell.
                                        If lField.CellContext.MemberX IsNot Nothing Then
                                            If lMember.Member = lField.CellContext.MemberX.Member Then
                                                lRule.StructMember = lField.CellContext.MemberX
                                                Log.Debug.Assert(lRule.StructMember IsNot Nothing, "RepairCondRowPatterns: New Rule Member is Nothing", "")
                                                lRule.Name = lRule.StructMember.Text
                                                lRuleWasRepaired = True
                                                Log.Push(Log.Level.jedi, "repaired cond. formatting rowpattern: " & lRule.GetCoordinates.ToString & ". New Struct. Member: " & lRule.StructMember.Member, Nothing)
                                                Exit For
                                            End If
                                        Else
                                            Log.Push(Log.Level.major, "Remove invalid field: " & lField.DisplayString, Nothing)
                                        End If
                                    Next lMember
                                End If
                                If lRuleWasRepaired Then
                                    Exit For
                                End If
                            Next lField
                            If lRuleWasRepaired Then
                                Exit For
                            End If
                        Next lCell

                    Else
                        Log.Debug.StopHere("No information provided")
                    End If

                    If Not lRuleWasRepaired Then
                        Log.Push(Log.Level.warning, "Query was changed --> Rule could not be repaired. At Position: " & lRule.PositionInCollection.ToString, Nothing)
                    End If
                End If
            End If
        Next lRule
    End Sub

    ''' <summary>
    ''' Marks fields rather than removing them. Each BW field that belongs to iQuery becomes valid
    ''' when ContainsBWField finds it and invalid otherwise. Fields of other queries are untouched,
    ''' and a Nothing query changes nothing.
    ''' </summary>
    Public Sub DeleteFieldsRemovedFromDP(ByVal iQuery As RDQuery)
        Dim lBlock As RDBlock
        Dim lField As RDCellComponent

        If iQuery Is Nothing Then Exit Sub

        For Each lBlock In Blocks.Values

            For Each lField In lBlock.GetBWFields.Values
                If lField.CellContext.QueryID = iQuery.QueryID Then
                    'is the field still existing in the query
                    If iQuery.ContainsBWField(lField) Is Nothing Then
                        lField.isValid = False
                    Else
                        lField.isValid = True
                    End If
                End If
            Next lField

        Next lBlock

    End Sub

#End Region 'Repair

End Class 'RDReport
