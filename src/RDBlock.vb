' Represents one section of a report layout as an element of the report tree: a dynamic section
' driven by a query, a static section, or a page header or footer. Dynamic blocks keep their
' content as RDGroup objects in pContent. Static and header/footer blocks hand rows, children,
' coordinates, XML and deletion to a single RDSection built around one row pattern. A block is
' filled by one of the Create methods or by Deserialize, and setCoordinates then builds its tree
' node. Rows from GetRows feed borders, columns, width, field searches, paste ranges and fitting
' to the page. Formatting either lives in the block's own format or is pushed to and gathered from
' every child element, depending on the global merged-formatting switch.
Imports System.Xml
Imports System.Collections.Generic
Imports Syncfusion.Windows.Forms.Tools
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.common.Ruler
Imports com.sap.bi.et.common

''' <summary>
''' spans up several rows. 
''' are composed of Groups 
''' are composed of RowPatterns ( NOT ANY MORE)
''' </summary>
''' <remarks></remarks>
Public Class RDBlock : Inherits RDbElement
    ''' <summary>
    ''' Holds the block kind that every Select in this class branches on: "dynamic", "static" or
    ''' "HeaderFooter". The constructor default is an empty string, which reaches the Case Else
    ''' debug failures until a Create method or Deserialize sets a real kind.
    ''' </summary>
    Private pBlocktype As String 'dynamic or static
    ''' <summary>
    ''' Row patterns keyed by their Guid, filled through addRowPattern; the format, component and
    ''' merge queries iterate it when it is not Nothing.
    ''' </summary>
    Private pRowpatterns As RDRowpatterns
    ''' <summary>
    ''' Groups keyed by their Guid, used for lookup by level; addGroup keeps it in step with
    ''' pContent, so the same group objects sit in both collections.
    ''' </summary>
    Private pGroups As RDGroups
    ''' <summary>
    ''' The same groups keyed by their 1-based insertion position; for dynamic blocks this is the
    ''' child collection, the row source and the serialized content.
    ''' </summary>
    Private pContent As RDGroups
    ''' <summary>
    ''' Only set for static and header/footer blocks, which delegate rows, children, coordinates and
    ''' XML to it; Delete_Children sets it back to Nothing for those kinds.
    ''' </summary>
    Private pSection As RDSection   'added in Version 1.4  when only Header and Footers are converted into block objects
    ''' <summary>
    ''' Identifier resolved through the global query collection by the Query property on every
    ''' access, so the block follows whatever query object is currently registered under this ID.
    ''' </summary>
    Private pQueryID As Integer

    Public Sub New(Optional ByVal iBlocktype As String = "")

        ' The base constructor runs first; the collections are then created empty so the loops in
        ' the format and status properties always find a collection, even before any Create method
        ' runs.
        MyBase.New()
        pRowpatterns = New RDRowpatterns
        pGroups = New RDGroups
        pContent = New RDGroups
        pBlocktype = iBlocktype
        ' The block starts with its own copy of the default detail cell and text style, so later
        ' format changes on it stay separate from the shared defaults.
        OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone



    End Sub

    ''' <summary>
    ''' creates a new RDblock by a single rowpattern (used for the static blocks)
    ''' </summary>
    ''' <param name="iRowPattern"></param>
    ''' <remarks></remarks>
    Public Sub CreateStaticSection(ByVal iRowPattern As RDRowpattern)
        ' Builds a static block around one row pattern by wrapping it in a new RDSection that this
        ' block owns.
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: create Static Block", Nothing)
        ' The current event suppression state is saved and restored at the end, so a caller that
        ' had already suppressed events keeps that state after this call.
        Dim s As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        pSection = New RDSection(Me)
        ' A name already set by the caller is kept; only an empty or missing name gets the
        ' localized default text.
        If String.IsNullOrEmpty(Name) Then Name = RDCommon.GetTextFromBW("254", "Report Section", "", "", "", "")
        pBlocktype = "static"
        pSection.Type = ""
        pSection.Name = Name

        ' Inserting at Count + 1 places the pattern after any patterns already in the section; for
        ' a fresh section with 0 patterns it lands at position 1.
        pSection.RowPatterns.InsertAt(iRowPattern, pSection.RowPatterns.Count + 1)
        pSection.OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
        ' The pattern is reparented to the section rather than to the block, so the pattern's own
        ' parent walks go through the section.
        iRowPattern.Parent = pSection

        RDCommon.SuppressEvents = s
        Log.Push(Log.Level.TraceFlow, "Static Block created", Nothing)

    End Sub


    ''' <summary>
    ''' <Member name="CreateFromQuery">
    ''' <summary>
    ''' Creates the content of a Block of a query
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' </Member>
    ''' </summary>
    ''' <param name="iQuery"></param>
    ''' <remarks></remarks>
    Public Sub CreateFromQuery(ByVal iQuery As RDQuery)
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: createfromQuery start", Nothing)
        ' A missing query is only tolerated for dynamic blocks: a new query is built and
        ' registered; if it is not valid for formatting the method returns early and the block
        ' stays without content and without a query ID.
        If iQuery Is Nothing AndAlso BlockType = "dynamic" Then
            ' This block is created from the sheet class ...
            iQuery = New RDQuery("", "", False)
            If Not iQuery.IsQueryValidForFormatting Then
                Return
            End If
            RDReportCommon.addToQueryCollection(iQuery)
        End If

        ' A query passed in must already be registered in the global query collection, because
        ' Name is read back through the Query property, which looks the ID up there.
        pQueryID = iQuery.QueryID
        ' The data provider label is the query name with a "DP_" prefix; a query named Sales gets
        ' "DP_Sales".
        iQuery.DataProvider = "DP_" + iQuery.QueryName
        ' The group hierarchy is built only after the query ID is stored, since the new group
        ' works against the block's query.
        CreateFromQueryView()
        Name = Query.QueryName
        ' A query without a name would leave Name as Nothing, so it is replaced by an empty string
        ' before it becomes the tree node text.
        If Name Is Nothing Then Name = ""
        pTreeNode.Text = Name
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: createfromquery end", Nothing)
    End Sub
    ''' <summary>
    ''' creates a rdblock based on a rowpattern of a header or footer
    ''' </summary>
    ''' <param name="iRowPattern"></param>
    ''' <remarks></remarks>
    Public Sub CreateFromHeaderFooter(ByVal iRowPattern As RDRowpattern)
        ' Turns the row pattern of a page header or footer into a block whose section type records
        ' which of the two it is.
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: createfromHeaderFooter start", Nothing)
        Dim s As Boolean = RDCommon.SuppressEvents
        ' Events stay suppressed while the section is built and the pattern is moved, then the
        ' earlier state is restored.
        RDCommon.SuppressEvents = True

        pSection = New RDSection(Me)
        ' Only page header and page footer patterns are handled; any other type raises a debug
        ' failure and leaves the block kind and section type unchanged, while the format and
        ' pattern are still attached.
        Select Case iRowPattern.HeaderFooterType
            Case RDCommon.eHeaderFooterType.PageHeader
                Name = RDCommon.GetTextFromBW("056", "Page Header", "", "", "", "")
                pBlocktype = "HeaderFooter"
                pSection.Type = "PageHeader"
            Case RDCommon.eHeaderFooterType.PageFooter
                Name = RDCommon.GetTextFromBW("057", "Page Footer", "", "", "", "")
                pBlocktype = "HeaderFooter"
                pSection.Type = "PageFooter"
            Case Else
                Log.Debug.Fail("other type", "")
        End Select
        pSection.OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
        ' As in CreateStaticSection, Count + 1 appends the pattern and the pattern is then
        ' parented to the section.
        pSection.RowPatterns.InsertAt(iRowPattern, pSection.RowPatterns.Count + 1)
        iRowPattern.Parent = pSection
        RDCommon.SuppressEvents = s

        Log.Push(Log.Level.TraceFlow, "RDBLOCK: CreateFromHeaderFooter End", Nothing)
    End Sub

    ''' <summary>
    ''' <Member name="CreateFromQuery">
    ''' <summary>
    ''' Creates the content of a Block basing on a query view
    ''' based on an inverse view on the cell components
    ''' </summary>
    ''' <returns>array of cell components which needs to be created in the GetChildCollection of the block class</returns>
    ''' <remarks></remarks>
    ''' </Member>
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateFromQueryView()
        ' Builds the single top-level group of a dynamic block; according to the comment in
        ' Deserialize, the first group takes care of everything beneath it.
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: createFromQueryView Start", Nothing)
        Dim lGroup As RDGroup

        'create group element
        lGroup = New RDGroup(Me)


        ' The parent is set before CreateFromQuery so that the group can reach the block while it
        ' builds its content.
        lGroup.Parent = Me
        lGroup.CreateFromQuery(0, Nothing, False)
        ' The group is added only after it has built itself, so its position and Guid entries in
        ' pContent and pGroups refer to a finished group.
        addGroup(lGroup)
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: createFromQueryView End", Nothing)

    End Sub

    Public Sub addRowPattern(ByVal iRowPattern As RDRowpattern)
        ' The Guid serves as the key, so adding a pattern whose Guid is already present depends on
        ' how RDRowpatterns.Add handles duplicate keys.
        pRowpatterns.Add(iRowPattern.Guid, iRowPattern)
    End Sub

    ''' <summary>
    ''' Keeps pContent and pGroups in step and tells the group its 1-based position in pContent.
    ''' </summary>
    Private Sub addGroup(ByVal iGroup As RDGroup)
        ' The key is the next 1-based position: the first group gets key 1 and position 1, a
        ' second one key 2 and position 2. setCoordinates and the child collection rely on key 1
        ' being the first group.
        pContent.Add(pContent.Count + 1, iGroup)
        iGroup.SetPositionInCollection(pContent.Count)
        pGroups.Add(iGroup.Guid, iGroup)
    End Sub


