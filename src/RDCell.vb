' Models one report-designer cell: an ordered set of cell components keyed by position, plus its
' own width, height, format and merge state. Cells are filled from a query result context, where
' CreateFromQuery picks header, footer or detail naming, or from context-menu commands, and every
' insertion appends at key Count+1 and requests a redraw. SetMerged must run on the master before
' its follow cells, so that UpdateMergeInfo finds initialized coordinates and can move each
' follower's components into the master. The cell writes an internal XML form, which Deserialize
' and Clone read back, and exports a separate report XML through Append_XML.
Option Explicit On 

Imports System.Xml
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Grid
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.ReportDesigner.RDReportCommon

Public Class RDCell
    Inherits RDbElement


#Region "Member variables"

    ''' <summary>
    ''' Components keyed by their 1-based position; the Insert methods append at key Count+1, so
    ''' those methods expect the keys to run from 1 to Count.
    ''' </summary>
    Private pComponents As New RDCellComponents
    ''' <summary>
    ''' Stored width of this single grid column; the Width setter clamps it to at least 1, while
    ''' deserialization writes it directly.
    ''' </summary>
    Private pWidth As Integer = RDReportCommon.Settings.DefaultCellWidth
    ''' <summary>
    ''' Stored height of this single grid row; the Height setter clamps it to at least 1, while
    ''' deserialization writes it directly.
    ''' </summary>
    Private pHeight As Integer = RDReportCommon.Settings.DefaultRowHeight
#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The owning row supplies the level, so a cell always starts at the nesting depth of its row.
    ''' </summary>
    Public Sub New(ByVal iParent As RDRow)
        pParent = iParent
        Level = pParent.Level
        pExspandState = False
    End Sub

    ''' <summary>
    ''' Level, position and name must be set in this order, because GenerateName reads
    ''' PositionInCollection.
    ''' </summary>
    Public Sub CreateEmptyCell(ByVal iPosit As Integer)
        Level = pParent.Level
        SetPositionInCollection(iPosit)
        GenerateName()
    End Sub

    ''' <summary>
    ''' Builds the cell from one result-set context: it reports progress, sets level, position and
    ''' name, and then lets the section type pick the naming scheme for the single field component.
    ''' Any section other than header, footer or detail adds no component.
    ''' </summary>
    Public Sub CreateFromQuery(ByVal iPosit As Integer, ByVal iCellContext As RDResultSetContext)
        RDReportCommon.OnCurrentOperationChanged(RDCommon.GetTextFromBW("037", "Building Cell"), 1)

        Level = pParent.Level
        SetPositionInCollection(iPosit)
        GenerateName()

        Select Case iCellContext.SectionType
            Case "header"
                Me.CreateHeadComponents(iCellContext)
            Case "footer"
                Me.CreateFootComponents(iCellContext)
            Case "detail"
                Me.CreateDetailComponents(iCellContext)
            Case Else
                Log.Debug.Fail("what is this")
        End Select

        ' Data cells get EndOfLine horizontal alignment, whatever the section they were built for.
        If iCellContext.IsDataCell Then
            Format.CellStyle.HorizontalAlign = RDCellStyle.eHAlignVal.EndOfLine
        End If

        If Components.Count > 0 Then
            Dim lComponent As RDCellComponent = RDReportCommon.cRDCellComponent(Components.Item(1))
            If lComponent.Type = RDCellComponent.eComponentType.BWField Then
            End If
        End If
    End Sub

#End Region

#Region "Events"
#Region "Cell Related Events"
    Public Event CellSelected()
    Public Event CellDeselected()
    Public Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    ''' <summary>
    ''' A follow cell of a merge is not shown on its own, so selecting it is forwarded to its master
    ''' cell, which raises the event instead.
    ''' </summary>
    Public Sub RaiseEventCellSelected()
        If isMergedFollow = False Then
            RaiseEvent CellSelected()
        Else
            mMergeMasterCell.RaiseEventCellSelected()
        End If
    End Sub

    Public Sub RaiseEventCellDeselected()
        ' Deselection is only expected on visible cells; a follow cell reaching here is reported
        ' in debug builds but still raises the event.
        Log.Debug.Assert(Not isMergedFollow, "Context menu for Merged & Invisible?")
        RaiseEvent CellDeselected()
    End Sub

    Public Sub RaiseEventKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        RaiseEvent KeyDown(sender, e)
    End Sub

    Public Event EditText(ByVal lComponent As RDCellComponent)
    Public Event Activate()
    Public Event DeActivate()
    Public Event DoubleClick()

    Public Sub RaiseEventEditText(ByVal lComponent As RDCellComponent)
        RaiseEvent EditText(lComponent)
    End Sub

    Public Sub RaiseEventActivate()
        RaiseEvent Activate()
    End Sub

    Public Sub RaiseEventDeActivate()
        RaiseEvent DeActivate()
    End Sub

    Public Sub RaiseEventDoubleClick()
        RaiseEvent DoubleClick()
    End Sub
#End Region
#End Region


#Region "Properties"

    Public ReadOnly Property Components() As RDCellComponents
        Get
            Return pComponents
        End Get
    End Property

    ''' <summary>
    ''' Joins the display strings of all components, each with a leading space: components showing
    ''' "A" and "B" give " A B". An empty cell returns a single space. Assigning a value has no
    ''' effect.
    ''' </summary>
    Public Overrides Property DisplayString() As String
        Get
            Dim ltext As String = ""
            Dim lComponent As RDCellComponent

            For Each lComponent In Components.Values
                ltext &= " " & lComponent.DisplayString
            Next

            If Components.Count = 0 Then
                Return " "
            End If

            Return ltext
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' The detail type is not stored on the cell; it is always taken from the parent row.
    ''' </summary>
    Public Overrides ReadOnly Property getDetailType() As String
        Get
            Return pParent.getDetailType()
        End Get
    End Property

#End Region


#Region "Width Height"
    ''' <summary>
    ''' Clamps the value to at least 1 (0 becomes 1). For merged cells it also keeps the master's
    ''' merged height in step, changing it by the difference between the old and new height.
    ''' </summary>
    Public Overrides Property Height() As Integer
        Get
            Return pHeight
        End Get

        Set(ByVal Value As Integer)
            If Value < 1 Then
                Value = 1
            End If

            ' A master adds its own height change to MergedHeight: with own height 20, merged
            ' height 60 and a new value 30, the merged height becomes 70.
            If isMerged Then
                Select Case MergeType
                    Case eMergeType.Master
                        Me.MergedHeight = Me.MergedHeight - Me.Height + Value

                    Case eMergeType.Follow
                        ' A follow cell counts toward the merged height only if it sits in the
                        ' master's column but in a lower row. Cells in other columns, or in the
                        ' master's own row, are skipped, so each merged row is counted once.
                        If mMergeMasterCell.GetCoordinates().Left <> Me.GetCoordinates.Left OrElse _
                           mMergeMasterCell.GetCoordinates().Top = Me.GetCoordinates.Top Then
                            ' its ok
                        Else
                            mMergeMasterCell.MergedHeight = mMergeMasterCell.MergedHeight - Me.Height + Value
                        End If

                    Case eMergeType.None
                        Log.Debug.Fail("merged with type None?")

                    Case Else
                        Log.Debug.Fail("not supported")
                End Select
            End If

            ' The stored height changes after the merged total, because the delta above reads the
            ' old Height.
            pHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' Clamps the value to at least 1 and, for merged cells, changes the master's merged width by
    ''' the difference between the old and new width.
    ''' </summary>
    Public Overrides Property Width() As Integer
        Get
            Return pWidth
        End Get

        Set(ByVal Value As Integer)
            If Value < 1 Then
                Value = 1
            End If

            If isMerged Then
                Select Case MergeType
                    Case eMergeType.Master
                        Me.MergedWidth = Me.MergedWidth - Me.Width + Value

                    Case eMergeType.Follow
                        ' A follow cell counts toward the merged width only if it lies in the
                        ' master's row but in a column to its right. Followers in lower rows, or
                        ' in the master's column, are skipped, so each merged column is counted
                        ' once.
                        If mMergeMasterCell.GetCoordinates().Top <> Me.GetCoordinates.Top OrElse _
                           mMergeMasterCell.GetCoordinates().Left = Me.GetCoordinates.Left Then
                            ' its ok
                        Else
                            mMergeMasterCell.MergedWidth = mMergeMasterCell.MergedWidth - Me.Width + Value
                        End If

                    Case eMergeType.None
                        Log.Debug.Fail("merged with type None?")

                    Case Else
                        Log.Debug.Fail("not supported")
                End Select
            End If

            ' The stored width is written last, because the delta above needs the old Width.
            pWidth = Value
        End Set
    End Property
#End Region


#Region "Implementation - Interface IRD_Element"

