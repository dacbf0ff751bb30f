' Builds and maintains one level of a report's grouping tree from the query's row dimensions. Each
' group holds an optional head section, a details collection and an optional foot section. The
' details are either nested RDGroup children or, at the deepest level, a single set of detail
' RDSections. CreateFromQuery recurses level by level, adds each child group to the block's Groups
' collection, and may move footer result rows into the head. The same head–details–foot order is
' then used for row layout, tree nodes, border application, internal XML serialization and the
' exported XML.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System.Xml
Imports System.Collections
Imports System.Drawing

''' <summary>
''' Level is inherited and must be set before any member that reads it. pDetails holding an RDGroups
''' marks a grouping level, and any other content marks a detail group; isDetail, setCoordinates,
''' GetSerializedNode and Deserialize all branch on this distinction.
''' </summary>
Public Class RDGroup
    Inherits RDbElement

    ''' <summary>
    ''' Shared across all instances and evaluated once; GenerateName appends a space and the level
    ''' number to it to form each group's Name.
    ''' </summary>
    Private Shared mNamePrefix As String = RDCommon.GetTextFromBW("084", "Group Level", "", "", "", "")
    Private pIsRule As Boolean = False
    Private pRules As RDRules
    ''' <summary>
    ''' Stays Nothing on a detail group built by GenerateDetail; GetRows, setCoordinates and
    ''' Append_XML all tolerate a missing head.
    ''' </summary>
    Private pHead As RDSection
    ''' <summary>
    ''' Created only when the next row dimension is sumable and its results are not suppressed.
    ''' Apply_ResultPosition sets it back to Nothing when result rows are moved to the top.
    ''' </summary>
    Private pFoot As RDSection
    Private pDetails As IRD_Elements
    ''' <summary>
    ''' Holds the row dimension at index Level. The level 0 group never sets it, so its tree text
    ''' has no dimension part and Append_XML writes no characname for it.
    ''' </summary>
    Private pGroupDimension As RDDimension
    ''' <summary>
    ''' Toggled from the context menu and written to both XML outputs only when True; False is the
    ''' default on deserialize when the element is absent.
    ''' </summary>
    Private pRepeatHeader As Boolean
    Private pKeepGroupTogether As Boolean


    ''' <summary>
    ''' Only the parent and a position of 1 are set here; Level, name, sections and details are
    ''' filled later by CreateFromQuery or Deserialize.
    ''' </summary>
    Sub New(ByVal iParent As IRD_Element)
        pParent = iParent
        pPositionInCollection = 1
    End Sub

    ''' <summary>
    ''' Row dimensions are addressed 1-based, so a group at Level n uses dimension n and looks ahead
    ''' to n+1 to decide its footer. For example, with 3 row dimensions, level 0 is the general
    ''' group, levels 1 and 2 get head/details/foot, and level 3 (not below Count) becomes a detail
    ''' group and returns early. iStructMember selects the structure-member variant and iIsHierLevel
    ''' the hierarchy variant of the sections.
    ''' </summary>
    Public Sub CreateFromQuery(ByVal iLevel As Integer, Optional ByVal iStructMember As RDMember = Nothing, Optional ByVal iIsHierLevel As Boolean = False)
        ' Reports progress with the level being built so long builds can be followed.
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("035", "Building Group (" + CStr(iLevel) + ")", "", "", "", ""), 1)
        Dim mNextGroupdim As RDDimension = Nothing
        'Row Dimension of Subgroup

        Level = iLevel
        ' Must follow the Level assignment because the name embeds the level number.
        GenerateName()

        If Level = 0 Then
            'Construction of General Group
            ConstructGroupLevel0()

        Else
            ' Read even for the deepest level, so a detail group still knows its own dimension for
            ' serialization and export.
            pGroupDimension = GetCorrespondingBlock.Query.RowDimensions.Item(Level)
            ' Only a level strictly below Count has a following dimension to drive footer and
            ' result position decisions.
            If Level < GetCorrespondingBlock.Query.RowDimensions.Count Then
                mNextGroupdim = GetCorrespondingBlock.Query.RowDimensions.Item(Level + 1)
            ElseIf Level >= GetCorrespondingBlock.Query.RowDimensions.Count Then
                ' The deepest level gets a single detail section and no head or foot, and returns
                ' before any footer logic that needs the next dimension.
                GenerateDetail(iStructMember, iIsHierLevel)
                Return
            End If

            ' Three variants follow: a plain group, a hierarchy level, and a structure-member
            ' group whose head and foot are built for that member.
            If iStructMember Is Nothing Then
                If iIsHierLevel = False Then
                    'HEADER LAUFENDER GROUP DURCH QUERY DATE generieren
                    pHead = New RDSection(Me)
                    pHead.CreateFromQuery("header")
                    CreateDetail()
                    'FOOTER LAUFENDER GROUP DURCH QUERY DATE generieren 
                    If mNextGroupdim.Sumable And Not mNextGroupdim.SuppressResult Then
                        pFoot = New RDSection(Me)
                        pFoot.CreateFromQuery("footer")
                    End If
                Else
                    pHead = New RDSection(Me)
                    ' The header is built in hierarchy mode; the missing second argument leaves
                    ' the structure member unset.
                    pHead.CreateFromQuery("header", , iIsHierLevel)
                    CreateDetail()
                    If Not mNextGroupdim Is Nothing Then
                        ' In hierarchy mode a next dimension that contains key figures also
                        ' prevents a footer, on top of the sumable and suppress checks.
                        If mNextGroupdim.ContainsKeyfigure = False AndAlso mNextGroupdim.Sumable AndAlso Not mNextGroupdim.SuppressResult Then
                            pFoot = New RDSection(Me)
                            pFoot.CreateFromQuery("footer")
                        End If
                    End If
                End If
                ' Runs after the footer exists so it can decide whether to move its rows to the
                ' top; structure-member groups skip this and keep their footer.
                Apply_ResultPosition(mNextGroupdim)
            Else
                'Structurmember Gruppe
                'Kopfbereich der StrukturGroup
                pHead = New RDSection(Me)
                ' The structure member is passed so the head's row patterns are built for that
                ' particular member.
                pHead.CreateFromQuery("header", iStructMember)
                'Detail
                CreateDetail()
                'Footerbereich der Struktur generieren
                If Not mNextGroupdim Is Nothing Then
                    If mNextGroupdim.Sumable And Not mNextGroupdim.SuppressResult Then
                        pFoot = New RDSection(Me)
                        ' The footer is built for the same structure member as the head, which
                        ' GetStructMemberField later relies on when matching members.
                        pFoot.CreateFromQuery("footer", iStructMember)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A structure dimension always gets exactly one child group at the next level; otherwise
    ''' ConstructDimension chooses the child kind from the next dimension. The child runs its own
    ''' CreateFromQuery before being added here, so deeper groups are registered in the block's
    ''' Groups before this child.
    ''' </summary>
    Private Sub CreateDetail()
        pDetails = New RDGroups

        If pGroupDimension.IsStructure Then
            Dim mGroup As IRD_Element
            mGroup = New RDGroup(Me)
            CType(mGroup, RDGroup).CreateFromQuery(Level + 1)
            pDetails.Add(mGroup)
            ' Registering by Guid lets the block reach every group directly, not only through the
            ' tree.
            GetCorrespondingBlock.Groups.Add(mGroup.Guid, mGroup)
        Else
            ConstructDimension()
        End If
    End Sub

    ''' <summary>
    ''' The general group at level 0 always has a head and one child path starting at row dimension
    ''' 1. Its footer depends on whether that first dimension is a summable non-structure dimension.
    ''' For example, with a single row dimension the condition below fails, and the level 1 child
    ''' then becomes a detail group because 1 is not below Count.
    ''' </summary>
    Private Sub ConstructGroupLevel0()
        pDetails = New RDGroups
        ' Level is 0 here, so this is row dimension 1, the first grouping dimension.
        Dim mNextLevelDim As RDDimension = GetCorrespondingBlock.Query.RowDimensions.Item(Level + 1)
        Dim mGroup As IRD_Element

        'Kopfbereich
        pHead = New RDSection(Me)
        pHead.CreateFromQuery("header")

        ' True only when there are at least two row dimensions, so the first dimension is a real
        ' grouping level rather than the detail level.
        If Level + 1 < GetCorrespondingBlock.Query.RowDimensions.Count And Not mNextLevelDim Is Nothing Then
            If mNextLevelDim.HierarchyActive = True Then
                ' A hierarchy on the first dimension is expanded through CreateHierGroups, which
                ' builds child groups in hierarchy mode.
                CreateHierGroups(mNextLevelDim)
            Else
                'Nur den nächsten mit in den Details aufnehmen
                mGroup = New RDGroup(Me)
                CType(mGroup, RDGroup).CreateFromQuery(Level + 1)
                pDetails.Add(mGroup)
                GetCorrespondingBlock.Groups.Add(mGroup.Guid, mGroup)
            End If
        Else
            mGroup = New RDGroup(Me)
            ' When the first dimension is also the last one, the hierarchy flag is passed along so
            ' the detail section is built in hierarchy mode.
            CType(mGroup, RDGroup).CreateFromQuery(Level + 1, , Not mNextLevelDim Is Nothing AndAlso mNextLevelDim.HierarchyActive)
            pDetails.Add(mGroup)
            GetCorrespondingBlock.Groups.Add(mGroup.Guid, mGroup)
        End If
        'Ende Erstellung pDetails

        'Fußbereich
        If Not mNextLevelDim Is Nothing Then
            ' Structure dimensions get no level 0 footer; their result rows come from the
            ' structure-member groups below.
            If Not mNextLevelDim.IsStructure Then
                If mNextLevelDim.Sumable And Not mNextLevelDim.SuppressResult Then
                    pFoot = New RDSection(Me)
                    pFoot.CreateFromQuery("footer")
                End If
            End If
        End If
        ' May move the level 0 footer's result rows into the head, like other levels.
        Apply_ResultPosition(mNextLevelDim)
    End Sub

    ''' <summary>
    ''' positions the results to top if they are set to top.
    ''' </summary>
    ''' <remarks>adjusts the conditional sum rowpattern according to the value of the corresponding group dimension</remarks>
    Private Sub Apply_ResultPosition(ByVal iDimension As RDDimension)
        ' The result-position move applies only when Info.Backend.isMinimumSP10 is True, and only
        ' when there is a footer whose rows can be moved.
        If Not Info.Backend.isMinimumSP10 Then Exit Sub
        If pFoot Is Nothing Then Exit Sub

        Dim lRowpattern As RDRowpattern = Nothing
        ' The query-wide setting is the default; an active hierarchy on the dimension overrides it
        ' with the hierarchy's own node alignment.
        Dim lTopNodeAlignment As Boolean = GetCorrespondingBlock.Query.Result_Position_Top

        If iDimension IsNot Nothing Then
            If iDimension.HierarchyActive Then
                lTopNodeAlignment = iDimension.Hierarchy.NodeAlignmentTop
            End If
        End If

        If lTopNodeAlignment = True Then 'final check if top
            ' Each footer row pattern is handed to the head to become a conditional-sum-top
            ' pattern and takes the footer's format. Its cells are then fixed up: the structure
            ' member label is filled in and data cells are aligned.
            For Each lRowpattern In pFoot.RowPatterns.Values
                'change conditional sum to conditional sum top
                pHead.ChangeToConditionalSum(lRowpattern, True)
                'copy the format of the conditional sum row pattern into the footer row pattern
                lRowpattern.Format = pFoot.Format

                'set cell properties alignments
                For Each lCell As RDCell In lRowpattern.Cell_Coll.Values
                    ' copy structure member into cond sum RP
                    If Me.Level > 0 AndAlso lRowpattern.RowDimension.IsStructure AndAlso lCell.PositionInCollection = pGroupDimension.StartCol Then
                        ' On a structure row dimension below level 0, the cell at the group
                        ' dimension's start column receives a copy of the structure member field
                        ' from the head.
                        CopyStructMemberIntoCondSumRP(lCell, lRowpattern)
                    End If

                    ' Only the first component decides; if it is a data cell, the whole cell gets
                    ' the EndOfLine horizontal alignment.
                    If lCell.Components.Count > 0 Then
                        Dim lCComponent As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components.GetByIndex(0))
                        If lCComponent.CellContext.IsDataCell Then
                            lCell.Format.CellStyle.HorizontalAlign = RDCellStyle.eHAlignVal.EndOfLine
                        End If
                    End If
                Next
            Next
            'result line position is moved to top so delete footer
            pFoot.RowPatterns.Clear()
            ' The footer is fully torn down: patterns cleared, own format dropped, element
            ' unregistered by Guid and the reference cleared. Afterwards GetRows, setCoordinates
            ' and serialization see no foot, and Append_XML writes an empty footer band.
            pFoot.OwnFormat = Nothing
            RDReportCommon.Elements_Remove(pFoot.Guid)
            pFoot = Nothing
        End If
    End Sub

    ''' <summary>
    ''' copies the structure member cell into the structure member column in the conditional sum row pattern.
    ''' </summary>
    ''' <param name="iCell">the structure member cell to be copied</param>
    ''' <param name="iCondSum">the conditional sum row pattern where the structure member should be inserted.</param>
    Private Sub CopyStructMemberIntoCondSumRP(ByVal iCell As RDCell, ByVal iCondSum As RDRowpattern)
        'copy the structure member component to the conditional sum, locate in same groupd as struct member for copy
        Dim lStructMemberField As RDCellComponent = GetStructMemberField(iCell.PositionInCollection, iCondSum.StructMember)
        ' The found component is cloned without sub-objects and given the conditional sum
        ' pattern's format, so the head's original component is left untouched.
        If lStructMemberField IsNot Nothing Then
            lStructMemberField = RDReportCommon.cRDCellComponent(lStructMemberField.Clone(False))
            lStructMemberField.Format = iCondSum.Format
            iCell.InsertComponent(lStructMemberField, True)
        Else
            ' A missing member only logs a debug failure; the cell is left without the structure
            ' member label.
            Log.Debug.Fail("Structure Member not found in BW Catalog Fields.", "")
        End If
    End Sub

    ''' <summary>
    ''' retrieves the structure member catalog field out of the specific head cell and its component. row pattern is searched based on the structure member's member and dimension.
    ''' </summary>
    ''' <param name="iCellPos">the row pattern cell position</param>
    ''' <param name="iStructMember">the structure member we want to find the catalog field for.</param>
    ''' <returns>an instance of RDCellComponent if the structure member of this group and its head can be found, Nothing otherwise.</returns>
    Private Function GetStructMemberField(ByVal iCellPos As Integer, ByVal iStructMember As RDMember) As RDCellComponent
        ' Only rule row patterns of the head are searched. In each, the first row's cell at
        ' iCellPos and that cell's first component are examined. The first component whose row
        ' dimension InfoObject and member both equal the structure member's is returned.
        For Each lRowpattern As RDRowpattern In pHead.RowPatterns.Values
            If lRowpattern.IsRule Then
                Dim lRow As RDRow = RDReportCommon.cRDRow(lRowpattern.GetRows.Item(1))
                If lRow IsNot Nothing Then
                    Dim lCell As RDCell = RDReportCommon.cRDCell(lRow.getCells.Item(iCellPos))
                    If lCell IsNot Nothing Then
                        Dim lComponent As RDCellComponent = RDReportCommon.cRDCellComponent(lCell.Components.Item(1))
                        If lComponent IsNot Nothing Then
                            If lComponent.CellContext.RowDimension.InfoObject = iStructMember.Dimension.InfoObject And _
                                    lComponent.CellContext.MemberX.Member = iStructMember.Member Then
                                Return lComponent
                            End If
                        End If
                    Else
                        ' A missing cell is logged with its position and the search continues with
                        ' the next rule pattern.
                        Log.Debug.Fail("Cell not found in Head Rowpattern at pos.: " & CStr(iCellPos), "")
                    End If
                End If
            End If
        Next
        ' Reached when no rule pattern has a matching component; the caller then logs and skips
        ' the copy.
        Return Nothing
    End Function

    ''' <summary>
    ''' If the hierarchy dimension is not the last row dimension (Posit below Count), a single
    ''' hierarchy-mode child group is created. Otherwise the loop over the first node level stops
    ''' after one pass because i becomes 1, so at most one child is created and none if that level
    ''' is empty.
    ''' </summary>
    Private Sub CreateHierGroups(ByVal iDim As RDDimension)
        Dim i As Integer = 0
        If iDim.Posit < GetCorrespondingBlock.Query.RowDimensions.Count Then
            Dim lGroup As New RDGroup(Me)
            lGroup.CreateFromQuery(Level + 1, , True)
            pDetails.Add(lGroup)
            GetCorrespondingBlock.Groups.Add(lGroup.Guid, lGroup)
        Else
            'Alle Knoten der Hierarchie durcharbeiten
            Dim mHNLevelColl As SortedList = iDim.HierNodeLevels.Item(1)
            For Each lChild As RDHierNode In mHNLevelColl.Values
                If i = 1 Then
                    Exit For
                End If

                Dim lGroup As New RDGroup(Me)
                lGroup.CreateFromQuery(Level + 1, , True)
                pDetails.Add(lGroup)
                GetCorrespondingBlock.Groups.Add(lGroup.Guid, lGroup)

                i = 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Replacing details with an RDSections holding one "detail" section is what makes isDetail
    ''' True for this group. The structure member and hierarchy flag go only to that section.
    ''' </summary>
    Private Sub GenerateDetail(Optional ByVal iStructmember As RDMember = Nothing, Optional ByVal iIsHierLevel As Boolean = False)
        pDetails = New RDSections
        Dim mIRDElement As IRD_Element
        mIRDElement = New RDSection(Me)
        RDReportCommon.cRDSection(mIRDElement).CreateFromQuery("detail", iStructmember, iIsHierLevel)
        pDetails.Add(mIRDElement)
    End Sub

    ''' <summary>
    ''' Chooses the child built below a non-structure group from the next row dimension. Every
    ''' branch adds one child group at Level+1 and registers it in the block. The exception is a
    ''' hierarchy dimension with Posit below Count, which delegates to CreateHierGroups and so
    ''' builds the child in hierarchy mode.
    ''' </summary>
    Private Sub ConstructDimension()
        'ElSE Teil
        Dim mNextLevelDim As RDDimension = GetCorrespondingBlock.Query.RowDimensions(Level + 1)

        If Not mNextLevelDim Is Nothing Then 'oder StructMember Verarbeitung
            Dim mIRDElement As IRD_Element

            ' Plain dimension without structure or hierarchy: an ordinary child group.
            If mNextLevelDim.IsStructure = False And mNextLevelDim.HierarchyActive = False Then
                'neue Gruppe
                mIRDElement = New RDGroup(Me)
                CType(mIRDElement, RDGroup).CreateFromQuery(Level + 1)
                pDetails.Add(mIRDElement)
                GetCorrespondingBlock.Groups.Add(mIRDElement.Guid, mIRDElement)

            ElseIf mNextLevelDim.HierarchyActive = True Then 'Hierarchie im Level mitr
                ' Same Posit test as in CreateHierGroups, so this branch always takes its
                ' single-child path there.
                If mNextLevelDim.Posit < GetCorrespondingBlock.Query.RowDimensions.Count Then
                    CreateHierGroups(mNextLevelDim)
                Else
                    'Nur den nächsten mit in den Details aufnehmen
                    mIRDElement = New RDGroup(Me)
                    CType(mIRDElement, RDGroup).CreateFromQuery(Level + 1)
                    pDetails.Add(mIRDElement)
                    GetCorrespondingBlock.Groups.Add(mIRDElement.Guid, mIRDElement)
                End If


            Else 'Structure Group
                mIRDElement = New RDGroup(Me)
                CType(mIRDElement, RDGroup).CreateFromQuery(Level + 1)
                pDetails.Add(mIRDElement)
                GetCorrespondingBlock.Groups.Add(mIRDElement.Guid, mIRDElement)
            End If

        Else
            'hat keine Dimension
            Log.Debug.Fail("ConstructDimension: should never get here.", "")
        End If

    End Sub

#Region "PROPERTIES"

    Public Property RepeatHeader() As Boolean
        Get
            Return pRepeatHeader
        End Get
        Set(ByVal Value As Boolean)
            pRepeatHeader = Value
        End Set
    End Property

    Public Property KeepGroupTogether() As Boolean
        Get
            Return pKeepGroupTogether
        End Get
        Set(ByVal Value As Boolean)
            pKeepGroupTogether = Value
        End Set
    End Property

    ''' <summary>
    ''' In merged formatting mode the group's own format is initialized on demand and returned.
    ''' Otherwise a clone of the visible format is combined with the formats of the head, the foot
    ''' and every detail element. Guids are cleared on the returned format in both modes.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            Dim lResultFormat As RDFormat = Nothing

            If RDReportCommon.UseMergedFormating Then
                'Neu: set own Format 
                InitializeFormatIfNotYetDone()
                lResultFormat = Me.OwnFormat
            Else
                lResultFormat = Me.VisibleFormat.Clone()
            End If

            lResultFormat.ClearGuids()
            If Not RDReportCommon.UseMergedFormating Then
                If Not pHead Is Nothing Then lResultFormat.AddFormat(pHead.Format)
                If Not pFoot Is Nothing Then lResultFormat.AddFormat(pFoot.Format)
                If Not pDetails Is Nothing Then
                    For Each rddentry As DictionaryEntry In pDetails
                        lResultFormat.AddFormat(CType(rddentry.Value, IRD_Element).Format)
                    Next
                End If

            End If
            Return lResultFormat
        End Get
        Set(ByVal Value As RDFormat)
            ' In merged mode a Nothing or empty value clears the own format, and any other value
            ' is stored as a clone. Otherwise the group keeps nothing itself and pushes the value
            ' to the head, the foot and each detail element.
            If RDReportCommon.UseMergedFormating Then
                'Neu: set own Format
                If Value Is Nothing Then
                    OwnFormat = Nothing
                ElseIf Value.IsEmpty Then
                    OwnFormat = Nothing
                Else
                    OwnFormat = Value.Clone
                End If
            Else
                If Not pHead Is Nothing Then pHead.Format = Value
                If Not pFoot Is Nothing Then pFoot.Format = Value
                If Not pDetails Is Nothing Then
                    For Each rddentry As DictionaryEntry In pDetails
                        CType(rddentry.Value, IRD_Element).Format = Value
                    Next
                End If

            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same two modes as Format, but starts from ToolbarFormat and merges each child's
    ''' FormatForToolbarCommands.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lResultFormat As RDFormat = Nothing

            If RDReportCommon.UseMergedFormating Then
                'Neu: set own Format (only Format if Empty else Nothing)
                InitializeFormatIfNotYetDone()
                lResultFormat = Me.OwnFormat
            Else
                lResultFormat = Me.ToolbarFormat.Clone()
            End If

            lResultFormat.ClearGuids()

            If Not RDReportCommon.UseMergedFormating Then
                If Not pHead Is Nothing Then lResultFormat.AddFormat(pHead.FormatForToolbarCommands)
                If Not pFoot Is Nothing Then lResultFormat.AddFormat(pFoot.FormatForToolbarCommands)
                If Not pDetails Is Nothing Then
                    For Each rddentry As DictionaryEntry In pDetails
                        lResultFormat.AddFormat(CType(rddentry.Value, IRD_Element).FormatForToolbarCommands)
                    Next
                End If
            End If

            Return lResultFormat
        End Get
    End Property

    ''' <summary>
    ''' A group reports no internal borders of its own; ApplyInternalBorders works row by row
    ''' instead.
    ''' </summary>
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

    Public ReadOnly Property GetHead() As RDSection
        Get
            Return pHead
        End Get
    End Property

    Public ReadOnly Property GetFoot() As RDSection
        Get
            Return pFoot
        End Get
    End Property

    ''' <summary>
    ''' Holds either child groups or detail sections, depending on isDetail.
    ''' </summary>
    Public ReadOnly Property GetDetails() As IRD_Elements
        Get
            Return pDetails
        End Get
    End Property

    ''' <summary>
    ''' Only the details count as children here; head and foot are reached through GetHead and
    ''' GetFoot.
    ''' </summary>
    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pDetails
        End Get
    End Property

    ''' <summary>
    ''' Rows are collected in layout order: head rows, then each detail element's rows in collection
    ''' order, then foot rows. ApplyOuterBorders relies on this order to find the first and last
    ''' rows.
    ''' </summary>
    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            Dim lRows As New RDRows
            Dim lIRDElement As IRD_Element

            If Not pHead Is Nothing Then lRows.Add(pHead.GetRows)
            If Not pDetails Is Nothing Then
                For Each lIRDElement In CType(pDetails, RDbElements).Values
                    lRows.Add(lIRDElement.GetRows)
                Next
            End If
            If Not pFoot Is Nothing Then lRows.Add(pFoot.GetRows)

            Return lRows
        End Get
    End Property

    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDGroup)
        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return pTreeNode
        End Get
    End Property

    ''' <summary>
    ''' Formatting is not offered directly on a group, while borders are, via ApplyOuterBorders and
    ''' ApplyInternalBorders.
    ''' </summary>
    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CanBorder() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' True if the head, the foot or any detail element has components, checked by OR-ing each
    ''' child's answer.
    ''' </summary>
    Overrides Public ReadOnly Property HasComponents() As Boolean
        Get
            Dim mRtn As Boolean

            If Not pHead Is Nothing Then mRtn = (mRtn OrElse pHead.HasComponents)
            If Not pFoot Is Nothing Then mRtn = (mRtn OrElse pFoot.HasComponents)
            For Each rddentry As DictionaryEntry In pDetails
                mRtn = (mRtn OrElse RDReportCommon.cRDbElement(rddentry.Value).HasComponents)
            Next

            Return mRtn
        End Get
    End Property

    ''' <summary>
    ''' Same OR aggregation as HasComponents, applied to merged cells.
    ''' </summary>
    Overrides Public ReadOnly Property HasMergedCells() As Boolean
        Get
            Dim mRtn As Boolean

            If Not pHead Is Nothing Then mRtn = (mRtn OrElse pHead.HasMergedCells)
            If Not pFoot Is Nothing Then mRtn = (mRtn OrElse pFoot.HasMergedCells)
            For Each rddentry As DictionaryEntry In pDetails
                mRtn = (mRtn OrElse RDReportCommon.cRDbElement(rddentry.Value).HasMergedCells)
            Next

            Return mRtn
        End Get
    End Property

    ''' <summary>
    ''' Returns True for any pDetails that is not an RDGroups, including Nothing. Otherwise it falls
    ''' through to the Boolean default of False.
    ''' </summary>
    Public ReadOnly Property isDetail() As Boolean
        Get
            If Not TypeOf pDetails Is RDGroups Then Return True
        End Get
    End Property

    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return "Group"
        End Get
    End Property

    ''' <summary>
    ''' A group has no size of its own; it reports -1 and its extent comes from setCoordinates
    ''' instead.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Set(ByVal height As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
        Get
            Return -1
        End Get
    End Property

    Public Overrides Property Width() As Integer
        Set(ByVal width As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
        Get
            Return -1
        End Get
    End Property

#End Region

#Region "METHODS"

    ''' <summary>
    ''' Copies the group by serializing it into a fresh shared XML document and deserializing that
    ''' into a new group in clone mode. The document must be replaced before GetSerializedNode,
    ''' because that property creates its elements in RDReportCommon.SerializeXMLDocument.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim lClone As New RDGroup(CType(Parent, RDGroup))
        RDReportCommon.SerializeXMLDocument = New XmlDocument
        Dim lNode As XmlElement = GetSerializedNode
        lClone.Deserialize(lNode, True, CType(Parent, RDGroup))

        'Format Clonen
        If Not lClone.OwnFormat Is Nothing Then
            ' The copied own format is registered in RDFormats. The clone's format then takes its
            ' cell and text styles from that registered copy after its Guids are cleared.
            Dim lNewFormat As RDFormat = lClone.OwnFormat.Clone
            RDReportCommon.RDFormats.AddFormat(lNewFormat)
            lClone.OwnFormat.ClearGuids()
            lClone.OwnFormat.CellStyle = lNewFormat.CellStyle
            lClone.OwnFormat.TextStyle = lNewFormat.TextStyle
        End If

        Return lClone
    End Function

    ''' <summary>
    ''' Head and foot are deleted recursively, their formats dropped and their Guids unregistered.
    ''' The details are left to MyBase.Delete_Children before the references are cleared.
    ''' </summary>
    Public Overrides Sub Delete_Children()
        If Not pHead Is Nothing Then
            pHead.Delete_Children()
            pHead.OwnFormat = Nothing
            RDReportCommon.Elements_Remove(pHead.Guid)
            pHead = Nothing
        End If
        If Not pFoot Is Nothing Then
            pFoot.Delete_Children()
            pFoot.OwnFormat = Nothing
            RDReportCommon.Elements_Remove(pFoot.Guid)
            pFoot = Nothing
        End If
        MyBase.Delete_Children()
        pDetails = Nothing
        pGroupDimension = Nothing
    End Sub

    ''' <summary>
    ''' Borders go on the flattened rows from GetRows, which are 1-based. Top affects every cell of
    ''' the first row and Bottom every cell of the last row. Left and Right affect the first and
    ''' last cell of each row. None and All both apply all four sides by calling this method again.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders( _
                                ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                ByVal lStyle As RDCellStyle.eBorderStyle, _
                                ByVal lWidth As Integer, _
                                ByVal lColor As Color, _
                                ByVal lPadding As Integer, _
                            Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                            Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                            Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                            Optional ByVal lUserDefinedPadding As Boolean = True)
        Dim lRows As RDRows = GetRows
        Select Case iBorderType
            Case RDReportCommon.eBorderOrientation.Top
                For Each lcell As RDCell In RDReportCommon.cRDRow(lRows(1)).getCells.Values
                    lcell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Bottom
                For Each lcell As RDCell In RDReportCommon.cRDRow(lRows(lRows.Count)).getCells.Values
                    lcell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Left
                Dim lLeftCell As RDCell
                Dim lRow As RDRow
                For Each lRow In lRows.Values
                    lLeftCell = RDReportCommon.cRDCell(lRow.getCells.Item(1))
                    lLeftCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.Right
                Dim lRightCell As RDCell
                Dim lRow As RDRow
                For Each lRow In lRows.Values
                    lRightCell = RDReportCommon.cRDCell(lRow.getCells.Item(lRow.getCells.Count))
                    lRightCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next

            Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)

            Case Else
                ' Any other orientation only logs a trace failure and changes nothing.
                Log.Trace.Fail("NI", "")

        End Select
    End Sub

    Public Overrides Sub ApplyInternalBorders( _
                                ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                ByVal lStyle As RDCellStyle.eBorderStyle, _
                                ByVal lWidth As Integer, _
                                ByVal lColor As Color, _
                                ByVal lPadding As Integer, _
                            Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                            Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                            Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                            Optional ByVal lUserDefinedPadding As Boolean = True)
        ' Every row receives an internal border with orientation Right and the given style, width,
        ' color and padding.
        Dim lRows As RDRows = GetRows

        For Each lRow As RDRow In lRows.Values
            lRow.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
        Next
    End Sub

    ''' <summary>
    ''' In debug mode an element properties submenu is added with the Repeat Header and Keep Group
    ''' Together toggles, each checked to match its current value. Delete Contents and the
    ''' restricted format items are always added, and a trace listener is attached while tracing is
    ''' recorded.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        Dim mMenuItem As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem

        pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")

        If RDCommon.DebugMode Then
            'Element Propertyes (Debug Mode)
            Dim mElementPropertiesMenu As Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(mElementPropertiesMenu)
            pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

            'RepeatHeader
            mMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            mMenuItem.Text = RDCommon.GetTextFromBW("432", "Repeat Header", "", "", "", "")
            AddHandler mMenuItem.Click, AddressOf ContextMenuRepeatHeader
            mElementPropertiesMenu.Items.Add(mMenuItem)
            If RepeatHeader Then
                mMenuItem.Checked = True
            Else
                mMenuItem.Checked = False
            End If
            ' Repeat Header is disabled on detail groups, which have no head of their own.
            mMenuItem.Enabled = Not isDetail


            'Keep Group together
            mMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            mMenuItem.Text = RDCommon.GetTextFromBW("433", "Keep Group together", "", "", "", "")
            AddHandler mMenuItem.Click, AddressOf ContextMenuKeepGroupTogether
            mElementPropertiesMenu.Items.Add(mMenuItem)
            If KeepGroupTogether Then
                mMenuItem.Checked = True
            Else
                mMenuItem.Checked = False
            End If
            mMenuItem.Enabled = True
        End If

        'DeleteContent
        mMenuItem = New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
        mMenuItem.Text = RDCommon.GetTextFromBW("456", "Delete Contents", "", "", "", "") + "..."
        AddHandler mMenuItem.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(mMenuItem)
        pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))

        'Formatierung
        Dim lOptions As RDFormat = Me.ToolbarFormat
        Dim lCanEditText As Boolean = True
        ' Text style editing is offered only when some child has components to style.
        If Not HasComponents Then lCanEditText = False
        lOptions.CanEditTextStyle = lCanEditText

        If Not lOptions Is Nothing Then
            Dim lFormatMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
            lFormatMenu = lOptions.getContextMenuRestricted(True, lCanEditText, True)
            ' Items are moved one at a time from the front of the format menu. Each is removed
            ' from its source before being added here, and the loop ends when the source is empty.
            While lFormatMenu.ParentBarItem.Items.Count > 0
                Dim lFormatBarItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem = lFormatMenu.ParentBarItem.Items(0)
                lFormatMenu.ParentBarItem.Items.Remove(lFormatBarItem)
                pContextMenu.ParentBarItem.Items.Add(lFormatBarItem)
            End While
        End If

        'R - Trace
        If RDCommon.Trace.Recorder.RecordTrace Then
            ' The trace listener gets the block's position and this group's top row to identify
            ' the menu.
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "GROUP", CStr(GetCorrespondingBlock.PositionInCollection), CStr(GetCoordinates.Top), "X")
        End If
    End Sub

    Public Sub ContextMenuRepeatHeader(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Flips the flag and raises an element change with RedrawMode.None; the flag affects only
        ' the XML outputs.
        RepeatHeader = Not RepeatHeader
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
    End Sub

    Public Sub ContextMenuKeepGroupTogether(ByVal sender As Object, ByVal e As System.EventArgs)
        KeepGroupTogether = Not KeepGroupTogether
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
    End Sub

    Private Sub GenerateName()
        ' For example, Level 2 yields the shared prefix followed by " 2".
        Name = mNamePrefix & " " & CStr(Level)
    End Sub

    ''' <summary>
    ''' Lays the group out top-down and rebuilds its tree node. Top and left come from the caller,
    ''' and the right edge is the block's column count. For a grouping level, the head starts at
    ''' iTop and each detail element starts one row below the previous bottom, then the foot. For
    ''' example, a head on rows 5–6 and a child on 7–12 put the foot at 13, so the bottom is 13. A
    ''' detail group places its single section at iTop.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal iTop As Integer, ByVal iLeft As Integer)
        Dim lCoordinates As New RDCommon.GridCordinates
        Dim lIRDElement As IRD_Element
        Dim lMySection As RDSection
        Dim lGroup As RDGroup
        Dim lSection As RDSection

        If pTreeNode Is Nothing Then pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        ' Child nodes are cleared first so repeated layout does not duplicate them.
        pTreeNode.Nodes.Clear()
        If pGroupDimension IsNot Nothing Then
            ' The dimension text is appended only when the group has a dimension, which excludes
            ' level 0.
            pTreeNode.Text = Me.Name & ": " & pGroupDimension.Text
        Else
            pTreeNode.Text = Me.Name
        End If
        pTreeNode.Tag = Me
        pTreeNode.Font = New System.Drawing.Font(pTreeNode.Font.FontFamily, 10, FontStyle.Bold)
        RDReportCommon.SetNodeImage(pTreeNode, 433, 0, 0)

        pCoordinates.Top = iTop
        pCoordinates.Left = iLeft
        pCoordinates.Right = GetCorrespondingBlock.GetCols

        If isDetail = False Then
            If Not pHead Is Nothing Then
                pHead.setCoordinates(iTop, iLeft)
                lCoordinates = pHead.GetCoordinates
            End If

            If Not pDetails Is Nothing Then
                For Each lIRDElement In CType(pDetails, RDbElements).Values
                    lIRDElement.setCoordinates(lCoordinates.Bottom + 1, lCoordinates.Left)
                    lCoordinates = lIRDElement.GetCoordinates
                Next
            End If

            If Not pFoot Is Nothing Then
                pFoot.setCoordinates(lCoordinates.Bottom + 1, lCoordinates.Left)
                lCoordinates = pFoot.GetCoordinates
            End If

            pCoordinates.Bottom = lCoordinates.Bottom
        Else
            lSection = RDReportCommon.cRDSection(pDetails.Item(1))
            lSection.setCoordinates(iTop, iLeft)
            pCoordinates.Bottom = lSection.GetCoordinates.Bottom
        End If

        ' Tree children follow the same head, details, foot order as the layout.
        If Not pHead Is Nothing Then pTreeNode.Nodes.Add(pHead.GetTreenode)
        If isDetail = False Then
            For Each lGroup In CType(pDetails, RDGroups).Values
                pTreeNode.Nodes.Add(lGroup.GetTreenode)
            Next
        Else
            lMySection = RDReportCommon.cRDSection(pDetails.Item(1))
            pTreeNode.Nodes.Add(lMySection.GetTreenode)
        End If
        If Not pFoot Is Nothing Then pTreeNode.Nodes.Add(pFoot.GetTreenode)
        ' The computed rectangle is registered with the grid repository under this group.
        RDGridRepository.addItem(Me, pCoordinates)
    End Sub

    ''' <summary>
    ''' Produces a "Group" element carrying the IsDetail attribute, the base data and a Dimension
    ''' element holding the InfoObject (left empty without a dimension). RepeatHeader and
    ''' KeepGroupTogether are written only when True. The head section is wrapped in Head, detail
    ''' nodes are appended directly, and the foot is wrapped in Foot. Deserialize reads this same
    ''' layout.
    ''' </summary>
    Overrides Public ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim lGroupNode As XmlElement
            Dim lSubGroupNode As XmlElement
            Dim lElement As IRD_Element
            lGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("Group")
            lGroupNode.SetAttribute("IsDetail", isDetail.ToString)

            SerializeBase(lGroupNode)

            lSubGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("Dimension")
            If Not pGroupDimension Is Nothing Then lSubGroupNode.InnerText = pGroupDimension.InfoObject

            lGroupNode.AppendChild(lSubGroupNode)

            If pRepeatHeader Then
                lSubGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("RepeatHeader")
                lGroupNode.AppendChild(lSubGroupNode)
                lSubGroupNode.InnerText = pRepeatHeader.ToString
            End If
            If pKeepGroupTogether Then
                lSubGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("KeepGroupTogether")
                lGroupNode.AppendChild(lSubGroupNode)
                lSubGroupNode.InnerText = pKeepGroupTogether.ToString
            End If


            If Not pHead Is Nothing Then
                lSubGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("Head")
                lSubGroupNode.AppendChild(pHead.GetSerializedNode)
                lGroupNode.AppendChild(lSubGroupNode)
            End If

            For Each lElement In CType(pDetails, RDbElements).Values
                lGroupNode.AppendChild(lElement.GetSerializedNode)
            Next

            If Not pFoot Is Nothing Then
                lSubGroupNode = RDReportCommon.SerializeXMLDocument.CreateElement("Foot")
                lSubGroupNode.AppendChild(pFoot.GetSerializedNode)
                lGroupNode.AppendChild(lSubGroupNode)
            End If
            Return lGroupNode
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds a group from a "Group" element. The position is kept at least 1, the dimension is
    ''' resolved by name within the block's query, and the optional flags are parsed when present.
    ''' The head comes from the first Head/Section. IsDetail then decides whether Section or Group
    ''' children are read, and only the group branch restores a foot.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)

        DeserializeBase(iNode, iClone)
        If pPositionInCollection < 1 Then pPositionInCollection = 1
        pGroupDimension = RDReportCommon.GetDimensionByName(iNode.SelectSingleNode("Dimension").InnerText, GetCorrespondingBlock.Query.QueryID)
        If Not iNode.SelectSingleNode("RepeatHeader") Is Nothing Then
            pRepeatHeader = CBool(iNode.SelectSingleNode("RepeatHeader").InnerText)
        End If
        If Not iNode.SelectSingleNode("KeepGroupTogether") Is Nothing Then
            pKeepGroupTogether = CBool(iNode.SelectSingleNode("KeepGroupTogether").InnerText)
        End If

        Dim lXml As XmlNodeList
        lXml = iNode.SelectNodes("Head")
        If lXml.Count > 0 Then
            pHead = New RDSection(Me)
            pHead.Deserialize(lXml.Item(0).SelectSingleNode("Section"), iClone, Me)
        End If

        'Group hat "echte" Section
        If CBool(iNode.GetAttribute("IsDetail")) Then
            Dim lNode As XmlNode
            Dim lSection As RDSection
            pDetails = New RDSections
            ' Every Section child is restored in document order into the RDSections that marks
            ' this as a detail group.
            For Each lNode In iNode.SelectNodes("Section")
                lSection = New RDSection(Me)
                lSection.Deserialize(lNode, iClone, Me)
                pDetails.Add(lSection)
            Next
        Else
            'Group hat Groups
            pDetails = New RDGroups
            Dim lNode As XmlNode
            Dim lGroup As RDGroup
            lXml = iNode.SelectNodes("Group")
            For Each lNode In lXml
                Dim lElement As XmlElement = lNode
                lGroup = New RDGroup(Me)
                ' Each child group is restored recursively and registered in the block's Groups,
                ' as CreateFromQuery does.
                lGroup.Deserialize(lElement, iClone, Me)
                pDetails.Add(lGroup)
                ' Group in Query speichern
                GetCorrespondingBlock.Groups.Add(lGroup.Guid, lGroup)
            Next
            lXml = iNode.SelectNodes("Foot")
            If lXml.Count > 0 Then
                pFoot = New RDSection(Me)
                pFoot.Deserialize(lXml.Item(0).SelectSingleNode("Section"), iClone, Me)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the export XML. Only levels below the row dimension count produce a "group" element
    ''' named "g" plus the level. The deepest level instead appends its detail sections directly
    ''' into the parent's detail node. For example, level 1 with a dimension writes name "g1" and a
    ''' characname attribute.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As XmlElement)

        'Working only if Group is not at Level 3 (Cellgroup)
        If Level < GetCorrespondingBlock.Query.RowDimensions.Count Then

            Dim lGroupNode As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("group")
            lGroupNode.SetAttribute("name", "g" & Level)

            If Level <> 0 Then 'do not exist for Group Level 0
                lGroupNode.SetAttribute("characname", pGroupDimension.InfoObject)
            End If

            'keepGroupTogether
            'repeatHeaderOnNewPage
            Dim lSubNode As XmlElement
            Dim lSubSubNode As XmlElement

            If pRepeatHeader Then
                lSubNode = RDReportCommon.RIXMLDocument.CreateElement("repeatheaderonnewpage")
                lGroupNode.AppendChild(lSubNode)
                ' The flag is written as a child element named by the lowercased value, i.e.
                ' "true", because this runs only when the flag is True.
                lSubSubNode = RDReportCommon.RIXMLDocument.CreateElement(pRepeatHeader.ToString.ToLower)
                lSubNode.AppendChild(lSubSubNode)
            End If

            If pKeepGroupTogether Then
                lSubNode = RDReportCommon.RIXMLDocument.CreateElement("keepgrouptogether")
                lGroupNode.AppendChild(lSubNode)
                lSubSubNode = RDReportCommon.RIXMLDocument.CreateElement(KeepGroupTogether.ToString.ToLower)
                lSubNode.AppendChild(lSubSubNode)
            End If

            'Header: immer alle Elemente vorhanden, auch wenn keine Bänder
            If Not pHead Is Nothing Then
                pHead.Append_XML(lVersion, lGroupNode)
            Else
                ' A missing head still yields a header element with an empty band, so every
                ' exported group has both header and footer.
                lGroupNode.AppendChild(Get_Empty_HeadFoot_XML("header"))
            End If


            If Not pDetails Is Nothing Then
                Dim lSubGroupNode As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("detail")
                ' Child groups or detail sections are written inside one "detail" element.
                pDetails.Append_XML(lVersion, lSubGroupNode)
                lGroupNode.AppendChild(lSubGroupNode)
            End If

            'Footer: immer alle Elemente vorhanden, auch wenn keine Bänder
            If Not pFoot Is Nothing Then
                pFoot.Append_XML(lVersion, lGroupNode)
            Else
                ' A footer removed by Apply_ResultPosition or never created is exported as an
                ' empty band here.
                lGroupNode.AppendChild(Get_Empty_HeadFoot_XML("footer"))
            End If


            iParentNode.AppendChild(lGroupNode)
        Else
            pDetails.Append_XML(lVersion, iParentNode)
        End If

    End Sub

    ''' <summary>
    ''' Builds an element named after iType that holds one empty band named iType plus the level.
    ''' For example, "footer" at level 2 gives a footer element containing band "footer2".
    ''' </summary>
    Public Function Get_Empty_HeadFoot_XML(ByVal iType As String) As XmlElement
        Dim lSectionNode As XmlElement = RDReportCommon.RIXMLDocument.CreateElement(iType)
        Dim lBandNode As XmlElement = RDReportCommon.RIXMLDocument.CreateElement("band")
        lBandNode.SetAttribute("name", iType & Level)
        lSectionNode.AppendChild(lBandNode)
        Return lSectionNode
    End Function

#End Region
End Class