#Region "pseudo format interface"

    ''' <summary>
    ''' Returns the block's effective format. In merged mode it is the block's own format. Otherwise
    ''' a copy of the visible format is combined with the formats of every row pattern, group,
    ''' content group and section, in that order.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get


            Dim lFormat As RDFormat = Nothing

            If RDReportCommon.UseMergedFormating Then
                ' In merged mode the own format is made complete before it is handed out.
                InitializeFormatIfNotYetDone()
                lFormat = OwnFormat
            Else
                lFormat = VisibleFormat.Clone
            End If
            'in the global format of a block no guids are carried over
            'makes format compare much easier
            lFormat.ClearGuids()
            Dim lRowPattern As RDRowpattern
            Dim lGroup As RDGroup
            Dim lContent As RDGroup

            ' Only outside merged mode does the block act as a summary of its children; in merged
            ' mode the own format already stands for the whole block.
            If Not RDReportCommon.UseMergedFormating Then
                If Not pRowpatterns Is Nothing Then

                    For Each lRowPattern In pRowpatterns.Values
                        lFormat.AddFormat(lRowPattern.Format)
                    Next
                End If
                If Not pGroups Is Nothing Then

                    ' The same group objects appear in both pGroups and pContent, so each of their
                    ' formats is added twice here.
                    For Each lGroup In pGroups.Values
                        lFormat.AddFormat(lGroup.Format)
                    Next
                End If
                If Not pContent Is Nothing Then


                    For Each lContent In pContent.Values
                        lFormat.AddFormat(lContent.Format)
                    Next
                End If
                If Not pSection Is Nothing Then
                    lFormat.AddFormat(pSection.Format)
                End If
            End If

            Return lFormat
        End Get
        Set(ByVal Value As RDFormat)
            ' In merged mode the value is stored on the block; an empty or missing value clears
            ' the own format, and anything else is stored as a clone so later changes to the
            ' caller's object do not leak in.
            If RDReportCommon.UseMergedFormating Then
                If Value Is Nothing OrElse Value.IsEmpty Then
                    OwnFormat = Nothing
                Else
                    OwnFormat = Value.Clone
                End If
            Else
                ' Outside merged mode the block keeps no format of its own; the value is pushed
                ' down to every row pattern, group, content group and the section.
                Dim lRowPattern As RDRowpattern
                Dim lGroup As RDGroup
                Dim lContent As RDGroup
                If Not pRowpatterns Is Nothing Then
                    For Each lRowPattern In pRowpatterns.Values
                        lRowPattern.Format = Value
                    Next
                End If
                If Not pGroups Is Nothing Then
                    For Each lGroup In pGroups.Values
                        lGroup.Format = Value
                    Next
                End If
                If Not pContent Is Nothing Then
                    For Each lContent In pContent.Values
                        lContent.Format = Value
                    Next
                End If

                If Not pSection Is Nothing Then
                    pSection.Format = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like the Format getter, but starts from the toolbar format and gathers each child's
    ''' toolbar format, which the formatting commands read.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lFormat As RDFormat = Nothing
            If RDReportCommon.UseMergedFormating Then
                InitializeFormatIfNotYetDone()
                lFormat = OwnFormat
            Else
                lFormat = ToolbarFormat(True).Clone
            End If
            'in the global format of a block no guids are carried over
            'makes format compare much easier
            lFormat.ClearGuids()
            Dim lRowPattern As RDRowpattern
            Dim lGroup As RDGroup
            Dim lContent As RDGroup

            If Not RDReportCommon.UseMergedFormating Then
                If Not pRowpatterns Is Nothing Then
                    For Each lRowPattern In pRowpatterns.Values
                        lFormat.AddFormat(lRowPattern.FormatForToolbarCommands)
                    Next
                End If
                If Not pGroups Is Nothing Then
                    For Each lGroup In pGroups.Values
                        lFormat.AddFormat(lGroup.FormatForToolbarCommands)
                    Next
                End If
                If Not pContent Is Nothing Then
                    For Each lContent In pContent.Values
                        lFormat.AddFormat(lContent.FormatForToolbarCommands)
                    Next
                End If
                If Not pSection Is Nothing Then
                    lFormat.AddFormat(pSection.FormatForToolbarCommands)
                End If
            End If
            Return lFormat
        End Get
    End Property

    ''' <summary>
    ''' Sets a border on the outer edge of the block's rows. Rows and cells are addressed 1-based:
    ''' Top styles every cell of row 1, Bottom every cell of the last row, Left the first cell of
    ''' each row, Right the last cell of each row.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                           ByVal lStyle As RDCellStyle.eBorderStyle, _
                                           ByVal lWidth As Integer, _
                                           ByVal lColor As Drawing.Color, _
                                           ByVal lPadding As Integer, _
                                           Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                                           Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                                           Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                                           Optional ByVal lUserDefinedPadding As Boolean = True)
        Dim eRows As RDRows
        ' The rows are read once and reused for all cases; for static and header/footer blocks
        ' they come from the section.
        eRows = Me.GetRows

        Dim lCell As RDCell
        Dim lRDCell As RDCell
        Dim eRow As RDRow
        Dim lrdrow As RDRow
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                For Each lCell In (RDReportCommon.cRDRow(eRows(1))).getCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, _
                                                        lStyle, _
                                                        lWidth, _
                                                        lColor, _
                                                        lPadding, _
                                                        lUserDefinedBorderStyle, _
                                                        lUserDefinedBorderWidth, _
                                                        lUserDefinedBorderColor, _
                                                        lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Bottom
                ' The last row is found through the row count; a block with 3 rows takes row 3.
                For Each lCell In (RDReportCommon.cRDRow(eRows(eRows.Count))).getCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, _
                                                        lStyle, _
                                                        lWidth, _
                                                        lColor, _
                                                        lPadding, _
                                                        lUserDefinedBorderStyle, _
                                                        lUserDefinedBorderWidth, _
                                                        lUserDefinedBorderColor, _
                                                        lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Left
                For Each eRow In eRows.Values
                    lRDCell = RDReportCommon.cRDCell((eRow.getCells.Item(1)))
                    lRDCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, _
                                                        lStyle, _
                                                        lWidth, _
                                                        lColor, _
                                                        lPadding, _
                                                        lUserDefinedBorderStyle, _
                                                        lUserDefinedBorderWidth, _
                                                        lUserDefinedBorderColor, _
                                                        lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Right
                For Each lrdrow In eRows.Values
                    ' The last cell of each row is chosen by that row's own cell count, so rows
                    ' with different cell counts each get their own rightmost cell.
                    lCell = RDReportCommon.cRDCell((lrdrow.getCells.Item(lrdrow.getCells.Count)))
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, _
                                                        lStyle, _
                                                        lWidth, _
                                                        lColor, _
                                                        lPadding, _
                                                        lUserDefinedBorderStyle, _
                                                        lUserDefinedBorderWidth, _
                                                        lUserDefinedBorderColor, _
                                                        lUserDefinedPadding)

                Next

            ' None and All both set all four sides by calling this method once per side. In a 3 by
            ' 4 block that styles 4 + 4 + 3 + 3 cell edges, so each corner cell gets two borders.
            Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, _
                                  lStyle, _
                                   lWidth, _
                                   lColor, _
                                   lPadding, _
                                   lUserDefinedBorderStyle, _
                                   lUserDefinedBorderWidth, _
                                   lUserDefinedBorderColor, _
                                   lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, _
                                  lStyle, _
                                   lWidth, _
                                   lColor, _
                                   lPadding, _
                                   lUserDefinedBorderStyle, _
                                   lUserDefinedBorderWidth, _
                                   lUserDefinedBorderColor, _
                                   lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, _
                                  lStyle, _
                                   lWidth, _
                                   lColor, _
                                   lPadding, _
                                   lUserDefinedBorderStyle, _
                                   lUserDefinedBorderWidth, _
                                   lUserDefinedBorderColor, _
                                   lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, _
                                  lStyle, _
                                   lWidth, _
                                   lColor, _
                                   lPadding, _
                                   lUserDefinedBorderStyle, _
                                   lUserDefinedBorderWidth, _
                                   lUserDefinedBorderColor, _
                                   lUserDefinedPadding)
            Case Else
                ' Any other orientation only raises a trace failure and changes nothing.
                Log.Trace.Fail("NI", "")

        End Select
    End Sub


    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                              ByVal lStyle As RDCellStyle.eBorderStyle, _
                                              ByVal lWidth As Integer, _
                                              ByVal lColor As Drawing.Color, _
                                              ByVal lPadding As Integer, _
                                              Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                                              Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                                              Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                                              Optional ByVal lUserDefinedPadding As Boolean = True)
        ' Delegates to each row in turn; every row receives the Right orientation together with
        ' the given style, width, color and padding.
        Dim eRows As RDRows
        eRows = Me.GetRows
        Dim eRow As RDRow
        For Each eRow In eRows.Values
            eRow.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Right, _
                                      lStyle, _
                             lWidth, _
                              lColor, _
                             lPadding, _
                                lUserDefinedBorderStyle, _
                                lUserDefinedBorderWidth, _
                                lUserDefinedBorderColor, _
                                lUserDefinedPadding)
        Next

    End Sub

    ''' <summary>
    ''' Makes sure the own format exists and has both a cell and a text style; it runs at the end of
    ''' both deserialization paths.
    ''' </summary>
    Private Sub AssureFormatIsCreated()

        ' A missing format raises a debug failure and is rebuilt from clones of the default detail
        ' styles, which are registered in the global format collection before use.
        If OwnFormat Is Nothing Then
            Log.Debug.Fail("Probably incorrect report XML", "")
            Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
            Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
            RDReportCommon.RDFormats.AddFormat(lCellstyle)
            RDReportCommon.RDFormats.AddFormat(lTextStyle)
            OwnFormat = New RDFormat(lCellstyle, lTextStyle)
        End If
        ' Each missing half is filled on its own, so a format that kept its text style but lost
        ' its cell style keeps that text style.
        If Not OwnFormat.HasCellStyle Then
            Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
            RDReportCommon.RDFormats.AddFormat(lCellstyle)
            OwnFormat.CellStyle = lCellstyle
        End If
        If Not OwnFormat.HasTextStyle Then
            Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
            RDReportCommon.RDFormats.AddFormat(lTextStyle)
            OwnFormat.TextStyle = lTextStyle
        End If
    End Sub

#End Region

#Region "status properties"


    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            ' Returning False while CanBorder returns True allows borders on a block but no plain
            ' format command on it.
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasHorizontalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property HasVerticalInternalBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' True when any row pattern, group, content group or the section reports components. OrElse
    ''' stops asking further children once one of them has answered True.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            Dim lHasComponents As Boolean

            Dim lRowpattern As RDRowpattern
            Dim lGroup As RDGroup
            Dim lContent As RDGroup
            If Not pRowpatterns Is Nothing Then
                For Each lRowpattern In pRowpatterns.Values
                    lHasComponents = lHasComponents OrElse lRowpattern.HasComponents
                Next
            End If
            If Not pGroups Is Nothing Then
                For Each lGroup In pGroups.Values
                    lHasComponents = lHasComponents OrElse lGroup.HasComponents
                Next
            End If
            If Not pContent Is Nothing Then
                For Each lContent In pContent.Values
                    lHasComponents = lHasComponents OrElse lContent.HasComponents
                Next
            End If
            If Not pSection Is Nothing Then
                lHasComponents = lHasComponents OrElse pSection.HasComponents
            End If

            Return lHasComponents

        End Get
    End Property

    ''' <summary>
    ''' Same pattern as HasComponents: the first child reporting merged cells makes the result True
    ''' and the remaining children are not asked.
    ''' </summary>
    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim lHasMergedCells As Boolean

            Dim lRowpattern As RDRowpattern
            Dim lGroup As RDGroup
            Dim lContent As RDGroup

            If Not pRowpatterns Is Nothing Then
                For Each lRowpattern In pRowpatterns.Values
                    lHasMergedCells = lHasMergedCells OrElse lRowpattern.HasMergedCells
                Next
            End If
            If Not pGroups Is Nothing Then
                For Each lGroup In pGroups.Values
                    lHasMergedCells = lHasMergedCells OrElse lGroup.HasMergedCells
                Next
            End If
            If Not pContent Is Nothing Then
                For Each lContent In pContent.Values
                    lHasMergedCells = lHasMergedCells OrElse lContent.HasMergedCells
                Next
            End If
            If Not pSection Is Nothing Then
                lHasMergedCells = lHasMergedCells OrElse pSection.HasMergedCells
            End If
            Return lHasMergedCells

        End Get
    End Property

    ''' <summary>
    ''' A block never accepts a paste through this property; pastes into a block go through PasteAt.
    ''' </summary>
    Public Overrides ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
        Get
            Return False
        End Get
    End Property

#End Region

    Public ReadOnly Property DataProvider() As String
        Get
            ' Reads through the Query property, so the block needs a registered query for this to
            ' return a value.
            Return Query.DataProvider
        End Get
    End Property

    Public ReadOnly Property Query() As RDQuery
        Get
            ' Looked up on every access, so changing pQueryID through SetQueryID immediately
            ' changes which query the block uses.
            Return RDReportCommon.getFromQueryCollection(pQueryID)
        End Get
    End Property


    ''' <summary>
    ''' <Member name="GetBWFields">
    ''' <summary>
    ''' Trys to find all BW Objects in the block and puts them into a RDElements object. 
    ''' If it cannot identify possible method it raises an Assert. 
    ''' If that is necessary Assert is removed
    ''' </summary>
    ''' <value></value>
    ''' <returns>collection of all BW components</returns>
    ''' <remarks></remarks>
    ''' </Member>
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetBWFields() As RDCellComponents
        Get
            ' Collects the cell components of type BWField from every cell of every row; any
            ' exception is traced and the property returns Nothing instead of a partial
            ' collection.
            Dim lReturn As RDCellComponents

            Dim lNewElements As RDCellComponents

            Dim lRow As RDRow

            Try
                lNewElements = New RDCellComponents()

                For Each lRow In GetRows.Values
                    Dim lCell As RDCell
                    For Each lCell In lRow.getCells.Values
                        Dim lChildCollEntry As DictionaryEntry
                        Dim lNewObj As Object
                        ' Each child entry of a cell is expected to hold a cell component; any
                        ' other value raises a debug failure and is skipped.
                        For Each lChildCollEntry In lCell.GetChildCollection
                            lNewObj = lChildCollEntry.Value
                            If TypeOf (lNewObj) Is RDCellComponent Then
                                Dim lCellcomponent As RDCellComponent
                                lCellcomponent = RDReportCommon.cRDCellComponent(lNewObj)
                                If lCellcomponent.Type = RDCellComponent.eComponentType.BWField Then
                                    lNewElements.Add(lCellcomponent)
                                End If
                            Else
                                Log.Debug.Fail("what a type?", "")
                            End If
                        Next
                    Next
                Next
                lReturn = lNewElements

            Catch lExc As Exception
                Log.Trace.Exception(lExc, Nothing)
                lReturn = Nothing

            End Try
            Return lReturn
        End Get
    End Property


    ''' <summary>
    ''' True when at least one cell component in the block has the given data provider ID. The
    ''' matches are gathered into a collection and only its count is checked; an exception is traced
    ''' and yields False.
    ''' </summary>
    Public ReadOnly Property ContainFieldsFromQuery(ByVal iQueryID As Integer) As Boolean
        Get
            Dim lNewElements As RDCellComponents

            Dim lRow As RDRow

            Try
                lNewElements = New RDCellComponents()

                For Each lRow In GetRows.Values
                    Dim lCell As RDCell
                    For Each lCell In lRow.getCells.Values
                        Dim lChildCollEntry As DictionaryEntry
                        Dim lNewObj As Object
                        For Each lChildCollEntry In lCell.GetChildCollection
                            lNewObj = lChildCollEntry.Value
                            If TypeOf (lNewObj) Is RDCellComponent Then
                                Dim lCellcomponent As RDCellComponent
                                lCellcomponent = RDReportCommon.cRDCellComponent(lNewObj)
                                If lCellcomponent.DataProviderId = iQueryID Then
                                    lNewElements.Add(lCellcomponent)
                                End If
                            Else
                                Log.Debug.Fail("what a type?", "")
                            End If
                        Next
                    Next
                Next
                If lNewElements.Count = 0 Then
                    Return False
                Else
                    Return True
                End If
            Catch lExc As Exception
                Log.Trace.Exception(lExc, Nothing)
                Return False

            End Try
        End Get
    End Property

    Public Sub SetQueryID(ByVal iNewQueryID As Integer)
        ' The assertion only reports an unknown ID; the ID is stored either way.
        Log.Debug.Assert(Not RDReportCommon.getFromQueryCollection(iNewQueryID) Is Nothing, "No information provided", "")

        pQueryID = iNewQueryID

    End Sub

#Region "ruler properties"
    Public Overrides Property Height() As Integer
        Get
            ' The block reports -1 because its height comes from the GUI; the setter only raises a
            ' debug failure.
            Return -1 ' not applicable as set by gui
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    ''' <summary>
    ''' Width is the sum of the cell widths of the first row; cells of 100, 150 and 50 give 300.
    ''' With no first row the result is 0.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            Dim lRow As RDRow

            lRow = RDReportCommon.cRDRow(GetRows(1))
            Log.Push(Log.Level.TraceFlow, "No Rows in Block: " & Me.Name & " " & Me.Guid, Nothing)
            If lRow Is Nothing Then Return 0

            Dim lwidth As Integer
            Dim lCell As RDCell
            For Each lCell In lRow.getCells.Values
                lwidth = lwidth + lCell.Width
            Next
            Return lwidth
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property


