Option Explicit On 

Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.selector
Imports com.sap.bi.et.selector.api
Imports com.sap.bi.et.ReportDesigner.RDReportCommon
Imports com.sap.bi.et.ReportDesigner.RDCommon
Imports System.ComponentModel.Component
Imports System.Linq
Imports System.Windows.Forms.Control
Imports System.Xml
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Collections
Imports system.Environment
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports Syncfusion.Windows.Forms

Public Class RDSection
    Inherits RDbElement
    Implements IRD_Section

    Private mRowPatterns As New RDRowpatterns
    Private mType As String
    Private pPagebreakBefore As Boolean
    Private pPageBreakAfter As Boolean
    Private pRowDimension As RDDimension

#Region " Constructors "

    ''' <summary>
    ''' The prefix is read once, when the class is first used. GenerateName appends the position, so
    ''' position 2 gives "Section 2" with the default text.
    ''' </summary>
    Shared mNamePrefix As String = RDCommon.GetTextFromBW("920", "Section", "", "", "", "")

    Public Sub New(ByVal iParent As IRD_Element)
        MyBase.New()


        'Set properties
        pParent = iParent
        ' A new section starts collapsed at position 1. Type, Level and row dimension are set
        ' later by CreateFromQuery or Deserialize.
        pExspandState = False
        pPositionInCollection = 1
    End Sub

#End Region