#Region "Property Definitions"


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
    ''' The child collection is pComponents, so this is true once the cell holds at least one
    ''' component.
    ''' </summary>
    Public Overrides ReadOnly Property HasComponents() As Boolean
        Get
            If GetChildCollection.Count = 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property HasMergedCells() As Boolean
        Get
            Return isMerged
        End Get
    End Property

    ''' <summary>
    ''' The row pattern is the parent of the parent row; DirectCast throws if that element is not an
    ''' RDRowpattern.
    ''' </summary>
    Public ReadOnly Property GetRowPattern() As RDRowpattern
        Get
            Return DirectCast(pParent.Parent, RDRowpattern)
        End Get
    End Property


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

    Public Overrides ReadOnly Property CanInsert() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overrides ReadOnly Property CanCopy() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Decides whether an element may be pasted into this cell. Selections are always accepted, and
    ''' components at level 0 are always accepted. Components at a deeper level are accepted if
    ''' their query is static or they have no context. Otherwise this cell's block must be
    ''' query-bound and not static, the queries must match, and the component may not sit deeper
    ''' than the cell. Components without a block are limited to text, filter, variable and report
    ''' fields. Any other element type is refused.
    ''' </summary>
    Default Public Overrides ReadOnly Property [CanPasteInto](ByVal iElement As IRD_Element) As Boolean
        Get
            Dim DoAllowTextComponent As Boolean
            Dim iStaticBlock As Boolean

            If TypeOf iElement Is RDCellComponent Then
                Dim lCellComponent As RDCellComponent = cRDCellComponent(iElement)
                If lCellComponent.Level > 0 Then
                    If Me.GetCorrespondingBlock Is Nothing Then
                        Return False
                    End If

                    Select Case Me.GetCorrespondingBlock.BlockType
                        Case "static", "HeaderFooter"
                            iStaticBlock = True
                        Case Else
                            iStaticBlock = False
                    End Select
                    ' A static query, or no context at all, makes the component independent of the
                    ' target block's data, so it is allowed here before any block checks run.
                    If (Not lCellComponent.CellContext Is Nothing) Then
                        Select Case lCellComponent.CellContext.Query.QueryType
                            Case RDQuery.eQueryType.Static
                                DoAllowTextComponent = True
                            Case RDQuery.eQueryType.Dynamic
                                DoAllowTextComponent = False
                            Case Else
                                Log.Debug.fail("what now?")
                                DoAllowTextComponent = False
                        End Select
                    Else
                        DoAllowTextComponent = True
                    End If

                    If DoAllowTextComponent Then
                        Return True
                    End If

                    ' Dynamic components need a data-bound target, so static or header/footer
                    ' blocks, and blocks without a query, reject them.
                    If iStaticBlock OrElse Me.GetCorrespondingBlock.Query Is Nothing Then
                        Return False
                    End If

                    If lCellComponent.GetCorrespondingBlock Is Nothing Then
                        Select Case lCellComponent.Type
                            Case RDCellComponent.eComponentType.TextElement, _
                            RDCellComponent.eComponentType.FilterElement, _
                            RDCellComponent.eComponentType.VariableElement, _
                            RDCellComponent.eComponentType.ReportField
                                Return True
                            Case Else
                                Return False
                        End Select
                    End If

                    ' Components bound to a block must come from the same query as this cell's
                    ' block, compared by QueryID.
                    If Me.GetCorrespondingBlock.Query.QueryID <> lCellComponent.GetCorrespondingBlock.Query.QueryID Then
                        Return False
                    End If

                    ' A component from a deeper group level than the cell cannot be shown in it;
                    ' equal or shallower levels pass.
                    If lCellComponent.Level > Me.Level Then
                        Return False
                    End If

                    Return True
                Else
                    Return True
                End If
            ElseIf TypeOf iElement Is RDSelection Then
                Return True
            End If
            Return False
        End Get
    End Property


    Public Overrides ReadOnly Property ChangePosition() As Boolean
        Get
            Return False
        End Get
    End Property


    Public Overrides ReadOnly Property GetTypeofMe() As Type
        Get
            Return GetType(RDCell)
        End Get
    End Property


    Public Overrides ReadOnly Property SectionType() As String
        Get
            Return Parent.SectionType
        End Get
    End Property


    ''' <summary>
    ''' Setting the position does not write the field here; the parent row's MoveChild is asked to
    ''' move the cell from its current position to the new one.
    ''' </summary>
    Public Overrides Property PositionInCollection() As Integer
        Get
            Return pPositionInCollection
        End Get
        Set(ByVal Value As Integer)
            Parent.MoveChild(PositionInCollection, Value)
        End Set
    End Property


    Public Overrides ReadOnly Property GetChildCollection() As IRD_Elements
        Get
            Return pComponents
        End Get
    End Property

#End Region

#Region "Format Related"

    ''' <summary>
    ''' Returns the cell's own format object after clearing its guids. When merged formatting is
    ''' off, each component's format is added into that same object, so the result combines the cell
    ''' and its contents. Callers receive the stored OwnFormat, not a copy.
    ''' </summary>
    Public Overrides Property Format() As RDFormat
        Get
            Dim lFormat As RDFormat = Nothing
            InitializeFormatIfNotYetDone()
            lFormat = OwnFormat
            lFormat.ClearGuids()

            If Not RDReportCommon.UseMergedFormating Then
                Dim lDetailEntry As DictionaryEntry
                For Each lDetailEntry In Me.GetChildCollection()
                    lFormat.AddFormat(RDReportCommon.cRDCellComponent(lDetailEntry.Value).Format)
                Next
            End If
            Return lFormat
        End Get

        Set(ByVal Value As RDFormat)
            Dim lDetailEntry As DictionaryEntry

            ' With merged formatting the cell keeps its own format only; a null or empty value
            ' clears it, and any other value is cloned.
            If RDReportCommon.UseMergedFormating Then
                If Value Is Nothing OrElse Value.IsEmpty Then
                    OwnFormat = Nothing
                Else
                    OwnFormat = Value.Clone
                End If

            Else
                ' Without merged formatting, clearing the cell also clears the own format of every
                ' component, so nothing of the old styling is left.
                If Value Is Nothing OrElse Value.IsEmpty Then
                    OwnFormat = Nothing

                    For Each lDetailEntry In Me.GetChildCollection()
                        RDReportCommon.cRDCellComponent(lDetailEntry.Value).OwnFormat = Nothing
                    Next

                Else
                    ' The cell keeps a clone without a text style, while each component gets its
                    ' own full clone, so text styling is held by the components.
                    OwnFormat = Value.Clone
                    OwnFormat.TextStyle = Nothing
                    For Each lDetailEntry In Me.GetChildCollection()
                        RDReportCommon.cRDCellComponent(lDetailEntry.Value).Format = Value.Clone()
                    Next
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Built the same way as the Format getter, but collects each component's toolbar format
    ''' instead of its plain format.
    ''' </summary>
    Public Overrides ReadOnly Property FormatForToolbarCommands() As RDFormat
        Get
            Dim lFormat As RDFormat = Nothing
            InitializeFormatIfNotYetDone()
            lFormat = OwnFormat
            lFormat.ClearGuids()
            If Not RDReportCommon.UseMergedFormating Then
                Dim lDetailEntry As DictionaryEntry
                For Each lDetailEntry In Me.GetChildCollection()
                    lFormat.AddFormat(RDReportCommon.cRDCellComponent(lDetailEntry.Value).FormatForToolbarCommands)
                Next
            End If
            Return lFormat
        End Get
    End Property

    ''' <summary>
    ''' Borders are written into the format returned by the Format getter, which is the cell's own
    ''' stored format.
    ''' </summary>
    Public Overrides Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                           ByVal lStyle As RDCellStyle.eBorderStyle, _
                                           ByVal lWidth As Integer, _
                                           ByVal lColor As System.Drawing.Color, _
                                           ByVal lPadding As Integer, _
                                           Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                                           Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                                           Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                                           Optional ByVal lUserDefinedPadding As Boolean = True)
        Format.DefineBorder(iBorderType, lStyle, lWidth, lColor, lPadding, lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
        'Note: not passing this to the child elements / components
    End Sub


    Public Overrides Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
                                       ByVal lStyle As RDCellStyle.eBorderStyle, _
                                       ByVal lWidth As Integer, _
                                       ByVal lColor As System.Drawing.Color, _
                                       ByVal lPadding As Integer, _
                                       Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
                                       Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                                       Optional ByVal lUserDefinedBorderColor As Boolean = True, _
                                       Optional ByVal lUserDefinedPadding As Boolean = True)
        Log.Debug.Fail("NI")
    End Sub

#End Region


#End Region