#End Region
    ''' <summary>
    ''' The highest position a movable block may take in the report's block list: with a page footer
    ''' present, the last slot is reserved for it, so 5 blocks give a maximum of 4.
    ''' </summary>
    Public Overrides ReadOnly Property Maximum() As Integer
        Get
            If RDReportCommon.PageFooter Is Nothing Then
                Return RDReportCommon.Report.Blocks.Count
            Else : Return RDReportCommon.Report.Blocks.Count - 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' The lowest position: with a page header present, slot 1 belongs to it, so the minimum is 2.
    ''' Five blocks with both header and footer leave positions 2 to 4.
    ''' </summary>
    Public Overrides ReadOnly Property Minimum() As Integer
        Get
            If RDReportCommon.PageHeader Is Nothing Then
                Return 1
            Else : Return 2
            End If
        End Get
    End Property


    Public ReadOnly Property BlockType() As String
        Get
            Return pBlocktype
        End Get
    End Property

    Public Overrides ReadOnly Property GetCorrespondingBlock() As RDBlock
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' After rows or columns were added or removed: lets the coordinates follow (a change notice
    ''' without redraw), then brings the merges of the block's row patterns in line with them. A
    ''' pattern spanning several rows is updated once, and with events suppressed, so a single
    ''' redraw by the caller follows.
    ''' </summary>
    Friend Sub UpdateMergeInformation()
        ' Notifies that the element changed without asking for a redraw, so the coordinates are
        ' recomputed before the merge data is rebuilt.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
        ' Collects the distinct row patterns behind the block's rows; several rows from the same
        ' pattern add it only once.
        Dim lRowPatterns As New RDRowpatterns
        For Each lRow As RDRow In GetRows.Values
            If Not lRowPatterns.ContainsValue(lRow.GetRowPattern) Then lRowPatterns.Add(lRow.GetRowPattern)
        Next
        ' The earlier suppression state is restored after the update, whatever it was.
        Dim lWasSuppressed As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        lRowPatterns.UpdateMergeInformation()
        RDCommon.SuppressEvents = lWasSuppressed
    End Sub

    ''' <summary>
    ''' Dynamic blocks expose their content groups directly; static and header/footer blocks expose
    ''' the section's children, so the tree skips the section level.
    ''' </summary>
    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Select Case BlockType
                Case "dynamic"
                    Return pContent
                Case "HeaderFooter", "static"
                    Return pSection.GetChildCollection
                Case Else
                    ' An unknown block kind returns Nothing after a debug failure.
                    Log.Debug.Fail("no else", "")
                    Return Nothing

            End Select


        End Get
    End Property