#Region " IRD_Section Implementation "

    ''' <summary>
    ''' Builds the section's format, name and row patterns from the block's query. Type and Level
    ''' are set before any pattern is created, because the RowDimensions lookup and the footer
    ''' handling in CreateRowPattern read them.
    ''' </summary>
    Public Sub CreateFromQuery(ByVal iSectiontype As String,
                               Optional ByVal iStructMember As RDMember = Nothing,
                               Optional ByVal iHierlevel As Boolean = False)
        Try
            Dim lRowMember As RDMember
            RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("036", "Building Section", "", "", "", ""), 1)

            Dim lBlock As RDBlock = GetCorrespondingBlock

            'Set Properties
            Select Case iSectiontype
                Case "header"
                    OwnFormat = New RDFormat(RDReportCommon.DefaultHeadCellStyle, RDReportCommon.DefaultHeadTextStyle).Clone
                Case "footer"
                    OwnFormat = New RDFormat(RDReportCommon.DefaultFootCellStyle, RDReportCommon.DefaultFootTextStyle).Clone
                Case "detail"
                    OwnFormat = New RDFormat(RDReportCommon.DefaultDetailCellStyle, RDReportCommon.DefaultDetailTextStyle).Clone
                Case Else
                    ' An unknown type only traces. The format is left unset, and the second Select
                    ' creates no row pattern.
                    Log.Trace.Fail("not in scope", "")
            End Select
            Me.Type = iSectiontype
            ' The section takes its parent's level and picks its row dimension by that level, so
            ' the level must be a valid index into the query's RowDimensions.
            Me.Level = Me.Parent.Level

            pRowDimension = lBlock.Query.RowDimensions(Me.Level)


            Select Case iSectiontype
                Case "header"
                    Me.Name = RDCommon.GetTextFromBW("085", "Group Header", "", "", "", "") & " " & Me.Level

                    ' Level 0 is the outer group: it gets a single plain pattern and ignores
                    ' iStructMember.
                    If Me.Level > 0 Then
                        ' Row Dimension (not outer group) start --------------------------------------------------
                        If Me.RowDimension.IsStructure = True Then
                            ' For a structure without a given member, one rule is built per
                            ' structure member.
                            If iStructMember Is Nothing Then
                                ' No information member or row pattern provided --> create all members
                                For Each lRowMember In Me.RowDimension.Members.Values
                                    CreateMemberRule(lRowMember)
                                Next
                            Else
                                CreateRowPattern(iStructMember)
                            End If
                        ElseIf Me.RowDimension.HierarchyActive Then
                            ' The hierarchy's user option decides between one rule per level and
                            ' one rule per node type.
                            CreateHierNodes(Me.RowDimension.Hierarchy.UserOptionIsLevel)

                        Else
                            CreateRowPattern(iStructMember)
                        End If
                        ' Row Dimension (not outer group) end --------------------------------------------------
                    Else
                        ' Row Dimension (outer group) start ----------------------------------------------------
                        CreateRowPattern(Nothing)
                    End If

                Case "footer"
                    Me.Name = RDCommon.GetTextFromBW("086", "Group Footer", "", "", "", "") & " " & Me.Level
                    If Me.Level > 0 Then
                        ' Row Dimension (not outer group) start --------------------------------------------------
                        If Me.RowDimension.IsStructure = True Then
                            If iStructMember Is Nothing Then
                                ' No information member or row pattern provided --> create all members
                                For Each lRowMember In Me.RowDimension.Members.Values
                                    CreateMemberRule((lRowMember))
                                Next
                            Else
                                CreateRowPattern(iStructMember)
                            End If
                        Else
                            ' A structure in the rows that comes after this dimension (higher
                            ' Posit) gets this footer's pattern built from the structure
                            ' dimension.
                            If lBlock.Query.ContainsStructureInRows Then
                                ' if subordinated to structure in rows only if STRUCTURE IS ABOUT ME
                                If lBlock.Query.RowsStructureDimension.Posit > Me.RowDimension.Posit Then
                                    CreateRowPattern(Nothing, False, lBlock.Query.RowsStructureDimension)
                                Else
                                    CreateRowPattern(iStructMember)
                                End If
                            Else
                                CreateRowPattern(iStructMember)
                            End If
                        End If
                        ' Row Dimension (not outer group) end --------------------------------------------------
                    Else
                        ' if subordinated to structure in rows only if STRUCTURE IS ABOUT ME
                        If lBlock.Query.ContainsStructureInRows Then
                            'Find out position of Structure
                            If lBlock.Query.RowsStructureDimension.Posit > 1 Then
                                ' At level 0, a footer pattern is built only when the structure is
                                ' not the first row dimension. With Posit 1, the footer stays
                                ' without a pattern.
                                CreateRowPattern(Nothing, False, lBlock.Query.RowsStructureDimension)
                            End If
                        Else
                            CreateRowPattern(Nothing)
                        End If
                    End If

                ' The detail area is built regardless of level, with the same rules as a group
                ' header but without the outer-group case.
                Case "detail"
                    Me.Name = RDCommon.GetTextFromBW("087", "Detail Area", "", "", "", "")
                    ' Row Dimension (not outer group) start --------------------------------------------------
                    If Me.RowDimension.IsStructure Then
                        If iStructMember Is Nothing Then
                            ' No information member or row pattern provided --> create all members
                            For Each lRowMember In Me.RowDimension.Members.Values
                                CreateMemberRule((lRowMember))
                            Next
                        Else
                            CreateRowPattern(iStructMember)
                        End If
                    ElseIf Me.RowDimension.HierarchyActive Then
                        'Member rules are created for al levels
                        CreateHierNodes(Me.RowDimension.Hierarchy.UserOptionIsLevel)
                    Else
                        CreateRowPattern(iStructMember)
                    End If
                    ' Row Dimension (not outer group) end --------------------------------------------------
            End Select

        Catch ex As Exception
            ' Any failure is logged and swallowed, so the section may be left with only part of
            ' its patterns.
            Log.Trace.Exception(ex, "Error when creating RDSection from Query.")
        End Try
    End Sub

    ''' <summary>
    ''' Level or node-type rules come first, then the leaf and rest rules. The expander is set last
    ''' so it sees every hierarchy pattern.
    ''' </summary>
    Private Sub CreateHierNodes(ByVal iCreateLevels As Boolean)

        ' Create row patterns for hierarchy levels
        If iCreateLevels Then
            CreateHierLevelRowpatterns()
        Else
            CreateHierNodeTypeRowpatterns()
        End If

        CreateHierExtraRowpatterns()
        ' Set Hierarchy Expander in related Template Row Pattern
        SetInitialHierarchyExpander()

    End Sub

    Private Sub CreateHierLevelRowpatterns()

        Dim lEntry As DictionaryEntry
        Dim lRowPattern As RDRowpattern

        For Each lEntry In Me.RowDimension.Hierarchy.Levels
            ' Existing rules are skipped, so repeating the menu command adds only the missing
            ' levels.
            If Me.CheckRuleExistence(lEntry.Key) Is Nothing Then
                ' The second constructor argument is True only in header sections.
                lRowPattern = New RDRowpattern(Me, IIf(Me.SectionType = "header", True, False))
                lRowPattern.HierNode = New RDHierNode()
                Log.Debug.Assert(IsNumeric(lEntry.Key), "Hier. Level is not integer!", "")
                ' The key must be numeric, because CheckRuleExistence compares level rules through
                ' CInt on it.
                lRowPattern.HierNode.Level = lEntry.Key
                lRowPattern.HierNode.Displaystring = lEntry.Value
                lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericMembernode)

                lRowPattern.IsRule = True
                ' Example: level 3 gives "Level_3" when the text lookup returns its default.
                lRowPattern.Name = RDCommon.GetTextFromBW("493", "Level", "", "", "", "") & "_" & lRowPattern.HierNode.Level.ToString
                ' Patterns are appended at Count + 1, after everything already present.
                mRowPatterns.InsertAt(lRowPattern, mRowPatterns.Count + 1)
            End If
        Next
    End Sub

    Private Sub CreateHierNodeTypeRowpatterns()
        Dim lEntry As DictionaryEntry
        Dim lRowPattern As RDRowpattern

        For Each lEntry In Me.RowDimension.Hierarchy.NodeTypes
            If Me.CheckRuleExistence(lEntry.Key) Is Nothing Then
                lRowPattern = New RDRowpattern(Me, IIf(Me.SectionType = "header", True, False))
                lRowPattern.HierNode = New RDHierNode()
                lRowPattern.HierNode.NodeKey = lEntry.Key
                lRowPattern.HierNode.Displaystring = lEntry.Value
                lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericMembernode)

                lRowPattern.IsRule = True
                ' Node-type rules are named after their node key, which is also what
                ' CheckRuleExistence matches them on.
                lRowPattern.Name = lRowPattern.HierNode.NodeKey
                mRowPatterns.InsertAt(lRowPattern, mRowPatterns.Count + 1)
            End If

        Next

    End Sub

    Private Sub CreateHierExtraRowpatterns()

        Dim lKey As String
        Dim lRowPattern As RDRowpattern

        ' Leaf and rest rules are keyed by the technical hierarchy name but display the hierarchy
        ' Name. Example: TechName "H1" gives the key "H1_Leaf".
        lKey = Me.RowDimension.Hierarchy.TechName + "_Leaf"
        If Me.CheckRuleExistence(lKey) Is Nothing Then
            lRowPattern = New RDRowpattern(Me, IIf(Me.SectionType = "header", True, False))
            lRowPattern.HierNode = New RDHierNode()
            lRowPattern.HierNode.NodeKey = lKey
            lRowPattern.HierNode.Displaystring = Me.RowDimension.Hierarchy.Name + "_Leaf"
            lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericLeaf)

            lRowPattern.IsRule = True
            lRowPattern.Name = lRowPattern.HierNode.NodeKey
            mRowPatterns.InsertAt(lRowPattern, mRowPatterns.Count + 1)
        End If

        lKey = Me.RowDimension.Hierarchy.TechName + "_Rest"
        If Me.CheckRuleExistence(lKey) Is Nothing Then
            lRowPattern = New RDRowpattern(Me, IIf(Me.SectionType = "header", True, False))
            lRowPattern.HierNode = New RDHierNode()
            lRowPattern.HierNode.NodeKey = lKey
            lRowPattern.HierNode.Displaystring = Me.RowDimension.Hierarchy.Name + "_Rest"
            lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericRest)

            lRowPattern.IsRule = True
            lRowPattern.Name = lRowPattern.HierNode.NodeKey
            mRowPatterns.InsertAt(lRowPattern, mRowPatterns.Count + 1)
        End If

    End Sub

    ' Create a new row pattern and insert in section
    Private Sub CreateRowPattern(Optional ByVal iStructMember As RDMember = Nothing, Optional ByVal iHierlevel As Boolean = False, Optional ByVal iRowsStructureDimension As RDDimension = Nothing)
        ' instantiate first without spliting
        Dim lRowPattern As New RDRowpattern(Me, False)

        'Create Layout information in row pattern

        ' case 1 t h i s   s e c t i o n    i s   a b o u t   s t r u c t u r e s  
        ' normal case next to simple info. rowpattern
        If iRowsStructureDimension IsNot Nothing Then
            ' A given structure dimension takes precedence over iStructMember.
            lRowPattern.CreateFromQuery(Nothing, False, iRowsStructureDimension)
            ' case 2   t h i s   s e c t i o n   d i s p l a y s   a   m e m b e r  
            ' normal case next to simple info. rowpattern
        ElseIf iHierlevel = False Then
            ' otherwise we do not need a new rowpattern
            '    ==============================================================================
            '    no more splitting rowpatterns. Else source <3713> would not work anymore:
            '    Member attributes are load from BEx, then rowpattern gets splitted. If the
            '    entities would reload all attributes when a rowaptern gets slpitted, all
            '    previous target keys would be destroyed and new target keys are created.
            '    Then the placement of the cells would get lost.
            '    In BEx an attribute cell is not bound to the placement of the text, because
            '    the text gets neglected during the report generation. In BEx the source <3713> works
            '    ==============================================================================
            '    NEW NEW: we do not support splitting anymore at all, so we don not have to
            '    check wheter to start a splitting, we can return in
            '    Rowpattern.splitt (without spliting)
            lRowPattern.CreateFromQuery(iStructMember, False, Nothing)
        End If

        ' A footer pattern becomes a conditional sum unless the query puts results on top.
        If Me.Type = "footer" Then
            If GetCorrespondingBlock.Query.Result_Position_Top Then

            Else
                ' iChangeSection False keeps ChangeToConditionalSum from inserting the pattern a
                ' second time; it is inserted below.
                ChangeToConditionalSum(lRowPattern, False)
            End If
        End If

        '2008-11-05=========================================================
        '  Add to Block information which new Rowpattern exists
        GetCorrespondingBlock.addRowPattern(lRowPattern)

        '2008-11-05=========================================================
        ' insert into section collection
        mRowPatterns.InsertAt(lRowPattern, mRowPatterns.Count + 1)

    End Sub


    Public Overrides Property Format() As RDFormat
        Get
            ' Create a new format instance for a section. Not possible:-(

            Dim lResult As RDFormat = Nothing
            ' In merged mode the section's own format is returned. Otherwise the result starts
            ' from a clone of the visible format, and each row pattern's format is added to it.
            If RDReportCommon.UseMergedFormating Then
                '2007-05-02=====================================================================
                ' section takes own formatting
                InitializeFormatIfNotYetDone()
                lResult = OwnFormat
                '2007-05-02=====================================================================
            Else
                ' section takes its child's formatting
                ' this way all childs always will have this formatting!
                lResult = VisibleFormat.Clone
            End If
            lResult.ClearGuids()
            If (RDReportCommon.UseMergedFormating = False) Then
                For Each lChild As DictionaryEntry In GetChildCollection
                    lResult.AddFormat(RDReportCommon.cRDRowPattern(lChild.Value).Format)
                Next
            End If
            Return lResult

        End Get
        Set(ByVal value As RDFormat)

            ' -> Note: Each row pattern will enqueue a paint event

            If RDReportCommon.UseMergedFormating Then
                '2007-05-02=====================================================================
                ' section takes own formatting
                ' Set the formatting using the own formatting variable, ...
                If value Is Nothing OrElse value.IsEmpty Then
                    ' A Nothing or empty value removes the own format rather than storing an empty
                    ' one.
                    OwnFormat = Nothing
                Else
                    ' ... but don't get a reference but cloned instance
                    OwnFormat = value.Clone
                End If
            Else
                ' section takes its child's formatting
                ' this way all childs always will have this formatting!
                For Each lChild As DictionaryEntry In GetChildCollection
                    ' Without merged formatting the section keeps no format of its own; the value
                    ' is pushed to every row pattern.
                    RDReportCommon.cRDRowPattern(lChild.Value).Format = value
                Next
            End If
            'Format und Format for ToolBarCommands sind im Typ bekannt, insofern muss sie auch pro Typ angewendet werden.
        End Set
    End Property

    '2006-01-24 grid lines
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            ' Create a new format instance for a section. Not possible:-(

            If RDReportCommon.UseMergedFormating Then
                '2007-05-02=====================================================================
                ' section takes own formatting
                InitializeFormatIfNotYetDone()
                ' Unlike Format, the merged case returns OwnFormat without clearing GUIDs.
                Return OwnFormat
                '2007-05-02=====================================================================
            Else
                ' section takes its child's formatting
                ' this way all childs always will have this formatting!
                Dim lResult As RDFormat = Me.ToolbarFormat(True).Clone
                lResult.ClearGuids()
                If (RDReportCommon.UseMergedFormating = False) Then
                    For Each lChild As DictionaryEntry In Me.GetChildCollection
                        lResult.AddFormat(RDReportCommon.cRDRowPattern(lChild.Value).FormatForToolbarCommands)
                    Next
                End If
                Return lResult
            End If

        End Get
    End Property


    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation,
                                           ByVal lStyle As RDCellStyle.eBorderStyle,
                                           ByVal lWidth As Integer,
                                           ByVal lColor As System.Drawing.Color,
                                           ByVal lPadding As Integer,
                                           Optional ByVal lUserDefinedBorderStyle As Boolean = True,
                                           Optional ByVal lUserDefinedBorderWidth As Boolean = True,
                                           Optional ByVal lUserDefinedBorderColor As Boolean = True,
                                           Optional ByVal lUserDefinedPadding As Boolean = True)

        Dim lRows As RDRows = Me.GetRows
        Select Case iBorderType
            ' Use RDRow' ApplyOuterBorder(type, ...) is not possible for now, because the method tries to retrieve the rows using 'me'(the instance of this section) as an entry point [this section is in a special state right now], ... so we'll do the work here:

            Case RDReportCommon.eBorderOrientation.Top
                ' Top borders go on the first row's cells and bottom borders on the last row's.
                ' Rows are indexed from 1, so Item(Count) is the last row.
                For Each lCell As RDCell In RDReportCommon.cRDRow(lRows.Item(1)).getCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Bottom
                For Each lCell As RDCell In RDReportCommon.cRDRow(lRows.Item(lRows.Count)).getCells.Values
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Left
                Dim lCell As RDCell
                For Each lRow As RDRow In lRows.Values
                    ' Left and right borders go on the first and last cell of every row.
                    lCell = RDReportCommon.cRDCell(lRow.getCells.Item(1))
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            Case RDReportCommon.eBorderOrientation.Right
                Dim lCell As RDCell
                For Each lRow As RDRow In lRows.Values
                    lCell = RDReportCommon.cRDCell(lRow.getCells.Item(lRow.getCells.Count))
                    lCell.Format.CellStyle.DefineBorder(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Next
            ' None and All both apply all four sides. Each recursive call passes a single side, so
            ' the recursion ends after one level.
            Case RDReportCommon.eBorderOrientation.None, RDReportCommon.eBorderOrientation.All
                Me.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Me.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Me.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Me.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
            Case Else
                Log.Trace.Fail("NI", "")
        End Select
    End Sub

    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation,
                                              ByVal lStyle As RDCellStyle.eBorderStyle,
                                              ByVal lWidth As Integer,
                                              ByVal lColor As System.Drawing.Color,
                                              ByVal lPadding As Integer,
                                              Optional ByVal lUserDefinedBorderStyle As Boolean = True,
                                              Optional ByVal lUserDefinedBorderWidth As Boolean = True,
                                              Optional ByVal lUserDefinedBorderColor As Boolean = True,
                                              Optional ByVal lUserDefinedPadding As Boolean = True)
        ' ability only the vertical ist left over. horizontal are Border to top
        ' so we can skip iBorderType

        ' -> Note: Each row pattern will enqueue a paint event

        Dim lRows As RDRows = Me.GetRows
        For Each lRow As RDRow In lRows.Values
            ' The requested orientation is ignored. Every row gets its internal Right borders,
            ' which are the vertical lines between cells.
            lRow.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Right, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
        Next

    End Sub

    '2007-01-26=====================================================================
    ' Get Pagebreak After Attribute from First Rowpattern
    Public Property PageBreakAfter() As Boolean
        Get
            ' The first row pattern's flag wins whenever one exists. The stored field is used only
            ' when RowPatterns(1) yields Nothing, so setting this property has no visible effect
            ' on a section that has patterns.
            If Me.RowPatterns(1) IsNot Nothing Then
                Return RDReportCommon.cRDRowPattern(Me.RowPatterns(1)).PageBreakAfter
            Else
                Return pPageBreakAfter
            End If
        End Get
        Set(ByVal Value As Boolean)
            pPageBreakAfter = Value
        End Set
    End Property
    '2007-01-26=====================================================================

    '2007-01-26=====================================================================
    ' Get Pagebreak Before Attribute from First Rowpattern
    Public Property PageBreakBefore() As Boolean
        Get
            ' Same rule as PageBreakAfter: the first row pattern's flag wins, and the field counts
            ' only when there is no first pattern.
            If Me.RowPatterns(1) IsNot Nothing Then
                Return RDReportCommon.cRDRowPattern(Me.RowPatterns(1)).PageBreakBefore
            Else
                Return pPagebreakBefore
            End If
        End Get
        Set(ByVal Value As Boolean)
            pPagebreakBefore = Value
        End Set
    End Property
    '2007-01-26=====================================================================

#End Region

#Region " Public IRD_ELement interface "
    ' Get or set the rules : only dynamic case
    Public Property Rules() As RDRules Implements IRD_Section.Rules
        Get
            ' rules can be held in the detail section and in the dynamically created section from a group.
            ' to hold it in row pattern and not section is wrong because the Size of a row pattern is fixed.
            ' the Size holding of detail section and in dynamically created section from a group are the same.
            Return Nothing
        End Get
        Set(ByVal Value As RDRules)

        End Set
    End Property

    Public Overrides Property Height() As Integer
        Get
            ' -1 means a section has no height of its own; the setter ignores the value.
            Return -1
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

    Public Overrides Property Width() As Integer
        Get
            ' -1 means a section has no width of its own; the setter ignores the value.
            Return -1
        End Get
        Set(ByVal Value As Integer)
            Log.Debug.Fail("not applicable", "")
        End Set
    End Property

#End Region

#Region " Public Members "

    'Collection of Row patterns in this section
    'we do not need to serialize "IsUnbounded" because it is only valid if the 
    '"global unbounded" state, which is containded in the querydata is set
    Public Property RowPatterns() As RDRowpatterns Implements IRD_Section.RowPatterns
        Get
            Return mRowPatterns
        End Get
        Set(ByVal Value As RDRowpatterns)
            mRowPatterns = Value
        End Set
    End Property


    Public Property Type() As String Implements IRD_Section.Type
        Get
            Return mType
        End Get
        Set(ByVal Value As String)
            mType = Value
        End Set
    End Property

    Public ReadOnly Property RowDimension() As RDDimension
        Get
            Return pRowDimension
        End Get
    End Property

    Public Overrides ReadOnly Property GetRows() As RDRows
        Get
            '2007-05-17=====================================================================
            ' this implementation works for both cases, with and wihout multiple  rows
            Dim lResult As New RDRows
            Dim lRowPattern As RDRowpattern
            ' Rows come in row pattern order, which the border code relies on for the first and
            ' last row. Patterns without rows are skipped.
            For Each lRowPattern In RowPatterns.Values
                If lRowPattern.GetRows IsNot Nothing Then
                    lResult.Add(lRowPattern.GetRows)
                End If
            Next
            Return lResult
        End Get
    End Property

    ' for explorer window
    Overrides ReadOnly Property getDetailType() As String
        Get
            Return mType

        End Get
    End Property

    ' typ of the object for graphical output in the navigator. Abstract to provide guaranting implementation
    Public Overrides ReadOnly Property GetTypeofMe() As System.Type
        Get
            Return GetType(RDSection)
        End Get
    End Property

#End Region

#Region " Public RDbElement implementation "


    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Me.Type
        End Get
    End Property

    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements

        ' GetChildCollection is used to get the collection which contains the element itself, but his parent?
        ' confusing!

        ' Get the Collection which holds all element like the own, but DIFFERENT from parents collection
        ' It is the collection on 1st level under Parent

        Get
            ' This is the same collection instance as RowPatterns, so a change through either one
            ' affects the section.
            Return mRowPatterns

        End Get
    End Property

    Public Overrides ReadOnly Property GetTreenode() As Syncfusion.Windows.Forms.Tools.TreeNodeAdv
        Get
            Return pTreeNode
        End Get
    End Property

#End Region

#Region "RDbElement Attributes"

    Public Overrides ReadOnly Property CanFormat() As Boolean
        Get

            Return True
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

    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get

            Dim lReturn As Boolean
            For Each lChild As DictionaryEntry In Me.GetChildCollection
                ' An empty section reports False. OrElse stops querying children after the first
                ' True.
                lReturn = lReturn OrElse RDReportCommon.cRDbElement(lChild.Value).HasComponents
            Next
            Return lReturn

        End Get
    End Property

    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get

            Dim lReturn As Boolean
            For Each lChild As DictionaryEntry In Me.GetChildCollection
                lReturn = lReturn OrElse RDReportCommon.cRDbElement(lChild.Value).HasMergedCells

            Next
            Return lReturn

        End Get
    End Property

#End Region

#Region "Contextmenu Stuff"

    Friend Overrides Sub CreateContextMenu()
        Dim lMerge As Boolean = False
        Dim lAddRowPattern As BarItem = Nothing
        pContextMenu = New PopupMenu
        pContextMenu.ParentBarItem = New ParentBarItem("")


        If RDCommon.DebugMode Then
            Dim lBar As BarItem = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(lBar)
            pContextMenu.ParentBarItem.Items.Add(New BarItem("-"))
        End If

        ' Insert Row Pattern is offered only when the section has no row patterns.
        If Not RowPatterns Is Nothing Then
            If RowPatterns.Count = 0 Then
                'This section contains no rowpatterns, so we add the possibility to add a new one here.
                lMerge = True
            End If
        Else
            lMerge = True
        End If
        If lMerge Then
            lAddRowPattern = New BarItem
            lAddRowPattern.Text = RDCommon.GetTextFromBW("002", "Insert Row Pattern", "", "", "", "")
            pContextMenu.ParentBarItem.Items.Add(lAddRowPattern)
            AddHandler lAddRowPattern.Click, AddressOf Me.CreateDefaultRowpattern
            pContextMenu.ParentBarItem.Items.Add(New BarItem("-"))
        End If

        ' Conditional formatting ...
        If Me.GetCorrespondingBlock.Query IsNot Nothing _
        AndAlso Me.GetCorrespondingBlock.Query.QueryType = RDQuery.eQueryType.Dynamic _
        AndAlso Me.Level > 0 _
        AndAlso Not Me.RowDimension.IsStructure Then

            ' Conditional formatting is offered only for dynamic queries, below the outer group,
            ' on a non-structure dimension. This matches the Level check in ContextMenuCreateRule.
            lAddRowPattern = New BarItem
            lAddRowPattern.Text = RDCommon.GetTextFromBW("370", "Conditional Formatting ...", "", "", "", "")
            lAddRowPattern.ImageList = RDCommon.GlobalImageList
            lAddRowPattern.ImageIndex = 441
            pContextMenu.ParentBarItem.Items.Add(lAddRowPattern)
            AddHandler lAddRowPattern.Click, AddressOf Me.ContextMenuCreateRule

            ' Add groups for each level or for each type of node
            If Me.RowDimension.HierarchyActive Then
                Dim lHierMenu As New ParentBarItem(RDCommon.GetTextFromBW("293", "Hierarchy", "", "", "", ""))
                lHierMenu.ImageList = RDCommon.GlobalImageList
                lHierMenu.ImageIndex = 90

                ' Add rules for each level
                lAddRowPattern = New BarItem(RDCommon.GetTextFromBW("295", "Insert Row Patterns for Hierarchy Levels", "", "", "", ""))
                lHierMenu.Items.Add(lAddRowPattern)
                AddHandler lAddRowPattern.Click, AddressOf Me.ContextMenuAddHierLevels

                ' Add rules for each type of node
                lAddRowPattern = New BarItem(RDCommon.GetTextFromBW("294", "Insert Row Patterns for Types of Hierarchy Node", "", "", "", ""))
                lHierMenu.Items.Add(lAddRowPattern)
                AddHandler lAddRowPattern.Click, AddressOf Me.ContextMenuAddHierNodeTypes

                pContextMenu.ParentBarItem.Items.Add(lHierMenu)

            End If

            pContextMenu.ParentBarItem.Items.Add(New BarItem("-"))
        End If


        ' Delete content
        lAddRowPattern = New BarItem

        lAddRowPattern.Text = RDCommon.GetTextFromBW("456", "Delete Contents", "", "", "", "") + "..."
        AddHandler lAddRowPattern.Click, AddressOf Me.ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lAddRowPattern)

        pContextMenu.ParentBarItem.Items.Add(New BarItem("-"))

        Dim lToolbarFormat As RDFormat = Me.ToolbarFormat(True)
        Dim lCanEditTextStyle As Boolean
        lCanEditTextStyle = True
        ' The text style is editable only when some row pattern has components.
        If Not HasComponents Then lCanEditTextStyle = False
        lToolbarFormat.CanEditTextStyle = lCanEditTextStyle
        If Not lToolbarFormat Is Nothing Then
            Dim lFormatContextMenu As PopupMenu
            lFormatContextMenu = lToolbarFormat(True, lCanEditTextStyle, True)

            ' Items are moved one at a time from the format menu. Taking index 0 after each
            ' removal empties that menu without skipping items.
            Do While lFormatContextMenu.ParentBarItem.Items.Count > 0
                Dim lItem As BarItem
                lItem = lFormatContextMenu.ParentBarItem.Items.Item(0)
                lFormatContextMenu.ParentBarItem.Items.Remove(lItem)
                Me.pContextMenu.ParentBarItem.Items.Add(lItem)

            Loop
        End If

        If RDCommon.Trace.Recorder.RecordTrace Then RDCommon.Trace.Recorder.AddTraceListener(Me.pContextMenu, "SECTION", Me.GetCorrespondingBlock.PositionInCollection.ToString, Me.GetCoordinates.Top.ToString, "X")

    End Sub

    ' Context menu call to create a rule row pattern
    Sub ContextMenuCreateRule(ByVal sender As Object, ByVal eArgs As System.EventArgs)
        ' Hierarchy member are taken from Members collection to avoid unit test 
        ' calling the read member function  which is in the model

        ' Creation of rules is only allowed for data cells (level < 0)
        If Me.Level < 1 Then Exit Sub

        ' In unit-test mode the member comes from the test input instead of the selector dialog.
        Dim lRowMember As RDMember
        If Log.Trace.UnitTestsMode Then

            'Enhancement 21281
            Dim lInputString As String = Log.Trace.Unit.InputString

            ' The input must be a text and a member key separated by one backslash. Example:
            ' "North\N01" gives text "North" and key "N01". Any other number of parts throws.
            Dim lSplitItems() As String = lInputString.Split("\"c)
            If lSplitItems.Length = 2 Then
                lRowMember = New RDMember(Me.pRowDimension, lSplitItems(0), lSplitItems(1))
            Else
                Throw New Exception("incorrect unit test input")
            End If

        Else

            ' One logon attempt is made. If the connection is still missing, the handler exits
            ' without a message.
            If CommunicationFactory.Connected = False Then
                CommunicationFactory.LogOn(Nothing, False, BExSAPConnection.BExDebugLevel.None)
            End If
            If CommunicationFactory.Connected = False Then Exit Sub
            lRowMember = SelectDimensionMember(Me.pRowDimension, Me.GetCorrespondingBlock.Query.InfoCube)
        End If

        ' A cancelled or failed selection yields Nothing and ends the handler.
        If lRowMember Is Nothing Then Exit Sub

        ' Check if rule already exists
        Dim lRowPattern As RDRowpattern = Me.CheckRuleExistence(lRowMember.Member)
        If lRowPattern IsNot Nothing Then
            ' Answering No keeps the existing rule. Yes deletes it before the new one is built, so
            ' two rules for the same member never coexist.
            If Message.QuestionYesNo("", RDCommon.GetTextFromBW("604", "Do you want to overwrite the existing conditional formatting?", "", "", "", "")) = MsgBoxResult.No Then
                Exit Sub
            Else
                Me.DeleteRowPattern(lRowPattern)
            End If
        End If

        Dim lWasSuppressed As Boolean = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True

        If Me.RowDimension.HierarchyActive Then
            ' if Hierarchy create hiernode 
            lRowPattern = New RDRowpattern(Me, IIf(Me.SectionType = "header", True, False))
            lRowPattern.HierNode = New RDHierNode()
            lRowPattern.HierNode.NodeKey = lRowMember.Dimension.InfoObject
            lRowPattern.HierNode.NodeValue = lRowMember.Member
            lRowPattern.HierNode.Displaystring = lRowMember.Text
            lRowPattern.CreateGenericRowPattern(RDRowpattern.eGenericRowPatternType.GenericMembernode)
            ' Alignment uses the pattern that is first before the new rule is inserted at position
            ' 1 below. Swapping these steps would align the rule to itself.
            lRowPattern.AlignCellsAfterInsertRow(RDReportCommon.cRDRowPattern(Me.RowPatterns.Item(1)))

            lRowPattern.IsRule = True
            ' Example: info object "DIM" and member "M1" give the name "DIM_M1".
            lRowPattern.Name = lRowMember.Dimension.InfoObject + "_" + lRowMember.Member
            Me.RowPatterns.InsertAt(lRowPattern, 1)
        Else
            Me.CreateMemberRule(lRowMember)
        End If

        ' The previous suppression state is restored rather than set to False, so a caller that
        ' had events suppressed keeps them suppressed.
        RDCommon.SuppressEvents = lWasSuppressed

        ' A change notice without redraw comes first. The full redraw follows only after the merge
        ' information is rebuilt.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me.GetCorrespondingBlock, Nothing)

        ' A pattern spanning several rows appears once per row, so patterns are collected without
        ' duplicates before merge information is updated for the whole block.
        Dim lRowPatterns As New RDRowpatterns
        Dim lRows As RDRows = Me.GetCorrespondingBlock.GetRows
        Dim lRow As RDRow
        For Each lRow In lRows.Values
            If Not lRowPatterns.ContainsValue(lRow.GetRowPattern) Then lRowPatterns.Add(lRow.GetRowPattern)
        Next
        lWasSuppressed = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        lRowPatterns.UpdateMergeInformation()
        RDCommon.SuppressEvents = lWasSuppressed

        ' Update merge information
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.All, Me.GetCorrespondingBlock, Nothing)


    End Sub

    ' Context menu call to create a row pattern for each level of hierarchy
    Sub ContextMenuAddHierLevels(ByVal sender As Object, ByVal eArgs As System.EventArgs)

        ' Suppression is switched off unconditionally afterwards, not restored to its earlier
        ' state.
        RDCommon.SuppressEvents = True

        ' Generate rule for each level
        Me.CreateHierNodes(True)

        RDCommon.SuppressEvents = False

        ' Display new rules
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Me.GetCorrespondingBlock, Nothing)

    End Sub

    ' Context menu call to create a row pattern for each type of node
    Sub ContextMenuAddHierNodeTypes(ByVal sender As Object, ByVal eArgs As System.EventArgs)

        ' As above, suppression ends as False whatever it was before.
        RDCommon.SuppressEvents = True

        ' Generate rule for each type of node
        Me.CreateHierNodes(False)

        RDCommon.SuppressEvents = False

        ' Display new rules
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Me.GetCorrespondingBlock, Nothing)

    End Sub

    ''' <summary>
    ''' Returns the first rule pattern matching the key, skipping non-rule patterns and conditional
    ''' sums. Member rules compare the struct member key, node-type rules (HierNode.Level below 0)
    ''' compare the node key (hierarchy member rules the node value), and level rules compare the
    ''' numeric level.
    ''' </summary>
    Private Function CheckRuleExistence(ByVal iKey As String) As RDRowpattern
        Dim lRowPattern As RDRowpattern

        For Each lRowPattern In Me.RowPatterns.Values

            If lRowPattern.IsRule AndAlso Not lRowPattern.IsConditionalSum Then

                ' For rules base on member
                If Not lRowPattern.isHierNode Then

                    ' Member rules are compared as strings against whatever key is passed, numeric
                    ' level keys included.
                    If lRowPattern.StructMember.Member = iKey Then
                        Return lRowPattern
                    End If

                ElseIf lRowPattern.HierNode.Level < 0 Then
                    ' For type of node rules, and member rules of a hierarchy (their member is the
                    ' node value)

                    If lRowPattern.HierNode.NodeKey = iKey OrElse lRowPattern.HierNode.NodeValue = iKey Then
                        Return lRowPattern
                    End If
                ElseIf IsNumeric(iKey) Then
                    ' For level rules

                    If lRowPattern.HierNode.Level = CInt(iKey) Then
                        Return lRowPattern
                    End If
                End If

            End If
        Next

        Return Nothing

    End Function

    ' Get information member for current rule or from   a Rowpattern
    Private Function SelectDimensionMember(ByVal iDimension As RDDimension, ByVal iInfoCube As String) As RDMember

        Dim lSelector As ISelContext
        Dim lRowMember As RDMember

        Dim lName As String = ""

        Dim lSelectedValue As ISelFullSelectedValue

        Dim lSelDialog As BExSelectorDialog.SelUIDialog

        ' Structures never open the selector and always return Nothing.
        If iDimension.IsStructure = False Then

            Try
                ' Show member selector
                lSelDialog = New BExSelectorDialog.SelUIDialog

                ' Hierarchies open a flat hierarchy selector on the active hierarchy name. Other
                ' dimensions open a flat member list.
                If iDimension.HierarchyActive Then
                    lSelector = SELContextFactory.GetDefaultContext(SELTCaller.eDESIFromQuery, iDimension.InfoObject, iInfoCube, iDimension.Hiername, "", DateTime.MinValue, "", "")
                    lSelector.SelectorType = SELTSelectorType.eFlatHier
                Else
                    lSelector = SELContextFactory.GetDefaultContext(SELTCaller.eDESIFromQuery, iDimension.InfoObject, iInfoCube)
                    lSelector.SelectorType = SELTSelectorType.eFlatMember
                    lSelector.SelectionObject.ReadMode = SELTReadMode.eSelect
                End If

                lSelDialog.SelectorContext = lSelector
                If lSelDialog.ShowSelector = True Then

                    If lSelDialog.Selections Is Nothing Then Exit Function

                    ' Only the first selected value is used, because the loop returns on its first
                    ' pass. An empty selection list falls through and returns Nothing.
                    For Each lSelectedValue In lSelDialog.Selections
                        If lSelectedValue.ValueLowText IsNot Nothing Then
                            lName = lSelectedValue.ValueLowText
                        End If
                        ' The display text falls back to the external value when no text is
                        ' delivered. The internal value becomes the member key.
                        If lName = "" Then lName = lSelectedValue.ValueLowExt

                        lRowMember = New RDMember(iDimension, lName, lSelectedValue.ValueLowInt)

                        If RDCommon.Trace.Recorder.RecordTrace Then
                            RDCommon.Trace.Recorder.AddTraceInfo(lName & "\" & lSelectedValue.ValueLowInt)
                        End If

                        Return lRowMember
                    Next
                Else

                    Log.Push(Log.Level.Code, "ShowSelector = False", Nothing)

                End If
            Catch ex As Exception
                ' Selector errors are logged, and the function returns Nothing.
                Log.Trace.Exception(ex, RDCommon.GetTextFromBW("721", "Error in Selector", "", "", "", ""))
            End Try

        Else
            ' Create rules for each member of the structure
            Return Nothing
        End If

        Return Nothing

    End Function


    ' Creates row pattern for member provided
    Private Sub CreateMemberRule(ByVal iMember As RDMember)

        'Create a dynamic block
        Dim lBlock As New RDBlock("dynamic")
        ' The member's pattern is produced by running a throwaway dynamic block and group through
        ' CreateFromQuery. Only the first pattern of the matching section is kept.
        Dim lGroup As New RDGroup(lBlock)
        Dim lSection As RDSection = Nothing
        Dim lRowPattern As RDRowpattern
        Dim lTmpRowPattern As RDRowpattern

        ' Get a copy for local use, output from selector is passed to other threads
        Dim lRowMember As New RDMember(Me.pRowDimension, iMember.Text, iMember.Member)

        'Set the queryID of the block to the one of the original block
        lBlock.SetQueryID(Me.GetCorrespondingBlock.Query.QueryID)

        ' Create group from query  information 
        lGroup.CreateFromQuery(Me.Level, lRowMember, False)

        'Delete formatting instance of the created group,block and section.
        lGroup.OwnFormat = Nothing
        ' The temporary group, block and section are unregistered by GUID and their formats
        ' dropped; only the harvested pattern stays.
        RDReportCommon.Elements_Remove(lGroup.Guid)

        lBlock.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(lBlock.Guid)

        ' Select related section from group created
        If Me.Type = "detail" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetDetails.Item(1))
        ElseIf Me.Type = "header" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetHead)
        ElseIf Me.Type = "footer" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetFoot)
        Else
            Log.Debug.Fail("not a dynamic section", "")
        End If

        ' An unknown section type leaves lSection Nothing, and no rule is created.
        If lSection Is Nothing Then
            Exit Sub
        End If

        ' The harvested pattern is taken as the first child of the temporary section, before that
        ' section is unregistered.
        lTmpRowPattern = RDReportCommon.cRDRowPattern(lSection.GetChildCollection.Item(1))
        lSection.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(lSection.Guid)
        lSection = Nothing

        'Set the properies for the rule
        lTmpRowPattern.OwnFormat = Nothing
        lTmpRowPattern.IsRule = True
        ' The pattern is reparented to this section before it is inserted.
        lTmpRowPattern.Parent = Me
        lTmpRowPattern.Name = iMember.Text

        ' For a plain dimension, the rule is aligned to the current first pattern, copies that
        ' pattern's first row height and goes to position 1. This needs the section to already
        ' hold a pattern. For a structure, the rule is appended at the end without alignment.
        If Not Me.RowDimension.IsStructure Then
            'Add the rule to this section
            Log.Debug.Assert(Not RDReportCommon.cRDRowPattern((Me.RowPatterns.Item(1))) Is Nothing, "No information provided", "")
            lRowPattern = RDReportCommon.cRDRowPattern(Me.RowPatterns.Item(1))
            ' add row pattern
            lTmpRowPattern.AlignCellsAfterInsertRow(lRowPattern)
            Dim lSuppress As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            RDReportCommon.cRDRow(lTmpRowPattern.GetRows.Item(1)).Height = RDReportCommon.cRDRow(lRowPattern.GetRows.Item(1)).Height
            RDCommon.SuppressEvents = lSuppress
            mRowPatterns.InsertAt(lTmpRowPattern, 1)

        Else
            mRowPatterns.InsertAt(lTmpRowPattern, mRowPatterns.Count + 1)
        End If

        ' Temporary solution
        GetCorrespondingBlock.RowPatterns.Add(lTmpRowPattern.Guid, lTmpRowPattern)

    End Sub

    ''' <summary>
    ''' Menu handler for an empty section. It builds a throwaway dynamic block and group at this
    ''' level, takes the first pattern of the matching section, adopts it as the default pattern and
    ''' discards the temporary elements.
    ''' </summary>
    Private Sub CreateDefaultRowpattern(ByVal sender As Object, ByVal eArgs As System.EventArgs)

        'Create a dynamic block
        Dim lBlock As New RDBlock("dynamic")
        Dim lGroup As New RDGroup(lBlock)
        Dim lSection As RDSection
        Dim lTmpRowPattern As RDRowpattern
        Dim lSuppress As Boolean = RDCommon.SuppressEvents
        ' Events stay suppressed until the pattern is aligned and registered with the block. The
        ' previous state is restored afterwards.
        RDCommon.SuppressEvents = True

        'Set the queryID of the block to the one of the original block
        lBlock.SetQueryID(Me.GetCorrespondingBlock.Query.QueryID)

        ' Create group from query  information 
        lGroup.CreateFromQuery(Me.Level, Nothing, False)

        'Delete formatting instance of the created group,block and section.
        lGroup.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(lGroup.Guid)

        lBlock.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(lBlock.Guid)

        ' Select related section from group created
        If Me.Type = "detail" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetDetails.Item(1))
        ElseIf Me.Type = "header" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetHead)
        ElseIf Me.Type = "footer" Then
            lSection = RDReportCommon.cRDSection(lGroup.GetFoot)
        Else
            Log.Debug.Fail("what now", "")
            lSection = Nothing
        End If

        'Select the rowpattern and set it as the default rowpattern by setting isRule to false
        lTmpRowPattern = RDReportCommon.cRDRowPattern(lSection.RowPatterns.Item(1))
        ' IsRule False makes this the pattern GetDefaultRowPattern returns, unless an earlier
        ' non-rule pattern precedes it.
        lTmpRowPattern.IsRule = False
        lTmpRowPattern.Parent = Me

        mRowPatterns.InsertAt(lTmpRowPattern, mRowPatterns.Count + 1)

        ' delete section and free memory
        lSection.OwnFormat = Nothing
        RDReportCommon.Elements_Remove(lSection.Guid)
        lSection = Nothing

        ' Temporary solution
        Dim lRefRP As RDRowpattern = Nothing

        ' A template is sought in the nearest enclosing group first, walking from Level - 1 down
        ' to 0. The first group with a header pattern, or failing that a footer pattern, wins.
        For lIndex As Integer = Me.Level - 1 To 0 Step -1
            lRefRP = Me.GetTemplateRP(lIndex)
            If lRefRP IsNot Nothing Then
                Exit For
            End If

        Next

        'makes sure that no actual headers are ignored (taken from detail if necessary)
        If lRefRP Is Nothing Then
            ' GetByIndex is 0-based, so this takes the first pattern registered with the block.
            lRefRP = RDReportCommon.cRDRowPattern(GetCorrespondingBlock.RowPatterns.GetByIndex(0))
        End If

        lTmpRowPattern.AlignCellsAfterInsertRow(lRefRP)

        ' Cells whose style context differs from the pattern's format are relinked to that format.
        ' Cells already using it are left as they are.
        For Each lCell As RDCell In lTmpRowPattern.GetCells.Values
            ' we'll take care of the shared static formats (in color, font, etc...):
            ' if the cell get's linked to the same shared format as its related row pattern
            ' (with this code we change the links only for those cells which don't use links already...)
            If lCell.Format.CellStyle.StyleContext <> lTmpRowPattern.Format.StyleContext Then lCell.Format = lTmpRowPattern.Format
        Next
        ' Temporary solution
        GetCorrespondingBlock.RowPatterns.Add(lTmpRowPattern.Guid, lTmpRowPattern)

        RDCommon.SuppressEvents = lSuppress
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me.GetCorrespondingBlock, Nothing)

        '12.12.05==================================================================================
        '2005-12-13===================================================================================
        ' i think the whole code in thie method it useless, because we never catch from outside here, so the opration will be exeuted in RDRowpatterns Method UpdateMergeInformation
        Dim lSections As New RDRowpatterns

        Dim lRows As RDRows = Me.GetCorrespondingBlock.GetRows
        Dim lRow As RDRow
        For Each lRow In lRows.Values
            If lSections.ContainsValue(lRow.GetRowPattern) = False Then
                lSections.Add(lRow.GetRowPattern)
            End If
        Next
        lSuppress = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        lSections.UpdateMergeInformation()
        RDCommon.SuppressEvents = lSuppress

        ' Update merge information
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.All, Me.GetCorrespondingBlock, Nothing)

        ' 12.12.05==================================================================================
        '================================
    End Sub

    ' Checks whether or not to create a conditional sum row pattern. If section changes, add to section too
    Public Sub ChangeToConditionalSum(ByVal iCondSumRP As RDRowpattern, ByVal iChangeSection As Boolean)

        ' Below the SP10 backend level the pattern is left unchanged: it is neither a rule nor a
        ' conditional sum.
        If Not Info.Backend.isMinimumSP10 Then
            Return
        End If

        iCondSumRP.IsRule = True
        iCondSumRP.IsConditionalSum = True

        If Me.Level = 0 Then
            iCondSumRP.Name = "Total"
        Else
            iCondSumRP.Name = "Result"
        End If

        ' With iChangeSection, the pattern is reparented and appended here. Otherwise the caller
        ' inserts it.
        If iChangeSection Then
            iCondSumRP.Parent = Me
            RowPatterns.InsertAt(iCondSumRP, mRowPatterns.Count + 1)
        End If

    End Sub

    Private Function GetTemplateRP(ByVal iLevel As Integer) As RDRowpattern

        Dim lRefRP As RDRowpattern = Nothing

        ' Returns Nothing when the block has no group at this level. A header without a first
        ' pattern falls back to the footer's.
        Dim lRefGroup As RDGroup = Me.GetCorrespondingBlock.GetGroupByLevel(iLevel)
        If lRefGroup IsNot Nothing Then
            lRefRP = RDReportCommon.cRDRowPattern(lRefGroup.GetHead.RowPatterns.Item(1))
            If lRefRP Is Nothing Then
                lRefRP = RDReportCommon.cRDRowPattern(lRefGroup.GetFoot.RowPatterns.Item(1))
            End If
        End If

        Return lRefRP

    End Function

    ' Deserialize object and all its child elements
    'we do not need to deserialize "IsUnbounded" because it is only valid if the 
    '"global unbounded" state, which is containded in the querydata is set
    Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)

        DeserializeBase(iNode, iClone)
        ' Stored positions below 1 are raised to 1, matching the 1-based indexing used for row
        ' patterns.
        If pPositionInCollection < 1 Then pPositionInCollection = 1

        ' SelectSingleNode returns Nothing for a missing Type or RowDimension node, and reading
        ' InnerText then throws. RowDimension is resolved through the block's query, so that query
        ' must be loaded before this runs.
        Me.Type = iNode.SelectSingleNode("Type").InnerText
        pRowDimension = RDReportCommon.GetDimensionByName(iNode.SelectSingleNode("RowDimension").InnerText, Me.GetCorrespondingBlock.Query.QueryID)

        ' Repair format for older deserialization (only cell style is relevant)
        If OwnFormat IsNot Nothing Then
            If Not OwnFormat.HasCellStyle Then
                Log.Debug.Fail("Section has to have cell style", "")
            End If
        End If

        ' Repair format for older deserialization (only text style is relevant)
        If OwnFormat IsNot Nothing Then
            ' A format without a text style gets a clone of the default for the section type. Page
            ' headers and footers use the group header and footer defaults, and any other type
            ' takes the detail default. Each clone is registered in RDFormats before it is
            ' attached.
            If Not OwnFormat.HasTextStyle Then
                Dim lTextStyle As RDTextStyle
                Select Case Me.Type
                    Case "header", "PageHeader"
                        lTextStyle = RDReportCommon.DefaultHeadTextStyle.Clone
                        RDReportCommon.RDFormats.AddFormat(lTextStyle)
                        OwnFormat.TextStyle = lTextStyle
                    Case "footer", "PageFooter"
                        lTextStyle = RDReportCommon.DefaultFootTextStyle.Clone
                        RDReportCommon.RDFormats.AddFormat(lTextStyle)
                        OwnFormat.TextStyle = lTextStyle
                    Case "detail"
                        lTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
                        RDReportCommon.RDFormats.AddFormat(lTextStyle)
                        OwnFormat.TextStyle = lTextStyle

                    Case Else
                        lTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
                        RDReportCommon.RDFormats.AddFormat(lTextStyle)
                        OwnFormat.TextStyle = lTextStyle
                End Select
            End If
        End If

        ' With no format at all, both cell style and text style are rebuilt from the type's
        ' defaults, using the same type mapping as above.
        If OwnFormat Is Nothing Then
            Log.Debug.Fail("Probably incorrect report XML", "")
            Select Case Me.Type
                Case "header", "PageHeader"
                    Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultHeadCellStyle.Clone(False)
                    Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultHeadTextStyle.Clone
                    RDReportCommon.RDFormats.AddFormat(lCellstyle)
                    RDReportCommon.RDFormats.AddFormat(lTextStyle)
                    OwnFormat = New RDFormat(lCellstyle, lTextStyle)
                Case "footer", "PageFooter"
                    Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultFootCellStyle.Clone(False)
                    Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultFootTextStyle.Clone
                    RDReportCommon.RDFormats.AddFormat(lCellstyle)
                    RDReportCommon.RDFormats.AddFormat(lTextStyle)
                    OwnFormat = New RDFormat(lCellstyle, lTextStyle)
                Case "detail"
                    Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
                    Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
                    RDReportCommon.RDFormats.AddFormat(lCellstyle)
                    RDReportCommon.RDFormats.AddFormat(lTextStyle)
                    OwnFormat = New RDFormat(lCellstyle, lTextStyle)
                Case Else
                    Dim lCellstyle As RDCellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
                    Dim lTextStyle As RDTextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
                    RDReportCommon.RDFormats.AddFormat(lCellstyle)
                    RDReportCommon.RDFormats.AddFormat(lTextStyle)
                    OwnFormat = New RDFormat(lCellstyle, lTextStyle)
            End Select
        End If

        Dim lRowPattern As RDRowpattern
        Dim lNode As XmlNode
        Dim lRPNodeList As XmlNodeList = iNode.SelectNodes("RowPattern")

        ' Load Row pattern settings
        For Each lNode In lRPNodeList
            ' RowPattern nodes without children are skipped. Each loaded pattern goes into this
            ' section and is registered with the block.
            If lNode.HasChildNodes Then
                lRowPattern = New RDRowpattern(Me, False)
                lRowPattern.Deserialize(lNode, iClone, Me)
                RowPatterns.Add(lRowPattern)
                GetCorrespondingBlock.addRowPattern(lRowPattern)
            End If
        Next

        'We initialize the hierarchy expander for the current template rowpatterns, now that we have a working collection of rowpatterns.
        Me.SetInitialHierarchyExpander()

    End Sub

    ' create a node for xml storage
    Public Overrides ReadOnly Property GetSerializedNode() As System.Xml.XmlElement
        Get
            Dim lNode As XmlElement
            Dim lSectionNode As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Section")

            ' Serialize basic properties for section
            SerializeBase(lSectionNode)

            ' Create type node
            lNode = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
            lNode.InnerText = Me.Type
            lSectionNode.AppendChild(lNode)

            ' An empty Matches element is written only while RDReportCommon.Version is below 28.
            If RDReportCommon.Version < 28 Then
                lNode = RDReportCommon.SerializeXMLDocument.CreateElement("Matches")
                lSectionNode.AppendChild(lNode)

            End If


            ' Serialize row dimension
            lNode = RDReportCommon.SerializeXMLDocument.CreateElement("RowDimension")
            ' With no row dimension the node is written empty, so deserializing later looks up a
            ' dimension by an empty name.
            If (RowDimension IsNot Nothing) Then
                lNode.InnerText = RowDimension.InfoObject
            End If
            lSectionNode.AppendChild(lNode)

            ' Every pattern is written in collection order, rules and conditional sums included.
            For Each lRowPattern As RDRowpattern In Me.RowPatterns.Values
                ' ... then add the row patterns ... even though this should not be necessary, but
                ' we do attach all the found pattern (NOT ONLY valid rule patterns...) elements as 
                ' xml nodes
                lSectionNode.AppendChild(lRowPattern.GetSerializedNode)
            Next

            Return lSectionNode
        End Get
    End Property