#Region "Components"

    ''' <summary>
    ''' Builds the single field component for a header cell. At level 0, row headers get "[dimension
    ''' or attribute text]" plus ".Key" or ".Text", and column headers take the text of the first
    ''' member. At deeper levels the name comes from the member, the dimension or the hierarchy
    ''' node. Example: a non-attribute row dimension with text Region shown as text gives
    ''' "[Region].Text".
    ''' </summary>
    Public Sub CreateHeadComponents(ByVal iCellContext As RDResultSetContext)
        Dim lCellComponent As RDCellComponent
        Dim ldispname As String = ""
        With iCellContext
            If Me.Level = 0 Then
                If .Type = RDResultSetContext.ResultSetType.ColHeadY Then
                    'For Key Figure in table
                    'If its no attribute then take back the member else take the attribute member
                    If Not .IsAttribute Then
                        ldispname = "[" & .RowDimension.Text & "]"
                    Else
                        ldispname = "[" & .Attribute.Text & "]"
                    End If
                    ldispname = AppendPresentationKeyText(ldispname, .Presentation)
                ElseIf .Type = RDResultSetContext.ResultSetType.ColHeadX Then
                    'For Structure/Dimension in table
                    ldispname = CType(.Members.Item(1), RDMember).Text
                End If
            ' Single And evaluates both operands: this branch needs a DimensionY context with no
            ' hierarchy node.
            ElseIf .Type = RDResultSetContext.ResultSetType.DimensionY And .HierNode Is Nothing Then
                'Column Heading for a dimension/characteristics (or attributes thereof), when not formatting a hierarchy

                If Not .RowDimension.IsStructure Then
                    'Column Heading for a dimension/characteristics (or attributes thereof), when not formatting a hierarchy where dimension/characteristics is not structure
                    'calculated memeber 

                    'Attribute Node - should get the name of the attributes column heading eg: 0CITY_CODE
                    'If the MemberX is nothing then take the name of the attribute
                    If .MemberX Is Nothing Then
                        If Not .IsAttribute Then
                            ldispname = "[" & .RowDimension.Text & "].Member"
                        Else
                            ldispname = "[" & .Attribute.Text & "].Member"
                        End If
                        ldispname = AppendPresentationKeyText(ldispname, .Presentation)
                    ElseIf .Presentation.IsKey Then
                        ' A key presentation shows the member key; otherwise the member text is
                        ' used.
                        ldispname = .MemberX.Member
                    Else
                        ldispname = .MemberX.Text
                    End If
                Else
                    'Column Heading for a dimension (or attributes thereof), when not formatting a hierarchy where the dimension is structure
                    'Key Figure Node - In this case RowSetMemberX's Type is Structure and Parent is Name of the KeyFigure/Member name
                    'E.G : Key Figure 1 Node, Column Heading will be named after a Member name of 'Structure Report For Broken Out Keyfig'
                    'Which in turn get displayed for all the Key Figures in 'Structure Report For Broken Out Keyfig'

                    'Even if we say ldispname = rowsetmember.parent, parent will return the member name Key Fig1, not the
                    'name of 'Structure Report For Broken Out Keyfig', which is the requirement. We need MemberX 
                    'The rule for updating growth cells in dragging row would be MemberX is initialized only for the first cell
                    'of the structure, else, skip

                    ldispname = .MemberX.Text
                End If
            ' Hierarchy headings combine the row pattern's hierarchy name and node display string,
            ' for example "H1.Node" becomes "H1.Node.Text" when shown as text.
            ElseIf .HierNode Is Nothing = False Then
                'Column Heading in case of a hierarchy : it would display the technical information of the 
                'hierarchy followed by technical information of the Hierarchy Node - Level Type/Node Type

                ldispname = GetRowPattern.RowDimension().Hiername & "." & GetRowPattern.HierNode.Displaystring

                ldispname = AppendPresentationKeyText(ldispname, .Presentation)
            End If
        End With

        ' The component is appended at key Count+1, the same rule used by InsertField and
        ' InsertComponent.
        lCellComponent = New RDCellComponent(Me)
        lCellComponent.CreateFromQuery(RDCellComponent.eComponentType.BWField, ldispname, iCellContext)
        If Not lCellComponent Is Nothing Then
            lCellComponent.SetPositionInCollection(pComponents.Count + 1)
            pComponents.Add(pComponents.Count + 1, lCellComponent)
        End If
    End Sub

    ''' <summary>
    ''' Builds the footer field name. Level 0, or level 1 when the row dimension is a structure,
    ''' uses the Total names; any other case uses the Result and Sum names. For data cells the key
    ''' figure name is built from the member and MemberX. Example: key figures on rows, first member
    ''' Revenue and MemberX Q1 at level 0 give "[Revenue/Q1].Total". Other cells show MemberX text,
    ''' or "[Total]" or "[Result]" when there is no MemberX.
    ''' </summary>
    Public Sub CreateFootComponents(ByVal iCellContext As RDResultSetContext)
        Dim lCellComponent As RDCellComponent
        Dim ldispname As String
        Dim lTotalName As String
        Dim lKeyFigTotalName As String

        With iCellContext
            If Me.Level = 0 Then
                lTotalName = "[Total]"
                lKeyFigTotalName = "].Total"
            ElseIf GetRowPattern.RowDimension.IsStructure And Me.Level = 1 Then
                lTotalName = "[Total]"
                lKeyFigTotalName = "].Total"
            Else
                lTotalName = "[Result]"
                lKeyFigTotalName = "].Sum"
            End If

            If .IsDataCell Then
                ' The order of the name parts depends on the axis of the key figure dimension: on
                ' rows it is member then MemberX, otherwise MemberX then member.
                If GetCorrespondingBlock.Query.KeyFigDimension.Axis = com.sap.bi.et.analyzer.api.BExDimension.BExAxis.ROWS Then
                    ldispname = "[" & CType(.Members.Item(1), RDMember).Text
                    If Not (.MemberX Is Nothing) Then
                        ldispname &= "/" & .MemberX.Text
                    End If
                Else
                    ldispname = "["
                    If Not (.MemberX Is Nothing) Then
                        ldispname &= .MemberX.Text & "/"
                    End If
                    ' This inner With rebinds the leading dot to the first column dimension, which
                    ' is why the member is read through iCellContext by name.
                    With DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension)
                        If .IsStructure Then
                            ' The member text is only appended when the first column dimension is
                            ' a structure; otherwise the name is "[" plus MemberX text and a
                            ' slash, or "[" alone when MemberX is missing, before the total
                            ' suffix.
                            ldispname &= CType(iCellContext.Members.Item(1), RDMember).Text
                        End If
                    End With
                End If

                ldispname = ldispname & lKeyFigTotalName
            Else
                If .MemberX Is Nothing Then
                    ldispname = lTotalName
                Else
                    ldispname = .MemberX.Text
                End If
            End If
        End With

        lCellComponent = New RDCellComponent(Me)
        lCellComponent.CreateFromQuery(RDCellComponent.eComponentType.BWField, ldispname, iCellContext)

        If Not lCellComponent Is Nothing Then
            lCellComponent.SetPositionInCollection(pComponents.Count + 1)
            pComponents.Add(pComponents.Count + 1, lCellComponent)
        End If
    End Sub

    ''' <summary>
    ''' Builds the detail field name. Data cells end in "].Val", for example "[Revenue].Val", with
    ''' "/MemberX" added after the member when the row dimension is a structure and key figures are
    ''' on rows. Other cells use attribute, hierarchy or member naming, with ".Key" or ".Text" where
    ''' the presentation decides.
    ''' </summary>
    Public Sub CreateDetailComponents(ByVal iCellContext As RDResultSetContext)
        Dim lCellComponent As RDCellComponent
        Dim ldispname As String
        Try
            With iCellContext

                If .IsDataCell Then
                    ' set data cell text
                    If GetCorrespondingBlock.Query.KeyFigDimension.Axis = com.sap.bi.et.analyzer.api.BExDimension.BExAxis.ROWS Then
                        ' set text for key figure in row
                        ldispname = "[" & CType(.Members.Item(1), RDMember).Text

                        ' With key figures on rows, MemberX is only read when the row dimension is
                        ' a structure; a structure row without MemberX throws and ends up in the
                        ' Catch below.
                        If .RowDimension.IsStructure Then
                            ldispname = ldispname & "/" & .MemberX.Text
                        End If

                        ldispname = ldispname & "].Val"
                    Else
                        'insert text to column/keyfigure names
                        ldispname = "["
                        If Not (.MemberX Is Nothing) Then
                            ldispname = ldispname & .MemberX.Text & "/"
                        End If
                        With DirectCast(GetCorrespondingBlock.Query.ColDimensions.Item(1), RDDimension)
                            If .IsStructure Then
                                ldispname = ldispname & CType(iCellContext.Members.Item(1), RDMember).Text
                            End If
                        End With
                        ldispname = ldispname & "].Val"
                    End If
                Else
                    If Not .RowDimension.IsStructure Then
                        If .IsAttribute Then
                            'attribute
                            ldispname = "[" & .Attribute.Text & "].Member"
                            ldispname = AppendPresentationKeyText(ldispname, .Presentation)
                        ElseIf .RowDimension.HierarchyActive Then
                            'hierarchy
                            ldispname = GetRowPattern.RowDimension().Hiername & "." & GetRowPattern.HierNode.Displaystring
                            ldispname = AppendPresentationKeyText(ldispname, .Presentation)
                        Else
                            'normal row dimension

                            'for calculated dimensions 'MemberX is nothing for 0%cal1 
                            'So we should add the MChar.Text for the complete string
                            If .MemberX Is Nothing Then
                                ldispname = "[" & .RowDimension.Text & "].Member"
                                ldispname = AppendPresentationKeyText(ldispname, .Presentation)
                            ElseIf .Presentation.IsKey Then
                                ldispname = .MemberX.Member
                            Else
                                ldispname = .MemberX.Text
                            End If
                        End If
                    Else
                        ldispname = .MemberX.Text
                    End If
                End If

            End With


            lCellComponent = New RDCellComponent(Me)
            lCellComponent.CreateFromQuery(RDCellComponent.eComponentType.BWField, ldispname, iCellContext)

            If Not lCellComponent Is Nothing Then
                lCellComponent.SetPositionInCollection(pComponents.Count + 1)
                pComponents.Add(pComponents.Count + 1, lCellComponent)
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex)
            ' skip that cell - what can you do?
        End Try
    End Sub

    ''' <summary>
    ''' Appends ".Key" when the presentation is a key, otherwise ".Text": "[City].Member" becomes
    ''' "[City].Member.Text".
    ''' </summary>
    Private Function AppendPresentationKeyText(ByVal iDisplayString As String, ByVal iPresentation As RDPresentation) As String
        Dim retVal As String = iDisplayString
        If iPresentation.IsKey Then
            retVal &= ".Key"
        Else
            retVal &= ".Text"
        End If
        Return retVal
    End Function


    ''' <summary>
    ''' Fetched once, for all cells, when the shared field is initialized; each name is this prefix,
    ''' a space and the current position.
    ''' </summary>
    Private Shared mNamePrefix As String = RDCommon.GetTextFromBW("018", "Cell")
    Private Sub GenerateName()
        Name = mNamePrefix & " " & PositionInCollection()
    End Sub

    ''' <summary>
    ''' Places the cell at one grid point, with Top equal to Bottom and Left equal to Right, and
    ''' rebuilds its tree node. Components get the same coordinates first, then the name is
    ''' regenerated from the current position, and the components' tree nodes are attached as
    ''' children.
    ''' </summary>
    Public Overrides Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer)
        Dim j As RDCellComponent

        pCoordinates.Bottom = Top
        pCoordinates.Top = Top
        pCoordinates.Left = left
        pCoordinates.Right = left

        If pTreeNode Is Nothing Then
            pTreeNode = New TreeNodeAdv
        End If

        ' Clearing the child nodes prevents duplicates when coordinates are set again on the same
        ' cell.
        pTreeNode.Nodes.Clear()

        'using image list 19.09.2005
        RDReportCommon.SetNodeImage(pTreeNode, 428, 0)

        For Each j In pComponents.Values
            j.setCoordinates(Top, left)
        Next

        GenerateName()
        pTreeNode.Text = Name
        ' The tag links the tree node back to this cell.
        pTreeNode.Tag = Me

        For Each j In pComponents.Values
            pTreeNode.Nodes.Add(j.GetTreenode)
        Next
    End Sub

    Public Overrides ReadOnly Property GetTreenode() As TreeNodeAdv
        Get
            Return (pTreeNode)
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Copies the cell by writing it to a fresh XML document and reading it back into a new cell
    ''' under the same parent row. Components are included only when iWithSubObjects is true;
    ''' otherwise only size, position and merge data are read.
    ''' </summary>
    Public Overrides Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element
        Dim dummyCell As New RDCell(RDReportCommon.cRDRow(Parent))
        Dim lResultNode As XmlElement

        SerializeXMLDocument = New XmlDocument()

        lResultNode = GetSerializedNode
        If iWithSubObjects Then
            dummyCell.Deserialize(lResultNode, True, RDReportCommon.cRDRow(Parent))
        Else
            dummyCell.DeserializeOnlyCell(lResultNode, True, RDReportCommon.cRDRow(Parent))
        End If


        ' The copy's format is cloned into the shared format registry, and its cell and text style
        ' are then taken from that registered clone, so the copy gets styles of its own.
        If Not dummyCell.OwnFormat Is Nothing Then
            Dim lFormat As RDFormat = dummyCell.OwnFormat.Clone
            RDReportCommon.RDFormats.AddFormat(lFormat)
            dummyCell.OwnFormat.ClearGuids()
            dummyCell.OwnFormat.CellStyle = lFormat.CellStyle
            dummyCell.OwnFormat.TextStyle = lFormat.TextStyle
        End If

        Return dummyCell

    End Function


#Region "Insertible"

#Region "Menu handling"


    ''' <summary>
    ''' Builds the cell's popup menu in this order: copy and paste, debug properties, insert text,
    ''' image and, if the backend check passes, chart, then unmerge (masters only), delete contents,
    ''' and the format items. Follow cells are not expected to reach here.
    ''' </summary>
    Friend Overrides Sub CreateContextMenu()
        Dim lItemText As XPMenus.BarItem
        Dim ltb As RDFormat
        Dim lhmenu As XPMenus.PopupMenu
        Dim lCanEditTextStyle As Boolean

        Log.Debug.Assert(Not isMergedFollow, "Context menu for Merged & Invisible?")
        lItemText = Nothing
        pContextMenu = New XPMenus.PopupMenu()
        pContextMenu.ParentBarItem = New XPMenus.ParentBarItem("")

        Me.AddCopyPasteMenu()

        If RDCommon.DebugMode Then
            Dim itmCellProperties As XPMenus.BarItem
            itmCellProperties = GetElementPropertiesItem()
            pContextMenu.ParentBarItem.Items.Add(itmCellProperties)
            pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))
        End If

        ' insert text, image, chart
        lItemText = New XPMenus.BarItem

        lItemText.Text = RDCommon.GetTextFromBW("019", "Insert Custom Text")
        lItemText.ImageList = RDCommon.GlobalImageList
        lItemText.ImageIndex = 429

        AddHandler lItemText.Click, AddressOf ContextMenuCreateTextComponent
        pContextMenu.ParentBarItem.Items.Add(lItemText)

        lItemText = New XPMenus.BarItem

        lItemText.Text = RDCommon.GetTextFromBW("050", "Insert Image") & "..."
        lItemText.ImageList = RDCommon.GlobalImageList
        lItemText.ImageIndex = 226

        AddHandler lItemText.Click, AddressOf ContextMenuCreateImageField
        pContextMenu.ParentBarItem.Items.Add(lItemText)

        If Info.Backend.isMinimumSP12 Then
            lItemText = New XPMenus.BarItem
            lItemText.Text = RDCommon.GetTextFromBW("058", "Insert Chart")
            lItemText.ImageList = RDCommon.GlobalImageList
            lItemText.ImageIndex = 440
            AddHandler lItemText.Click, AddressOf ContextMenuCreateChart
            pContextMenu.ParentBarItem.Items.Add(lItemText)
        End If

        pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))


        ' Unmerge Cells
        If isMerged And MergeType = eMergeType.Master Then
            lItemText = New XPMenus.BarItem
            lItemText.Text = RDCommon.GetTextFromBW("267", "Unmerge Cells")

            AddHandler lItemText.Click, AddressOf Me.ContextMenuUnMerge
            pContextMenu.ParentBarItem.Items.Add(lItemText)

            pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))
        End If

        lItemText = New XPMenus.BarItem
        lItemText.Text = RDCommon.GetTextFromBW("456", "Delete Contents") & "..."
        AddHandler lItemText.Click, AddressOf ContextMenuDeleteContent_Event
        pContextMenu.ParentBarItem.Items.Add(lItemText)
        pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))

        ' The text-style entries are only enabled when the cell has components, since text style
        ' is held by components.
        ltb = ToolbarFormat
        lCanEditTextStyle = True
        If Not HasComponents Then
            lCanEditTextStyle = False
        End If
        ltb.CanEditTextStyle = lCanEditTextStyle

        If Not ltb Is Nothing Then
            lhmenu = ltb.getContextMenuRestricted(True, lCanEditTextStyle, True)

            ' Items are taken from the format menu one at a time from index 0 and added to this
            ' menu, which keeps their order and empties the source menu.
            While lhmenu.ParentBarItem.Items.Count > 0
                Dim lli As XPMenus.BarItem = lhmenu.ParentBarItem.Items(0)

                lhmenu.ParentBarItem.Items.Remove(lli)
                pContextMenu.ParentBarItem.Items.Add(lli)
            End While
        End If

        ' record
        If RDCommon.Trace.Recorder.RecordTrace Then
            RDCommon.Trace.Recorder.AddTraceListener(pContextMenu, "CELL", GetCorrespondingBlock.PositionInCollection.ToString, GetCoordinates.Top.ToString, GetCoordinates.Left.ToString)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Menu handlers catch every exception and only trace it, so a failed insert does not reach the
    ''' menu framework.
    ''' </summary>
    Private Sub ContextMenuCreateTextComponent(ByVal sender As Object, ByVal e As EventArgs)
        ' out of model / controlling

        Try
            Me.InsertTextField()
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub
    Private Sub ContextMenuCreateImageField(ByVal sender As Object, ByVal e As EventArgs)
        ' out of model / controlling
        Try
            Me.InsertImageField()
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub
    Private Sub ContextMenuCreateChart(ByVal sender As Object, ByVal e As EventArgs)
        ' out of model / controlling
        Try
            Me.InsertChart()
        Catch ex As Exception
            Log.Trace.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a chart component. Creation runs with events suppressed, and the previous
    ''' suppression state is restored afterwards. The chart defaults to level 0 and gets a context
    ''' holding the first query's ID. In a dynamic block at a cell level above 0, it takes the
    ''' cell's level, and the backend check decides whether it is a group-level chart.
    ''' </summary>
    Public Sub InsertChart()
        Dim lField As RDCellComponent
        Dim lCellQuery As RDQuery
        Dim lOldSupressEvents As Boolean
        Try
            Log.Trace.Assert(Not Me.isMergedFollow, "merged & invisible -> not allowed")

            lOldSupressEvents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True
            lField = New RDCellComponent(Me)
            lField.CreateChartField()
            RDCommon.SuppressEvents = lOldSupressEvents
            'set the default level for the field to zero - we are in a static block
            lField.Level = 0

            'initialize cellcontext
            lCellQuery = cRDQuery(RDReportCommon.QueryCollection.Item(1))
            If Not lCellQuery Is Nothing Then
                Dim lDataTargetContext As New RDResultSetContext
                lDataTargetContext.QueryID = lCellQuery.QueryID
                lField.CellContext = lDataTargetContext
                If Me.GetCorrespondingBlock.BlockType = "dynamic" AndAlso Me.Level > 0 Then
                    ' but for the dynamic block context by its cell level
                    lField.Level = Me.Level

                    If Info.Backend.isEHPMinSP("70118") Then
                        lField.GrpLvlChart = True
                    Else
                        lField.GrpLvlChart = False
                    End If
                End If
            End If


            Me.InsertField(lField)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an image for a new image component. If one was chosen, the component is
    ''' inserted and the cell is redrawn, or the whole block with its parameters when
    ''' IncludeInputParam is true. If not, its format is cleared and it is removed from the common
    ''' component and element registries. Event suppression is restored on both paths.
    ''' </summary>
    Public Sub InsertImageField()
        Dim lField As RDCellComponent
        Dim lOldSupressEvents As Boolean
        Dim lInsertedImage As Boolean
        Dim IncludeInputParam As Boolean
        Try
            Log.Trace.Assert(Not Me.isMergedFollow, "merged & invisible -> not allowed")

            lOldSupressEvents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            'add in own managed collection
            lField = New RDCellComponent(Me)
            lField.CreateImageField()
            lInsertedImage = False
            IncludeInputParam = False


            lInsertedImage = lField.SelectImageFromMime(IncludeInputParam)

            If lInsertedImage Then
                Me.InsertField(lField)
                RDCommon.SuppressEvents = lOldSupressEvents

                If IncludeInputParam Then
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.BLOCK_CONTENTS_AND_PARAMETERS, Me.GetCorrespondingBlock)
                Else
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_CONTENTS_AND_ITS_COMPONENTS, Me)
                End If

            Else
                lField.Format = Nothing
                CommonComponents_Remove(lField.Guid)
                Elements_Remove(lField.Guid)
                lField = Nothing

                RDCommon.SuppressEvents = lOldSupressEvents
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_CONTENTS_AND_ITS_COMPONENTS, Me)
            End If

        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a text component with events suppressed, restores the previous suppression state,
    ''' and appends the component through InsertField.
    ''' </summary>
    Public Sub InsertTextField()
        Dim lField As RDCellComponent
        Dim lOldSupressEvents As Boolean
        Try
            lOldSupressEvents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            Log.Trace.Assert(Not Me.isMergedFollow, "merged & invisible -> not allowed")

            'add in own managed collection
            lField = New RDCellComponent(Me)
            lField.CreateTextField()

            RDCommon.SuppressEvents = lOldSupressEvents

            Me.InsertField(lField)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a component at position and key Count+1, sets this cell as its parent, and requests
    ''' a redraw of the cell, its components and the list. A component already holding key Count+1
    ''' makes Add throw, and the exception is only logged.
    ''' </summary>
    Public Sub InsertField(ByVal iField As RDCellComponent)
        Try
            Log.Trace.Assert(iField IsNot Nothing, "field cannot be nothing in this function")
            Log.Trace.Assert(Not Me.isMergedFollow, "merged & invisible -> not allowed")

            Log.Push(Log.Level.PM_COMMAND, "Insert Field", Nothing)

            Dim lOldSupressEvents As Boolean
            lOldSupressEvents = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            ' Position and key must agree, because RemoveComponentFromCollection and DeleteField
            ' look components up by PositionInCollection.
            iField.SetPositionInCollection(Me.Components.Count + 1)

            Me.Components.Add(Me.Components.Count + 1, iField)

            iField.Parent = Me
            RDCommon.SuppressEvents = lOldSupressEvents
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_ITS_COMPONENTS_AND_LIST, Me)
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Like InsertField, but a follow cell passes the component on to its master, and the redraw
    ''' can be skipped. UpdateMergeInfo skips it while moving several components at once.
    ''' </summary>
    Public Sub InsertComponent(ByVal iComponent As RDCellComponent, Optional ByVal lSuppressEvents As Boolean = False)
        Try
            Log.Trace.Assert(iComponent IsNot Nothing, "Field for remove cannot be nothing!")

            If isMergedFollow Then
                mMergeMasterCell.InsertComponent(iComponent, lSuppressEvents)
                Exit Sub
            End If

            Log.Trace.Assert(Not Me.isMergedFollow, "merged & invisible -> not allowed")

            If Not iComponent Is Nothing Then
                Dim lOldSupressEvents As Boolean
                lOldSupressEvents = RDCommon.SuppressEvents
                RDCommon.SuppressEvents = True

                iComponent.SetPositionInCollection(Me.Components.Count + 1)
                Me.Components.Add(Me.Components.Count + 1, iComponent)

                iComponent.Parent = Me
                RDCommon.SuppressEvents = lOldSupressEvents
                If Not lSuppressEvents Then
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_ITS_COMPONENTS_AND_LIST, Me)
                End If
            End If
        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes by the component's position key, but only when the entry under that key is the same
    ''' instance, so a stale position cannot remove a different component.
    ''' </summary>
    Public Sub RemoveComponentFromCollection(ByVal iComponent As RDCellComponent)
        Dim lComponent As RDCellComponent

        Log.Trace.Assert(iComponent IsNot Nothing, "Field for remove cannot be nothing!")
        If Not iComponent Is Nothing Then
            lComponent = cRDCellComponent(Components.Item(iComponent.PositionInCollection()))
            Log.Trace.Assert(lComponent Is iComponent, "field does not match")
            If lComponent Is iComponent Then
                Components.Remove(lComponent.PositionInCollection)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans the components for the first one whose Guid matches, then removes it by instance. No
    ''' match leaves lComponent as Nothing and only trips the assertions.
    ''' </summary>
    Public Sub RemoveComponentFromCollectionByGUID(ByVal iGuid As String)
        Dim lComponent As RDCellComponent
        Dim lContinue As Boolean
        Dim lDetailEntry As DictionaryEntry
        Dim lComponent2 As IRD_Element

        lComponent = Nothing
        Log.Trace.Assert(iGuid.Length = 25, "No information provided")
        For Each lDetailEntry In Me.GetChildCollection
            lComponent2 = lDetailEntry.Value
            Log.Trace.Assert(TypeOf lComponent2 Is RDCellComponent, "No information provided")
            If lComponent2.Guid = iGuid Then
                lComponent = cRDCellComponent(lComponent2)
                lContinue = True
            End If
            If lContinue Then
                Exit For
            End If
        Next

        Log.Trace.Assert(Not lComponent Is Nothing, "No information provided")
        Me.RemoveComponentFromCollection(lComponent)
    End Sub

    ''' <summary>
    ''' Removes a component from the cell, optionally clears its own format, and removes it from the
    ''' global common-component and element registries if present. It then sends a Delete Component
    ''' command object that names InsertField and DeleteField along with the deletion parameters. A
    ''' component missing under its position key is reported, but the registry cleanup and redraw
    ''' still run.
    ''' </summary>
    Public Sub DeleteField(ByVal iField As RDCellComponent, Optional ByVal iDoRemoveFormat As Boolean = True)
        Dim lViewCommand As RDCommandObject
        Dim lDeleteComponent As RDCommand.DeleteComponent
        If Components.ContainsKey(iField.PositionInCollection()) Then
            Components.Remove(iField.PositionInCollection())
        Else
            Log.Debug.Fail("Internal: please open a CSN message!")
        End If

        If iDoRemoveFormat Then
            iField.OwnFormat = Nothing
        End If
        Try
            ' Delete componennt from collections


            If RDReportCommon.CommonComponents.ContainsValue(iField) Then
                CommonComponents_Remove(iField.Guid)
            End If

            If RDReportCommon.Elements.ContainsKey(iField.Guid) Then
                Elements_Remove(iField.Guid)
            End If

            If RDReportCommon.TextElements.ContainsValue(iField) Then
                Log.Debug.Fail("what this call makes here?")
            End If

        Catch ex As Exception
            Log.Debug.Exception(ex)
        End Try

        lDeleteComponent = New RDCommand.DeleteComponent(iField)
        lViewCommand = New RDCommandObject(Me, "Delete Component", "InsertField", "DeleteField", lDeleteComponent.GetParams)
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_ITS_COMPONENTS_AND_LIST, Me, lViewCommand)

    End Sub


    Public Overrides Sub DeleteChild(ByVal iElement As IRD_Element)
        If TypeOf iElement Is RDCellComponent Then
            DeleteField(cRDCellComponent(iElement))
        Else
            Log.Debug.Fail("other childrens are not allowed")
        End If
    End Sub

    ''' <summary>
    ''' Deletes from the highest index down to 1, so each lower key is still present when reached;
    ''' each deletion goes through DeleteField and its command and redraw.
    ''' </summary>
    Public Overrides Sub Delete_Children()
        Dim lComponent As RDCellComponent
        Dim lINdex As Integer

        For lINdex = Me.GetChildCollection.Count To 1 Step -1
            lComponent = cRDCellComponent(Me.GetChildCollection.Item(lINdex))
            Me.DeleteField(lComponent)
        Next

    End Sub

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Reads only the cell's own data: base fields, position, height, width and the optional merge
    ''' node. Sizes are written to the fields directly, skipping the setters' clamping and
    ''' merged-size updates, because merged sizes come from the merge node.
    ''' </summary>
    Private Sub DeserializeOnlyCell(ByVal iNode As XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)

        DeserializeBase(iNode, iClone)

        SetPositionInCollection(CInt(iNode.SelectSingleNode("Position").InnerText))

        pHeight = CInt(iNode.SelectSingleNode("Height").InnerText)
        pWidth = CInt(iNode.SelectSingleNode("Width").InnerText)

        If Not iNode.SelectSingleNode("Merge") Is Nothing Then
            DeserializeMergeNode(iNode.SelectSingleNode("Merge"))
        End If
    End Sub

    ''' <summary>
    ''' Writes a Cell element with Position, Height, Width, a fixed Indent of 0, an optional Merge
    ''' node and one child per component. When RDReportCommon.Version is below 23, a temporary
    ''' expander image is written before each hierarchy component that qualifies. Deserialize drops
    ''' these images again.
    ''' </summary>
    Public Overrides ReadOnly Property GetSerializedNode() As Xml.XmlElement
        Get
            Dim lNode As XmlElement
            Dim lChild As XmlElement
            Dim lComponent As RDCellComponent
            Dim lImageComp As RDCellComponent

            lNode = SerializeXMLDocument.CreateElement("Cell")
            SerializeBase(lNode)

            lChild = SerializeXMLDocument.CreateElement("Position")
            lChild.InnerText = CStr(PositionInCollection)
            lNode.AppendChild(lChild)

            lChild = SerializeXMLDocument.CreateElement("Height")
            lChild.InnerText = CStr(pHeight)
            lNode.AppendChild(lChild)

            lChild = SerializeXMLDocument.CreateElement("Width")
            lChild.InnerText = CStr(pWidth)
            lNode.AppendChild(lChild)

            lChild = SerializeXMLDocument.CreateElement("Indent")
            lChild.InnerText = CStr(0)
            lNode.AppendChild(lChild)

            If isMerged Then
                AppendSerializedMergeNode(lNode)
            End If

            For Each lComponent In Components.Values
                If Not lComponent.CellContext Is Nothing Then
                    If Not lComponent.CellContext.HierNode Is Nothing Then
                        If RDReportCommon.Version < 23 Then
                            lImageComp = GetTempExpanderImage(CType(lComponent, RDCellComponent))
                            If Not lImageComp Is Nothing Then
                                lNode.AppendChild(lImageComp.GetSerializedNode)
                            End If
                        End If
                    End If
                End If
                lNode.AppendChild(lComponent.GetSerializedNode)
            Next
            Return (lNode)
        End Get
    End Property

    ''' <summary>
    ''' Reads the cell data, then each Component child. Expander images are discarded and taken out
    ''' of the element registry, while other components are numbered from 1 in document order. With
    ''' components A, image and B, A gets position 1 and B gets position 2. Hierarchy nodes are
    ''' repaired only when not cloning.
    ''' </summary>
    Public Overrides Sub Deserialize(ByVal iNode As Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)
        Dim lComponent As RDCellComponent
        Dim lInt As Integer
        Dim lXmlElement As XmlElement
        Dim lNodeList As XmlNodeList
        Dim lNode As XmlNode

        DeserializeOnlyCell(iNode, iClone, iParent)
        lNodeList = iNode.SelectNodes("Component")


        lInt = 1

        For Each lNode In lNodeList
            lXmlElement = lNode
            lComponent = New RDCellComponent(Me)

            lComponent.Deserialize(lXmlElement, iClone, Me)
            If lComponent.Type <> RDCellComponent.eComponentType.ExpanderImage Then
                If iClone = False Then
                    Me.RepairHiernode(lComponent)
                End If
                ' The component is added before its position is set, so position and key agreement
                ' depends on how the collection's single-argument Add assigns keys.
                pComponents.Add(lComponent)
                lComponent.SetPositionInCollection(lInt)
                lInt = lInt + 1
            Else
                ' OAs expander images shouldnt be persisted at the moment
                Elements_Remove(lComponent.Guid)
                lComponent = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Exports the cell to the report XML as a cell element with positive width and height, row and
    ''' column spans for merge masters, and the visible cell style. An empty cell still gets a text
    ''' element named by the cell's Guid, with an empty bind child.
    ''' </summary>
    Public Overrides Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As Xml.XmlElement)
        Dim lCellNode As XmlElement
        Dim lTextElement As XmlElement
        Dim lBindElement As XmlElement

        With RDReportCommon.RIXMLDocument
            lCellNode = .CreateElement("cell")

            If pWidth > 0 Then
                lCellNode.SetAttribute("width", CStr(pWidth))
            End If

            If pHeight > 0 Then
                lCellNode.SetAttribute("height", CStr(pHeight))
            End If

            If isMerged Then
                Me.AppendMergeXML(lCellNode)
            End If

            If VisibleFormat IsNot Nothing AndAlso VisibleFormat.HasCellStyle Then
                VisibleFormat.CellStyle.appendXML(lCellNode)
            End If

            If Components.Count > 0 Then
                Components.Append_XML(lVersion, lCellNode)
            Else
                lTextElement = .CreateElement("text")
                lTextElement.SetAttribute("name", pGuid)
                lBindElement = .CreateElement("bind")
                lTextElement.AppendChild(lBindElement)
                lCellNode.AppendChild(lTextElement)
            End If

            iParentNode.AppendChild(lCellNode)
        End With
    End Sub

    ''' <summary>
    ''' Creates an expander image component only when ShowExpanderImage allows it for the hierarchy
    ''' component's context; otherwise returns Nothing. The new component's Guid is removed from the
    ''' element registry, so the image is not kept there. It is placed at position 1 and at the
    ''' cell's coordinates.
    ''' </summary>
    Private Function GetTempExpanderImage(ByVal iHierComponent As RDCellComponent) As RDCellComponent
        Dim lImageComponent As RDCellComponent
        Dim lCellContext As RDResultSetContext

        lImageComponent = New RDCellComponent(Me)
        Elements_Remove(lImageComponent.Guid)
        lCellContext = iHierComponent.CellContext

        If ShowExpanderImage(iHierComponent.CellContext) Then
            lImageComponent.CreateExpanderImageField(lCellContext)

            lImageComponent.Image = RDCommon.GlobalImageList.Images.Item(443)
            lImageComponent.ImageHeight = lImageComponent.Image.Height
            lImageComponent.ImageWidth = lImageComponent.Image.Width

            lImageComponent.SetPositionInCollection(1)
            lImageComponent.setCoordinates(Me.GetCoordinates.Top, Me.GetCoordinates.Left)
        Else
            lImageComponent = Nothing
        End If

        Return lImageComponent
    End Function

    ''' <summary>
    ''' For BWField components with a DimensionY context whose row dimension has an active
    ''' hierarchy, creates a missing hierarchy node keyed by the dimension's InfoObject. Every other
    ''' component is left unchanged.
    ''' </summary>
    Private Sub RepairHiernode(ByVal iHierComp As RDCellComponent)
        Dim lRowDimension As RDDimension
        If iHierComp.Type <> RDCellComponent.eComponentType.BWField Then
            Exit Sub
        End If

        If iHierComp.CellContext.Type <> RDResultSetContext.ResultSetType.DimensionY Then
            Exit Sub
        End If

        lRowDimension = iHierComp.CellContext.RowDimension
        If Not lRowDimension Is Nothing Then
            If lRowDimension.HierarchyActive Then
                If iHierComp.CellContext.HierNode Is Nothing Then
                    iHierComp.CellContext.HierNode = New RDHierNode
                    iHierComp.CellContext.HierNode.NodeKey = iHierComp.CellContext.RowDimension.InfoObject
                End If
            End If
        Else
            Log.Debug.Fail("Hierarchy could not be repaired. Row Dimension missing.")
        End If
    End Sub


    ''' <summary>
    ''' Only the first column of a hierarchy characteristic shows the expander. The row pattern must
    ''' be a hierarchy node, the context must be neither an attribute nor a data cell, and the
    ''' cell's position must equal the row dimension's StartCol. A null context returns False.
    ''' </summary>
    Private Function ShowExpanderImage(ByVal iCellContext As RDResultSetContext) As Boolean
        If iCellContext Is Nothing Then
            Return False
        End If

        If Me.GetRowPattern.isHierNode Then

            ' One image-cell only
            ' That is the first columnn of the char.
            If Not iCellContext.IsAttribute And Not iCellContext.IsDataCell AndAlso Me.PositionInCollection = Me.GetRowPattern.RowDimension.StartCol Then
                Return True
            End If
        End If
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Produces "mergedWidth x mergedHeight|format|count|" followed by each component and a bar: a
    ''' 250 by 40 merged cell with two components gives "250x40|fmt|2|a|b|".
    ''' </summary>
    Public Function ToVisualizedString() As String
        Dim lRetVal As String

        lRetVal = CStr(MergedWidth) & "x" & CStr(MergedHeight) & "|"
        lRetVal &= VisibleFormat.ToString & "|"
        lRetVal &= CStr(Components.Count) & "|"

        Dim lComponent As RDCellComponent
        For Each lComponent In Components.Values
            lRetVal &= lComponent.ToVisualizedString & "|"
        Next

        Return lRetVal
    End Function

    Public Overrides Function ToString() As String
        Dim lRetVal As String
        Dim lComponent As RDCellComponent

        lRetVal = Guid
        lRetVal &= VisibleFormat.ToString
        For Each lComponent In Components.Values
            lRetVal &= lComponent.ToString
        Next
        Return lRetVal
    End Function

    Public Function ToStringShort() As String
        Dim lRetVal As String
        Dim lComponent As RDCellComponent

        lRetVal = Guid
        For Each lComponent In Components.Values
            lRetVal &= lComponent.ToStringShort
        Next
        Return lRetVal
    End Function