#Region "tree properties"

    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal Value As Integer)
            ' The setter stores nothing itself; it asks the report to move this block from its
            ' current position to the requested one, for example from 3 to 1.
            RDReportCommon.Report.MoveBlocks(PositionInCollection, Value)
        End Set
    End Property

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return Nothing
        End Get
    End Property
    Public Overrides ReadOnly Property ChangePosition() As Boolean
        Get
            ' Page header and footer blocks are fixed in place, which matches the bounds that
            ' Minimum and Maximum keep free for them.
            If BlockType = "HeaderFooter" Then Return False Else Return True

        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return pTreeNode
        End Get
    End Property
#End Region

    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Nothing
        End Get
    End Property



    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            ' Always the RDBlock type, whatever kind the block is.
            Return GetType(RDBlock)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first group in pGroups whose Level matches, or Nothing if none does.
    ''' </summary>
    Public ReadOnly Property GetGroupByLevel(ByVal iLevel As Integer) As RDGroup
        Get
            Dim lGroup As RDGroup
            For Each lGroup In pGroups.Values
                If lGroup.Level = iLevel Then
                    Return lGroup
                End If
            Next
            Return Nothing

        End Get
    End Property

    Public ReadOnly Property Groups() As RDGroups
        Get
            Return pGroups
        End Get
    End Property

    Public Property RowPatterns() As RDRowpatterns
        Get
            Return pRowpatterns
        End Get
        Set(ByVal Value As RDRowpatterns)
            pRowpatterns = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the cell count of the first row that has any cells. If no row has cells, a debug
    ''' failure is raised and the property returns the Integer default, 0.
    ''' </summary>
    Public ReadOnly Property GetCols() As Integer
        Get
            Dim lRow As RDRow
            For Each lRow In GetRows.Values
                If lRow.getCells.Count > 0 Then
                    Return lRow.getCells.Count

                End If
            Next
            Log.Debug.Fail("Number of Columns= 0", "")

        End Get
    End Property

    Public ReadOnly Property StaticBlockSection() As RDSection
        Get
            Return pSection
        End Get
    End Property


    ''' <summary>
    ''' Dynamic blocks get a new collection holding the rows of each content group in pContent
    ''' order; static and header/footer blocks return the section's rows. An unknown kind returns
    ''' Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Log.Push(Log.Level.TraceFlow, "RDBLOCK: GetRows", Nothing)
            Dim lGroup As RDGroup

            Dim lRows As RDRows = Nothing

            Select Case BlockType

                Case "dynamic"
                    lRows = New RDRows
                    For Each lGroup In pContent.Values
                        lRows.Add(lGroup.GetRows)
                    Next

                Case "static", "HeaderFooter"
                    lRows = (pSection.GetRows)
                Case Else
                    Log.Debug.Fail("no else", "")
            End Select

            Return lRows

        End Get
    End Property

    ''' <summary>
    ''' Builds columns by taking, for each column index, the cell at that index from every row. The
    ''' column number is the 1-based index: index 0 becomes column 1.
    ''' </summary>
    Public Overrides ReadOnly Property GetColumns() As RDColumns
        Get
            Dim lRows As RDRows
            lRows = Me.GetRows
            Dim lColumns As RDColumns
            lColumns = New RDColumns
            Dim lColindex As Integer
            Dim lColumn As RDColumn
            Dim lCell As RDCell
            Dim lRow As RDRow
            ' The loop runs up to the widest row; a shorter row that has no cell at an index
            ' raises a debug failure and simply adds nothing to that column.
            For lColindex = 0 To lRows.MaximumColumnsCount - 1 'sets all Columns o blocks
                lColumn = New RDColumn(lColindex + 1)
                For Each lRow In lRows.Values
                    lCell = RDReportCommon.cRDCell((lRow.getCells.GetByIndex(lColindex)))

                    If Not lCell Is Nothing Then

                        lColumn.AddCell(lCell)

                    Else : Log.Debug.Fail("number of cells is not equal?", "")
                    End If
                Next
                ' Each column gets coordinates 0, 0 before it is added, as it is built only for
                ' this collection.
                lColumn.setCoordinates(0, 0)
                lColumns.Add(lColumn)
            Next



            Return lColumns
        End Get
    End Property

    ''' <summary>
    ''' Dynamic blocks use the base deletion. For other kinds the section deletes its children,
    ''' loses its format, is removed from the global element registry by Guid and is released.
    ''' </summary>
    Public Overrides Sub Delete_Children()
        If BlockType = "dynamic" Then
            MyBase.Delete_Children()
        Else
            pSection.Delete_Children()
            pSection.OwnFormat = Nothing
            RDReportCommon.Elements_Remove(pSection.Guid)
            pSection = Nothing
        End If
    End Sub
#Region "append_XML"

    ''' <summary>
    ''' Writes the report XML for the block. With a query, dynamic blocks become a dynamicsection
    ''' and static blocks a staticsection. Without one, header/footer sections write their own node,
    ''' and a static section with an empty type is wrapped in a staticsection node.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)
        Dim lNode As XmlElement
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: Append XML start", Nothing)

        If Not Query Is Nothing Then
            Select Case BlockType
                Case "dynamic"

                    lNode = RDReportCommon.RIXMLDocument.CreateElement("dynamicsection")

                    lNode.SetAttribute("name", Me.Name)
                    ' The data provider attribute holds the numeric query ID, not the DP_ label
                    ' set in CreateFromQuery.
                    lNode.SetAttribute("dataprovider", CStr(Query.QueryID))
                    lNode.SetAttribute("axis", "row")
                    Dim lQueryComment As XmlComment
                    ' An XML comment with the query name is placed before the content so the
                    ' written XML shows which query the section uses.
                    lQueryComment = RDReportCommon.RIXMLDocument.CreateComment("Query: " & Query.QueryName)
                    lNode.AppendChild(lQueryComment)

                    ' Content groups are written inside the new node before the node is attached
                    ' to the parent.
                    pContent.Append_XML(lVersion, lNode)
                    iParentNode.AppendChild(lNode)

                Case "static" 'static
                    lNode = RDReportCommon.RIXMLDocument.CreateElement("staticsection")
                    lNode.SetAttribute("name", Me.Name)
                    pSection.Append_XML(lVersion, lNode)
                    iParentNode.AppendChild(lNode)
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select

        Else
            If BlockType = "HeaderFooter" Then
                ' The section creates its own element, so it is given the parent node directly.
                pSection.Append_XML(lVersion, iParentNode) 'no node is needed as the section creates that himself
            Else
                If pSection.Type = "" Then 'in >1.2 a staticblock is pressent as section node
                    lNode = RDReportCommon.RIXMLDocument.CreateElement("staticsection")
                    iParentNode.AppendChild(lNode)
                    ' In this path the name attribute joins the block name and Guid with an
                    ' underscore.
                    lNode.SetAttribute("name", Me.Name & "_" & Me.Guid)
                    pSection.Append_XML(lVersion, lNode)
                End If
            End If
        End If
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: AppendXML end", Nothing)
    End Sub
#End Region

#Region "serialization"
    ''' <summary>
    ''' Builds the node used for cloning and saving. Static blocks write only the base data in a
    ''' staticBlock element. Every other kind writes a Block element with the block kind, the query
    ''' ID when a query is registered, and one node for each content group.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Log.Push(Log.Level.TraceFlow, "RDBLOCK: Get Serialized Node Start", Nothing)
            Dim lNode As XmlElement
            If BlockType = "static" Then
                lNode = RDReportCommon.SerializeXMLDocument.CreateElement("staticBlock")
                MyBase.SerializeBase(lNode)

            Else
                lNode = RDReportCommon.SerializeXMLDocument.CreateElement("Block")
                MyBase.SerializeBase(lNode)
                Dim lBlocktype As XmlElement
                lBlocktype = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
                lBlocktype.InnerText = BlockType
                lNode.AppendChild(lBlocktype)

                'change for Version 1.2
                If Not Query Is Nothing Then
                    lBlocktype = RDReportCommon.SerializeXMLDocument.CreateElement("Query")
                    ' Only the numeric ID is stored; Deserialize resolves it again through the
                    ' global query collection.
                    lBlocktype.InnerText = CStr(Query.QueryID)
                    lNode.AppendChild(lBlocktype)
                End If
                Dim lGroup As RDGroup
                For Each lGroup In pContent.Values
                    lNode.AppendChild(lGroup.GetSerializedNode)
                Next


                Log.Push(Log.Level.TraceFlow, "RDBLOCK: get Serialized Node End", Nothing)
            End If
            Return lNode
        End Get
    End Property

    ''' <summary>
    ''' Static counterpart of Deserialize: base data is restored only when the node has a Guid
    ''' child, and the own format is then completed.
    ''' </summary>
    Public Sub DeserializeStaticBlock(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)

        If Not iNode.SelectSingleNode("Guid") Is Nothing Then
            DeserializeBase(iNode, iClone)
        End If
        AssureFormatIsCreated()

    End Sub
    ''' <summary>
    ''' Restores a Block node written by GetSerializedNode. The Type child must exist, because its
    ''' text becomes the block kind.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        DeserializeBase(iNode, iClone)

        pBlocktype = iNode.SelectSingleNode("Type").InnerText

        Dim lGroup As RDGroup
        ' Only the first Group node is read; the comment below states that this group restores
        ' everything beneath it.
        Dim lGroupNode As XmlElement = CType(iNode.SelectSingleNode("Group"), XmlElement)

        Dim lQueryIDstring As String
        If pBlocktype = "dynamic" Then
            ' Dynamic blocks must carry a Query child; its text is converted with CInt, so a
            ' missing or non-numeric value throws here.
            lQueryIDstring = iNode.SelectSingleNode("Query").InnerText
            pQueryID = CInt(lQueryIDstring)

            Log.Trace.Assert(Not Query Is Nothing, "Could not find Query for Report Section: " & Me.DisplayString)
            lGroup = New RDGroup(Me)

            lGroup.Deserialize(lGroupNode, iClone, Me) 'Only needs to be done with the first group as this does all other things
            ' addGroup gives the restored group key and position 1 and registers it by Guid, as
            ' during creation from a query.
            addGroup(lGroup)

        End If
        ' Runs for every kind, so a node without complete format data still leaves the block with
        ' both styles.
        AssureFormatIsCreated()
    End Sub