#End Region

#Region "RI specific generation and serialization of xml "

    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)

        Dim lBandXML As XmlElement
        Dim lSectionXML As XmlElement

        Select Case Me.Type
            '2007-03-06=====================================================================
            ' Separate ri xlevel for page header & footer 
            '2007-03-06=====================================================================
            Case "header", "footer"
                ' Header and footer produce a wrapper element named after the type, around a band
                ' named type plus level. Example: a footer at level 2 gives a footer element
                ' holding the band "footer2".
                lSectionXML = RIXMLDocument.CreateElement(Me.Type)
                '2006-11-03=====================================================================
                'We write a band for header section even if it is encapsulated by cover rowpatterns
                lBandXML = RIXMLDocument.CreateElement("band")
                '2006-11-03=====================================================================
                lBandXML.SetAttribute("name", Me.Type & Me.Level)
                ' Page break elements go into the band before the row patterns.
                If Me.PageBreakBefore Then AppendPageBreaksXML(True, lBandXML)
                If Me.PageBreakAfter Then AppendPageBreaksXML(False, lBandXML)

                'Add Rowpatterns
                Me.RowPatterns.Append_XML(lVersion, lBandXML)

                lSectionXML.AppendChild(lBandXML)
                iParentNode.AppendChild(lSectionXML)

            ' The detail band is named "detail" and goes straight into the parent, without a
            ' wrapper.
            Case "detail"
                lBandXML = RIXMLDocument.CreateElement("band")
                lBandXML.SetAttribute("name", Me.Type)
                If Me.PageBreakBefore Then AppendPageBreaksXML(True, lBandXML)
                If Me.PageBreakAfter Then AppendPageBreaksXML(False, lBandXML)

                'Add Rowpatterns
                Me.RowPatterns.Append_XML(lVersion, lBandXML)
                iParentNode.AppendChild(lBandXML)

            Case "PageHeader", "PageFooter", ""

                lBandXML = RIXMLDocument.CreateElement("band")

                ' A section with an empty Type names its band after the section Name instead.
                If Me.Type <> "" Then
                    lBandXML.SetAttribute("name", Me.Type)
                Else
                    lBandXML.SetAttribute("name", Me.Name)
                End If


                If Me.PageBreakBefore Then AppendPageBreaksXML(True, lBandXML)
                If Me.PageBreakAfter Then AppendPageBreaksXML(False, lBandXML)

                'Add Rowpatterns
                Me.RowPatterns.Append_XML(lVersion, lBandXML)

                iParentNode.AppendChild(lBandXML)

            Case Else
                Log.Debug.Fail("Case Else", "")

        End Select

    End Sub

    Private Sub AppendPageBreaksXML(ByVal iBefore As Boolean, ByVal iBandXML As XmlElement)

        Dim lPageBreaksXML As XmlElement
        Dim lValueXML As XmlElement

        If iBefore Then
            lPageBreaksXML = RIXMLDocument.CreateElement("pagebreakbefore")
            ' The child element is named after the lowercased flag. Callers call this only when
            ' the flag is True, so it is always an empty "true" element.
            lValueXML = RIXMLDocument.CreateElement(Me.PageBreakBefore.ToString.ToLower)
            lPageBreaksXML.AppendChild(lValueXML)
        Else
            lPageBreaksXML = RIXMLDocument.CreateElement("pagebreakafter")
            lValueXML = RIXMLDocument.CreateElement(Me.PageBreakAfter.ToString.ToLower)
            lPageBreaksXML.AppendChild(lValueXML)

        End If


        iBandXML.AppendChild(lPageBreaksXML)
    End Sub