#Region "Merging"

    ''' <summary>
    ''' None marks an ordinary cell, Master the top-left cell that holds the merged size and
    ''' contents, and Follow a covered cell that points to its master.
    ''' </summary>
    Public Enum eMergeType
        None
        Master
        Follow
    End Enum


#Region "member variablies"
    Private mMergeType As eMergeType = eMergeType.None
    ''' <summary>
    ''' Set only on follow cells; it is the master that display, selection and component inserts are
    ''' forwarded to.
    ''' </summary>
    Private mMergeMasterCell As RDCell = Nothing
    ''' <summary>
    ''' On a master, the follow cells covered by the merge; Unmerge and ReorganizeMerging walk this
    ''' list.
    ''' </summary>
    Private mMergeCells As New RDCells
    ''' <summary>
    ''' On a master, the grid rectangle of the merge; UpdateMergeInfo moves Right and Bottom out one
    ''' cell at a time.
    ''' </summary>
    Private mMergeCoordinates As RDCommon.GridCordinates
    Private mMergeWidth As Integer
    Private mMergeHeight As Integer
#End Region

    ''' <summary>
    ''' Resets the cell to an ordinary unmerged cell; assigning Nothing sets the coordinates and the
    ''' merged width and height to zero.
    ''' </summary>
    Private Sub ReinitMergeInformation()
        mMergeType = eMergeType.None
        mMergeMasterCell = Nothing
        mMergeCells = New RDCells
        mMergeCoordinates = Nothing
        mMergeWidth = Nothing
        mMergeHeight = Nothing
    End Sub

    ''' <summary>
    ''' Edits should target the master when this cell is a follow, because the master holds the
    ''' merged contents.
    ''' </summary>
    Public ReadOnly Property RealCellForUpdate() As RDCell
        Get
            If Me.isMergedFollow Then
                Return Me.mMergeMasterCell
            End If
            Return Me
        End Get
    End Property

    Public ReadOnly Property isMerged() As Boolean
        Get
            Select Case MergeType
                Case eMergeType.None
                    Return False
                Case eMergeType.Master, eMergeType.Follow
                    Return True
                Case Else
                    Log.Debug.Fail("not supported")
                    Return False 'Not reached
            End Select
        End Get
    End Property

    Public ReadOnly Property isMergedFollow() As Boolean
        Get
            Select Case MergeType
                Case eMergeType.None
                    Return False
                Case eMergeType.Master
                    Return False
                Case eMergeType.Follow
                    Return True
                Case Else
                    Log.Debug.Fail("not supported")
                    Return False 'Not reached
            End Select
        End Get
    End Property

    Public ReadOnly Property isMergedMaster() As Boolean
        Get
            Select Case MergeType
                Case eMergeType.None
                    Return False
                Case eMergeType.Master
                    Return True
                Case eMergeType.Follow
                    Return False
                Case Else
                    Log.Debug.Fail("not supported")
                    Return False 'Not reached
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Valid on follow cells only; it compares master references by identity.
    ''' </summary>
    Public Function isMergeDependentOnMe(ByVal lcell As RDCell) As Boolean
        Log.Debug.Assert(Me.isMergedFollow = True, "must be merged follow")
        If Me.mMergeMasterCell Is lcell Then
            Return True
        Else
            Return False
        End If
    End Function

    Public ReadOnly Property MergeType() As eMergeType
        Get
            Return mMergeType
        End Get
    End Property

    'for diagramm.resize
    Public ReadOnly Property MergedGridRangeInfo() As GridRangeInfo
        Get
            Return GridRangeInfo.Cells(mMergeCoordinates.Top, mMergeCoordinates.Left, mMergeCoordinates.Bottom, mMergeCoordinates.Right)
        End Get
    End Property

    Public ReadOnly Property MergeCoordinates() As RDCommon.GridCordinates
        Get
            Return mMergeCoordinates
        End Get
    End Property

    ''' <summary>
    ''' Only a master reports its stored merged width; follows and unmerged cells report their own
    ''' Width.
    ''' </summary>
    Public Property MergedWidth() As Integer
        Get
            If Me.isMerged AndAlso Me.MergeType = eMergeType.Master Then
                Return mMergeWidth
            End If

            Return Me.Width
        End Get
        Set(ByVal value As Integer)
            mMergeWidth = value
        End Set
    End Property

    Public Property MergedHeight() As Integer
        Get
            If Me.isMerged AndAlso Me.MergeType = eMergeType.Master Then
                Return mMergeHeight
            End If

            Return Me.Height
        End Get
        Set(ByVal value As Integer)
            mMergeHeight = value
        End Set
    End Property

    ''' <summary>
    ''' Makes this cell a merge master when given itself, starting the merge rectangle and size from
    ''' its own coordinates and size. Otherwise it becomes a follow of the given master, which
    ''' absorbs its contents. Both cells are expected to share a row pattern.
    ''' </summary>
    Public Sub SetMerged(ByVal lMasterCell As RDCell)
        Log.Trace.Assert(Me.GetRowPattern Is lMasterCell.GetRowPattern, "No information provided")
        ReinitMergeInformation()

        If lMasterCell Is Me Then
            ' *** im a new master
            mMergeCoordinates = Nothing
            mMergeCoordinates.Top = GetCoordinates.Top
            mMergeCoordinates.Left = GetCoordinates.Left
            mMergeCoordinates.Right = GetCoordinates.Right
            mMergeCoordinates.Bottom = GetCoordinates.Bottom
            mMergeType = eMergeType.Master
            mMergeWidth = Width
            mMergeHeight = Height

        Else
            ' *** im part of a new master
            mMergeMasterCell = lMasterCell
            ' The master is updated before the type changes to Follow; the master must already be
            ' set up by its own SetMerged call, or its rectangle starts at zero.
            mMergeMasterCell.UpdateMergeInfo(Me)
            mMergeType = eMergeType.Follow
        End If

    End Sub

    ''' <summary>
    ''' Grows the master's rectangle to include a neighbouring cell, moves that cell's components
    ''' into the master, clears the cell's format and records it as a follow. Example: a master
    ''' ending at column 2 with merged width 80, merging a 60-wide cell in column 3, ends at column
    ''' 3 with width 140.
    ''' </summary>
    Public Sub UpdateMergeInfo(ByVal lCell As RDCell)
        Dim lI As Integer
        Dim lComponents As RDCellComponents
        Dim lComponent As RDCellComponent
        Log.Trace.Assert(Me.GetRowPattern Is lCell.GetRowPattern, "No information provided")

        ' Width and height only grow when the new cell extends the rectangle, so a cell inside the
        ' current span adds nothing; each extension is expected to be exactly one column or row.
        If mMergeCoordinates.Right < lCell.GetCoordinates.Right Then
            Log.Trace.Assert(mMergeCoordinates.Right + 1 = lCell.GetCoordinates.Right, "should be next cell")

            mMergeCoordinates.Right = lCell.GetCoordinates.Right
            mMergeWidth = mMergeWidth + lCell.Width
        End If

        If mMergeCoordinates.Bottom < lCell.GetCoordinates.Bottom Then
            Log.Trace.Assert(mMergeCoordinates.Bottom + 1 = lCell.GetCoordinates.Bottom, "should be next cell")

            mMergeCoordinates.Bottom = lCell.GetCoordinates.Bottom
            mMergeHeight = mMergeHeight + lCell.Height
        End If

        ' The components are copied to a separate list first, because removing them from the
        ' source cell while iterating would change its collection.
        lComponents = New RDCellComponents
        For lI = 1 To lCell.Components.Count
            lComponent = cRDCellComponent(lCell.Components.Item(lI))
            lComponents.Add(lComponent)
        Next

        ' Removal runs from the last key down, so each lower key is still present when reached.
        For lI = lCell.Components.Count To 1 Step -1
            lComponent = cRDCellComponent(lCell.Components.Item(lI))
            lCell.RemoveComponentFromCollection(lComponent)
        Next

        For Each lComponent In lComponents.Values
            ' Events are suppressed for each insert, so one merge does not redraw once per
            ' component.
            Me.InsertComponent(lComponent, True)
        Next

        lCell.Format = Nothing

        mMergeCells.Add(lCell)
    End Sub

    ''' <summary>
    ''' Rebuilds a master's merge from the cells now in the row pattern. It finds the rightmost,
    ''' bottommost and bottom-right follow cells that depend on this master, and resets the merge if
    ''' none remain. Otherwise it gathers every cell inside the resulting rectangle and merges them
    ''' again through an RDRange. Calling it on a non-master only reports a failure.
    ''' </summary>
    Public Sub ReorganizeMerging(ByVal lActualCellsInRowPattern As RDCells)
        Dim lCellIndex1 As RDCell
        Dim lLeftTopCell As RDCell = Nothing
        Dim lRightTopCell As RDCell = Nothing
        Dim lRightBottomCell As RDCell = Nothing
        Dim lLeftBottomCell As RDCell = Nothing

        Dim lCellIndex2 As RDCell

        If Me.isMergedMaster Then
            Dim lCleanlist As New RDCells

            For Each lCellIndex1 In mMergeCells.Values
                If Not lActualCellsInRowPattern.ContainsValue(lCellIndex1) Then
                    lCleanlist.Add(lCellIndex1)
                End If
            Next

            ' All corners start at the master, so the rectangle cannot be smaller than the master
            ' cell.
            lLeftTopCell = Me
            lLeftBottomCell = Me
            lRightTopCell = Me
            lRightBottomCell = Me

            For Each lCellIndex1 In lActualCellsInRowPattern.Values
                If lCellIndex1.isMergedFollow Then
                    If lCellIndex1.isMergeDependentOnMe(Me) Then
                        If lCellIndex1.GetCoordinates.Top < lLeftTopCell.GetCoordinates.Top OrElse _
                           lCellIndex1.GetCoordinates.Left < lLeftTopCell.GetCoordinates.Left Then
                            Log.Debug.Fail("should not happend")
                        End If

                        If lCellIndex1.GetCoordinates.Right > lRightTopCell.GetCoordinates.Right Then
                            If lCellIndex1.GetCoordinates.Top < lRightTopCell.GetCoordinates.Top Then
                                Log.Debug.Fail("should not happend")
                            End If

                            lRightTopCell = lCellIndex1
                        End If

                        If lCellIndex1.GetCoordinates.Bottom > lLeftBottomCell.GetCoordinates.Bottom Then
                            If lCellIndex1.GetCoordinates.Left > lLeftBottomCell.GetCoordinates.Left Then
                                Log.Debug.Fail("should not happend")
                            End If

                            lLeftBottomCell = lCellIndex1
                        End If

                        ' The bottom-right corner moves to any follow that reaches further down or
                        ' further right.
                        If lCellIndex1.GetCoordinates.Bottom > lRightBottomCell.GetCoordinates.Bottom OrElse _
                           lCellIndex1.GetCoordinates.Right > lRightBottomCell.GetCoordinates.Right Then
                            lRightBottomCell = lCellIndex1
                        End If
                    End If
                End If
            Next

            Log.Debug.Assert(lLeftTopCell Is Me, "left top cannot be right bottom")

            ' If no follow moved any corner, the master stands alone and its merge information is
            ' reset.
            If lLeftTopCell Is lRightBottomCell Then
                ' no merge at all
                Me.ReinitMergeInformation()
            Else
                Log.Debug.Assert(lLeftBottomCell.GetCoordinates.Bottom = lRightBottomCell.GetCoordinates.Bottom, "bottoms must be in same row")
                Log.Debug.Assert(lRightTopCell.GetCoordinates.Right = lRightBottomCell.GetCoordinates.Right, "rights must be in same row")
                Log.Debug.Assert(lLeftTopCell.GetCoordinates.Top = lRightTopCell.GetCoordinates.Top AndAlso _
                                 lLeftTopCell.GetCoordinates.Top = Me.GetCoordinates.Top, "tops must be in same row")
                Log.Debug.Assert(lLeftTopCell.GetCoordinates.Left = lLeftBottomCell.GetCoordinates.Left AndAlso _
                                 lLeftTopCell.GetCoordinates.Left = Me.GetCoordinates.Left, "lefts must be in same row")

                ' The rectangle spans from the master's top-left to the bottom of the lowest
                ' follow and the right of the rightmost follow.
                Dim lMergeCoords As RDCommon.GridCordinates
                lMergeCoords = Nothing
                lMergeCoords.Top = lLeftTopCell.GetCoordinates.Top
                lMergeCoords.Left = lLeftTopCell.GetCoordinates.Left
                lMergeCoords.Bottom = lLeftBottomCell.GetCoordinates.Bottom
                lMergeCoords.Right = lRightBottomCell.GetCoordinates.Right

                Dim lCellsInSelection As New RDCells

                For Each lCellIndex1 In lActualCellsInRowPattern.Values
                    ' Only cells fully inside the rectangle take part in the new merge.
                    If lCellIndex1.GetCoordinates.Top >= lMergeCoords.Top _
                    AndAlso lCellIndex1.GetCoordinates.Bottom <= lMergeCoords.Bottom _
                    AndAlso lCellIndex1.GetCoordinates.Left >= lMergeCoords.Left _
                    AndAlso lCellIndex1.GetCoordinates.Right <= lMergeCoords.Right Then
                        lCellsInSelection.Add(lCellIndex1)
                    End If
                Next

                Dim lSelection As RDRange
                lSelection = New RDRange(lMergeCoords, lCellsInSelection, -1, -1)
                lSelection.Merge()
            End If

            ' After re-merging, every follow still pointing to this master should be in
            ' mMergeCells; any other is reported in debug builds.
            For Each lCellIndex2 In lActualCellsInRowPattern.Values
                ' *** Check for no relicts
                If Not lCellIndex2 Is Me AndAlso _
                   lCellIndex2.isMergedFollow AndAlso _
                   lCellIndex2.isMergeDependentOnMe(Me) AndAlso Not mMergeCells.ContainsValue(lCellIndex2) Then
                    Log.Debug.Fail("not possible")
                End If
            Next
        Else
            Log.Debug.Fail("wow")
        End If
    End Sub

    ''' <summary>
    ''' Used while loading, when a follow cell finds its master by Guid; a cell that is already
    ''' registered is reported and not added twice.
    ''' </summary>
    Public Sub RegisterDeserializedMergedFollowCell(ByVal lCell As RDCell)
        If Not mMergeCells.ContainsValue(lCell) Then
            mMergeCells.Add(lCell)
        Else
            Log.Debug.Fail("wow")
        End If
    End Sub

    Private Sub ContextMenuUnMerge(ByVal sender As Object, ByVal e As EventArgs)
        Unmerge()
    End Sub

    ''' <summary>
    ''' Resets every follow cell, gives each one the master's format through the Format setter,
    ''' which stores a clone, then resets the master and redraws its block. The components moved in
    ''' by merging stay on the master.
    ''' </summary>
    Public Sub Unmerge()
        Dim lCellIndex As RDCell
        Log.Debug.Assert(Me.isMerged AndAlso Me.MergeType = eMergeType.Master, "No information provided")

        For Each lCellIndex In mMergeCells.Values
            lCellIndex.ReinitMergeInformation()
            lCellIndex.Format = Me.Format()
        Next

        ReinitMergeInformation()
        ' end of reinit
        ' now undo not implemented (not needed then)

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.CELL_ITS_COMPONENTS_AND_LIST, Me.GetCorrespondingBlock)
    End Sub

    ''' <summary>
    ''' Parses the merge type by enum name. A master reads its merged width, height and rectangle
    ''' from attributes. A follow looks up its master's Guid in the element registry and registers
    ''' with it, so the master's cell must be loaded first. An undefined type leaves mMergeType
    ''' unchanged.
    ''' </summary>
    Private Sub DeserializeMergeNode(ByVal lMergeNode As Xml.XmlElement)
        Dim lMergeTypeString As String
        lMergeTypeString = lMergeNode.GetAttribute("type")

        If System.Enum.IsDefined(GetType(eMergeType), lMergeTypeString) Then
            mMergeType = CInt(System.Enum.Parse(GetType(eMergeType), lMergeTypeString))
        Else
            Log.Trace.Fail("Undefined Merge Type: " & lMergeTypeString)
        End If
        If Me.isMergedMaster Then
            mMergeWidth = Int32.Parse(lMergeNode.GetAttribute("width"))
            mMergeHeight = Int32.Parse(lMergeNode.GetAttribute("height"))
            mMergeCoordinates = Nothing

            Dim lMergeMasterNode As XmlElement = lMergeNode.SelectSingleNode("MergeCoordinates")
            mMergeCoordinates.Top = Int32.Parse(lMergeMasterNode.GetAttribute("top"))
            mMergeCoordinates.Bottom = Int32.Parse(lMergeMasterNode.GetAttribute("bottom"))
            mMergeCoordinates.Left = Int32.Parse(lMergeMasterNode.GetAttribute("left"))
            mMergeCoordinates.Right = Int32.Parse(lMergeMasterNode.GetAttribute("right"))

        ElseIf Me.isMergedFollow Then
            Dim lMergeMasterNode As XmlElement = lMergeNode.SelectSingleNode("Guid")
            If RDReportCommon.Elements.ContainsKey(lMergeMasterNode.InnerText) Then
                Dim lMasterAsObject As Object = RDReportCommon.Elements.Item(lMergeMasterNode.InnerText)
                If TypeOf lMasterAsObject Is RDCell Then
                    mMergeMasterCell = RDReportCommon.cRDCell(lMasterAsObject)
                    mMergeMasterCell.RegisterDeserializedMergedFollowCell(Me)
                Else
                    Log.Debug.Fail("Cast not proper!")
                End If
            Else
                Log.Debug.Fail("Element not in the list!")
            End If
        Else
            Log.Debug.Fail("not implemented")
        End If
    End Sub

    ''' <summary>
    ''' Writes the merge type name. A master adds its merged width, height and a MergeCoordinates
    ''' child, and a follow adds its master's Guid. DeserializeMergeNode reads the same names back.
    ''' </summary>
    Private Sub AppendSerializedMergeNode(ByVal lXmlCell As XmlElement)
        Dim lMergeMaster As XmlElement = Nothing
        Dim lMergeNode As XmlElement = SerializeXMLDocument.CreateElement("Merge")

        lMergeNode.SetAttribute("type", MergeType.ToString)
        lXmlCell.AppendChild(lMergeNode)
        If Me.isMergedMaster Then
            lMergeNode.SetAttribute("width", CStr(MergedWidth))
            lMergeNode.SetAttribute("height", CStr(MergedHeight))

            lMergeMaster = SerializeXMLDocument.CreateElement("MergeCoordinates")
            lMergeMaster.SetAttribute("top", CStr(MergeCoordinates.Top))
            lMergeMaster.SetAttribute("bottom", CStr(MergeCoordinates.Bottom))
            lMergeMaster.SetAttribute("left", CStr(MergeCoordinates.Left))
            lMergeMaster.SetAttribute("right", CStr(MergeCoordinates.Right))

            lMergeNode.AppendChild(lMergeMaster)
        ElseIf Me.isMergedFollow Then
            Dim lGuidNode As XmlElement = SerializeXMLDocument.CreateElement("Guid")
            lGuidNode.InnerText = mMergeMasterCell.Guid
            lMergeNode.AppendChild(lGuidNode)
        Else
            Log.Debug.Fail("not an option")
        End If
    End Sub

    Private Sub AppendMergeXML(ByVal lXmlCell As XmlElement)
        If Me.isMergedMaster Then
            ' Spans count inclusive cells: Left 2 and Right 4 give colspan 3, and Top 5 and Bottom
            ' 5 give rowspan 1.
            lXmlCell.SetAttribute("colspan", CStr(mMergeCoordinates.Right - mMergeCoordinates.Left + 1))
            lXmlCell.SetAttribute("rowspan", CStr(mMergeCoordinates.Bottom - mMergeCoordinates.Top + 1))
        ElseIf Me.isMergedFollow Then
            ' no export necessary for a merged follow cell!
        Else
            Log.Debug.Fail("not implemented")
        End If
    End Sub


#End Region

#Region "Cut and Paste"
    ''' <summary>
    ''' Copying wraps the cell in a selection and hands it to the clipboard, with iCutMode marking a
    ''' cut.
    ''' </summary>
    Public Overrides Sub Copy(ByVal iCutMode As Boolean)
        Dim lSelection As RDSelection
        lSelection = New RDSelection(Me)
        RDClipBoard.SetClipBoardEntry(lSelection, iCutMode)
    End Sub

    ''' <summary>
    ''' The block does the paste, anchored at this cell's grid coordinates.
    ''' </summary>
    Public Overrides Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)
        Me.GetCorrespondingBlock.PasteAt(iElement, iCut, iOnlyContents, Me.GetCoordinates)
    End Sub

#End Region


End Class