#End Region

    ''' <summary>
    ''' Builds the block's popup menu each time it is called: an optional debug entry, fit to page
    ''' margins, delete section and delete contents, a data provider check for static queries, and
    ''' then the format entries.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem
        If RDCommon.DebugMode Then
            Dim ldebugItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(ldebugItem)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        End If

        Dim lMenuItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        lMenuItem.Text = RDCommon.GetTextFromBW(RDCommon.TextIDs.ContextMenu_Block_FitWidthToPageMargins)
        AddHandler lMenuItem.Click, AddressOf ContextMenuFitToPageMargins_Event
        pContextMenu.ParentBarItem.Items.Add(lMenuItem)
        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        lMenuItem.Text = RDCommon.GetTextFromBW("075", "Delete Section...")
        lMenuItem.ImageList = RDCommon.GlobalImageList

        lMenuItem.ImageIndex = RDImageListManager.ID.TBICON_DELETEBLOCK
        AddHandler lMenuItem.Click, AddressOf ContextMenuDeleteBlock
        pContextMenu.ParentBarItem.Items.Add(lMenuItem)

        lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem()
        lMenuItem.Text = RDCommon.GetTextFromBW("456", "Delete Contents") & "..."
        AddHandler lMenuItem.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lMenuItem)

        ' The data provider check appears only when the block has a registered query of static
        ' type.
        If Not Query Is Nothing AndAlso Query.QueryType = RDQuery.eQueryType.Static Then
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
            lMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

            lMenuItem.Text = RDCommon.GetTextFromBW("900", "Check Dataprovider ...")
            AddHandler lMenuItem.Click, AddressOf ContextMenuCheckDataprovider_Event
            pContextMenu.ParentBarItem.Items.Add(lMenuItem)
        End If
        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
        'add AllFormatmenuItems to contextmenu
        Dim lFormat As RDFormat = ToolbarFormat(True)
        Dim lAxis As Boolean = True
        If Not HasComponents Then
            lAxis = False
        End If
        lFormat.CanEditTextStyle = lAxis
        If Not lFormat Is Nothing Then
            Dim lFormatContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
            lFormatContextMenu = lFormat.getContextMenuRestricted(True, lAxis, True)
            ' Entries are moved one at a time from index 0 of the format menu, each removed from
            ' it before being added here, until the format menu is empty.
            While lFormatContextMenu.ParentBarItem.Items.Count > 0
                Dim lBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                lBarItem = lFormatContextMenu.ParentBarItem.Items.Item(0)

                lFormatContextMenu.ParentBarItem.Items.Remove(lBarItem)
                pContextMenu.ParentBarItem.Items.Add(lBarItem)
            End While
        End If

        ' When trace recording is on, the menu is registered with the recorder under the label
        ' BLOCK and the block's position.
        If RDCommon.Trace.Recorder.RecordTrace Then
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "BLOCK", PositionInCollection.ToString)
        End If
    End Sub

    Private Sub ContextMenuDeleteBlock(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Deletion goes through the controller, which works from its own current state rather than
        ' from this block reference.
        RDReportCommon.Controller.DeleteBlock(True)
    End Sub

    Private Sub ContextMenuCheckDataprovider_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Passes the block's query to the controller, which updates the fields of static queries.
        RDReportCommon.Controller.UpdateStaticQueryFields(Query)

    End Sub

    Private Sub ContextMenuFitToPageMargins_Event(ByVal sender As Object, ByVal e As System.EventArgs)
        FitWidthToPageMargins()
    End Sub

#Region "rdelement interface"

    ''' <summary>
    ''' Rebuilds the block's tree node and lays out its children. The node is created on first use
    ''' and emptied on each call, and its image depends on the block kind.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        Log.Push(Log.Level.TraceFlow, "RDBLOCK: Set Coordinates Top:" & Top & " Left:" & left, Nothing)

        If pTreeNode Is Nothing Then pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
        pTreeNode.Nodes.Clear()
        pTreeNode.Text = Name
        Select Case BlockType

            Case "dynamic"
                RDReportCommon.SetNodeImage(pTreeNode, RDImageListManager.ID.BLOCKDYNAMIC, 0, 0)
                Dim lGroup As RDGroup
                For Each lGroup In pContent.Values
                    ' Each content group is placed at 1, 1, the start of the block's own grid.
                    lGroup.setCoordinates(1, 1)
                Next

            Case "HeaderFooter"
                ' A header/footer section whose type is neither PageHeader nor PageFooter keeps
                ' whatever image the node already had.
                If pSection.SectionType = "PageHeader" Then
                    RDReportCommon.SetNodeImage(pTreeNode, RDImageListManager.ID.BLOCKHEADER, 0, 0)
                ElseIf pSection.SectionType = "PageFooter" Then
                    RDReportCommon.SetNodeImage(pTreeNode, RDImageListManager.ID.BLOCKFOOTER, 0, 0)
                End If
                pSection.setCoordinates(1, 1)

            Case "static"
                RDReportCommon.SetNodeImage(pTreeNode, RDImageListManager.ID.BLOCKSTATIC, 0, 0)
                pSection.setCoordinates(1, 1)

            Case Else
                Log.Debug.Fail("Case Else", "")

        End Select

        ' Only the tree node of the first child (key 1) is attached under the block; for dynamic
        ' blocks that is the first content group.
        pTreeNode.Nodes.Add(CType(CType(GetChildCollection, RDbElements)(1), RDbElement).GetTreenode)
        pTreeNode.Tag = Me
        pTreeNode.Expanded = True
    End Sub

#End Region

    ''' <summary>
    ''' <Member name="Clone">
    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="iWithSubObjects"></param>
    ''' <returns>RDElement of same type as this and with </returns>
    ''' <remarks></remarks>
    ''' </Member>
    ''' </summary>
    ''' <param name="iWithSubObjects"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        ' Copies the block by serializing it and reading the node back into a new block of the
        ' same kind, with the clone flag set.
        Dim lClone As New RDBlock(BlockType)
        ' A fresh shared serialization document is assigned first, because GetSerializedNode
        ' creates its elements from that document.
        RDReportCommon.SerializeXMLDocument = New System.Xml.XmlDocument
        Dim lXMLNode As XmlElement = Me.GetSerializedNode()
        lClone.Deserialize(lXMLNode, True, Nothing)
        If Not lClone.OwnFormat Is Nothing Then
            ' The clone's format gets registered copies of its styles and cleared Guids, so its
            ' styles are not the ones used by the source block.
            Dim lformat As RDFormat = lClone.OwnFormat.Clone

            RDReportCommon.RDFormats.AddFormat(lformat)
            lClone.OwnFormat.ClearGuids()
            lClone.OwnFormat.CellStyle = lformat.CellStyle
            lClone.OwnFormat.TextStyle = lformat.TextStyle
        End If
        Return lClone
    End Function

    ''' <summary>
    ''' Column deletions are handed to the column's own delete routine, and only when the main
    ''' document has a current selection; all other elements use the base deletion.
    ''' </summary>
    Public Overrides Sub DeleteChild(ByVal iElement As IRD_Element)
        If TypeOf (iElement) Is RDColumn Then
            'some code to check if it is only columns to be deleted
            Dim lSelection As RDSelection = RDReportCommon.Controller.RDControl.MainDocument.CurrentSelection
            If Not lSelection Is Nothing Then    'means that whole rows have been deleted
                RDReportCommon.cRDColumn(iElement).ContextMenuDeleteColumn(iElement, Nothing)
            End If
        Else
            MyBase.DeleteChild(iElement)
        End If
    End Sub

    ''' <summary>
    ''' Returns the Posit value of the first row dimension with an active hierarchy, or 0 for
    ''' non-dynamic blocks, static queries, or when no row dimension has an active hierarchy.
    ''' </summary>
    Public Function GetHierDimPosition() As Integer

        'only for BlockType dynamic
        If BlockType <> "dynamic" Then Return 0
        ' The assertion only reports a missing query; the next line reads the query's type either
        ' way.
        Log.Debug.Assert(Not Query Is Nothing, "Dataprovider not available for report section: " + DisplayString, "")
        If Query.QueryType = RDQuery.eQueryType.Static Then Return 0
        Dim lDelta As RDDimension
        For Each lDelta In Query.RowDimensions.Values
            If lDelta.HierarchyActive Then
                Return lDelta.Posit
            End If
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Pastes a selection into the block starting at the given coordinates; when the selection does
    ''' not fit, an error message is shown and nothing is pasted.
    ''' </summary>
    Public Sub PasteAt(ByVal iElement As RDSelection, _
                       ByVal iCut As Boolean, _
                       ByVal iOnlyContents As Boolean, _
                       ByVal iStartingCoordinates As RDCommon.GridCordinates)
        Dim lRange As RDRange = GetRangeForSelectionStartingAt(iElement, iStartingCoordinates)

        If Not lRange Is Nothing Then
            ' The range decides how the cut and contents-only flags are applied.
            lRange.Paste(iElement, iCut, iOnlyContents)
        Else
            Message.Error("", RDCommon.GetTextFromBW("777", "Could not select adequate area for paste operation.", "", "", "", ""))
            Return
        End If

    End Sub

    Private Function GetRangeForSelectionStartingAt(ByVal iElement As RDSelection, _
                                                    ByVal iStartingCoordinates As RDCommon.GridCordinates) As RDRange
        Log.Debug.Assert(Not iElement Is Nothing, "RDSelection is Nothing", "")
        ' The outer range covers the whole block; its right and bottom edges are the limits the
        ' selection must stay within.
        Dim lOuterRange As New RDRange(Me)
        Dim lSize As Size = iElement.Size
        ' The bounds check uses the start raised to at least 1. For example, start Left 0 with width
        ' 5 gives 1+5-1 = 5, which fits a block whose right edge is 5. The range built below
        ' then spans columns 1 to 5.
        If Math.Max(iStartingCoordinates.Left, 1) + lSize.Width - 1 > lOuterRange.GetCoordinates.Right OrElse _
           Math.Max(iStartingCoordinates.Top, 1) + lSize.Height - 1 > lOuterRange.GetCoordinates.Bottom Then

            Return Nothing
        Else

            Dim lInnerCoordinates As New RDCommon.GridCordinates()
            Dim lInnerRange As RDRange

            ' The range is built from the same start values as the bounds check, so it covers
            ' exactly the area that was checked. A start at Top 3 with height 2 gives rows 3 to 4.
            lInnerCoordinates.Top = Math.Max(iStartingCoordinates.Top, 1)
            lInnerCoordinates.Left = Math.Max(iStartingCoordinates.Left, 1)
            lInnerCoordinates.Bottom = Math.Max(iStartingCoordinates.Top, 1) + lSize.Height - 1
            lInnerCoordinates.Right = Math.Max(iStartingCoordinates.Left, 1) + lSize.Width - 1

            lInnerRange = New RDRange(lInnerCoordinates, Me)
            Return lInnerRange
        End If
    End Function


    ''' <summary>
    ''' Selects the full width of the block and lets the selection fit it to the page margins; any
    ''' exception, including one from a block with no first row, is traced and ignored.
    ''' </summary>
    Public Sub FitWidthToPageMargins()
        Try
            Dim lComplete As RDCommon.GridCordinates
            Dim lSelection As RDSelection

            lComplete = New RDCommon.GridCordinates
            ' Top and Bottom stay 0, while the columns run from 1 to the cell count of the first
            ' row; a first row with 6 cells gives Left 1 and Right 6.
            lComplete.Top = 0
            lComplete.Bottom = 0
            lComplete.Left = 1
            lComplete.Right = RDReportCommon.cRDRow(GetRows(1)).getCells.Count
            ' The selection is given every row of the block, so all rows are fitted together.
            lSelection = New RDSelection(lComplete, GetRows)
            lSelection.FitWidthToPageMargins()
        Catch lException As Exception
            Log.Trace.Exception(lException, Nothing)

        End Try
    End Sub
End Class