#End Region

#Region " Private Functions & Methods "

    ' Create name if not set already
    Private Sub GenerateName()
        Me.Name = mNamePrefix & " " & Me.PositionInCollection
    End Sub

#End Region

#Region " Internal Functions "

    'Delete a rowpattern from this section
    Friend Sub DeleteRowPattern(ByVal iRowpattern As RDRowpattern)
        'Suppress events while merging the Row Pattern to avoid failing as HideInfo is not known during the course of paint. 
        Dim lWasSuppressed As Boolean = RDCommon.SuppressEvents
        ' Removal is by position, so the pattern's PositionInCollection must match its place in
        ' this section. The pattern is also dropped from the block's list by GUID.
        RDCommon.SuppressEvents = True
        ' Delete  row pattern
        RowPatterns.Remove(iRowpattern.PositionInCollection)

        ' Temporary solution
        GetCorrespondingBlock.RowPatterns.Remove(iRowpattern.Guid)

        ' Deselect selected cells first
        RDReportCommon.OnClearSelection()

        RDCommon.SuppressEvents = lWasSuppressed

        ' Update merge information for all block
        ' A Report element has been changed
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me.GetCorrespondingBlock, Nothing)

        ' Patterns are collected without duplicates from all block rows, as in
        ' ContextMenuCreateRule, before merge information is rebuilt.
        Dim lRowPatterns As New RDRowpatterns
        Dim lRows As RDRows = Me.GetCorrespondingBlock.GetRows
        Dim lRow As RDRow
        For Each lRow In lRows.Values
            If Not lRowPatterns.ContainsValue(lRow.GetRowPattern) Then lRowPatterns.Add(lRow.GetRowPattern)
        Next
        lWasSuppressed = RDCommon.SuppressEvents
        RDCommon.SuppressEvents = True
        lRowPatterns.UpdateMergeInformation()
        RDCommon.SuppressEvents = lWasSuppressed
        ' A Report element has been changed
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.All, Me.GetCorrespondingBlock, Nothing)
    End Sub

#End Region

#Region " Private Stuff "

#End Region

#Region"set Coordinates"
    'this function is called recursively upwards the tree
    Overrides Sub setCoordinates(ByVal Top As Integer, ByVal Left As Integer)


        '20.01.05
        'Bei Merging liegen mehrere Elemente untereinander. Daher auch Abfrage auf Gleichheit
        '----------------------------------
        pCoordinates.Top = Top
        pCoordinates.Left = Left
        pCoordinates.Right = Me.GetCorrespondingBlock.GetCols
        ' 21.01.03 Set  Coordinates item 

        ' Declare linst start 

        Dim lCoordinates As RDCommon.GridCordinates

        Dim lRowPatternsIterator As RDRowpattern
        ' 21.01.03 Set corrdinates items end

        lCoordinates.Top = Top
        lCoordinates.Left = Left
        lCoordinates.Bottom = Top


        ' Create the  TreeNodeEx
        '   ***************
        'SECTION TREENODE
        '   ***************
        ' 2003/04/16 - Introduced check for empty treenode
        If pTreeNode Is Nothing Then
            pTreeNode = New Syncfusion.Windows.Forms.Tools.TreeNodeAdv()
        End If
        ' The node's children are rebuilt on every call. They are added only after all patterns
        ' have their coordinates.
        pTreeNode.Nodes.Clear()
        If Me.Name Is Nothing Then
            GenerateName()
        End If
        pTreeNode.Text = Me.Name
        pTreeNode.Tag = Me

        If Me.Type = "header" Then
            SetNodeImage(pTreeNode, 432, 0, 0)
        ElseIf Me.Type = "footer" Then
            SetNodeImage(pTreeNode, 431, 0, 0)
        Else
            SetNodeImage(pTreeNode, 430, 0, 0)
        End If


        ' ***************
        '    set the coordinates of the rowpattern collection
        For Each lRowPatternsIterator In RowPatterns.Values

            'even if we merge cells in the coordinates methods we dont have to care for the grid (bottom,top) here
            lRowPatternsIterator.setCoordinates(lCoordinates.Bottom, lCoordinates.Left)


            ' Each pattern starts one row below the previous pattern's bottom. Left is also taken
            ' over from the pattern just placed.
            lCoordinates = lRowPatternsIterator.GetCoordinates()
            lCoordinates.Bottom = lCoordinates.Bottom + 1

        Next


        ' With no row patterns the loop never runs, so Bottom ends as Top - 1 and the section
        ' covers no grid rows. Example: top 5 with patterns of two rows and one row places them at
        ' rows 5-6 and 7, giving a section bottom of 7.
        pCoordinates.Bottom = lCoordinates.Bottom - 1

        ' ***************
        '  new relationship
        '  treenodes
        ' ***************

        For Each lRowPatternsIterator In RowPatterns.Values
            pTreeNode.Nodes.Add(lRowPatternsIterator.GetTreenode)
        Next


    End Sub


#End Region

#Region "Clone"


    ' Clone section with subobjects: Get serialized node, deserialize it clone formats
    Public Overloads Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        ' CType throws InvalidCastException when the parent is not an RDGroup.
        Dim lReturnSection As New RDSection(CType(Me.Parent, RDGroup))

        ' The shared serialization document is replaced before serializing, because
        ' GetSerializedNode creates its elements on it. Callers must not rely on the previous
        ' document staying in place.
        RDReportCommon.SerializeXMLDocument = New XmlDocument

        Dim lSectionNode As XmlElement
        lSectionNode = Me.GetSerializedNode
        lReturnSection.Deserialize(lSectionNode, True, CType(Me.Parent, RDGroup))

        ' The clone gets a freshly registered copy of its format's styles, with GUIDs cleared, so
        ' it points at styles of its own instead of those read from the XML.
        If Not lReturnSection.OwnFormat Is Nothing Then
            Dim lFormat As RDFormat = lReturnSection.OwnFormat.Clone
            RDReportCommon.RDFormats.AddFormat(lFormat)
            lReturnSection.OwnFormat.ClearGuids()
            lReturnSection.OwnFormat.CellStyle = lFormat.CellStyle
            lReturnSection.OwnFormat.TextStyle = lFormat.TextStyle
        End If

        Return lReturnSection
    End Function

#End Region

#Region "Hier group rowpatterns"

    Public Function GetDefaultRowPattern() As RDRowpattern

        Dim lReturn As RDRowpattern = Nothing

        ' Returns the first non-rule pattern, or Nothing when every pattern is a rule.
        For Each lRowPattern As RDRowpattern In Me.RowPatterns.Values
            If lRowPattern.IsRule = False Then
                lReturn = lRowPattern
                Exit For
            End If
        Next

        Return lReturn

    End Function

    Private Sub SetInitialHierarchyExpander()
        Dim lRowpattern As RDRowpattern

        For Each lRowpattern In Me.RowPatterns.Values
            ' Only hierarchy node patterns get an expander.
            If lRowpattern.isHierNode Then
                lRowpattern.SetHierarchyExpander()
            End If
        Next

    End Sub

#End Region

End Class
