' Shows one RDFormat as a catalog tile. The tile can be dragged as a copy and can edit the format
' through style events. RenderContent clones the format onto a temporary RDCell, renders that cell
' to an image on pnlComponent, then tears the cell down and puts the same tooltip text on the
' control and all its children. The flags, Format and DisplayString are read only when
' RenderContent or setContextMenu runs, so set them first; with Format left at Nothing,
' RenderContent's exception is logged and swallowed. setContextMenu can subscribe the Format_*
' handlers to the format's CellStyle and TextStyle events. Each handler fetches the format through
' GuardEventingOrGetVisibleFormat, changes it and reports the change through
' RDReportCommon.OnElementChanged. The mouse handlers, wired to the control and its inner panels,
' highlight the tile on hover and start a copy drag of Format on a left press followed by a move.
Partial Public Class RDFormatCatalogCell
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' True only while the constructor runs InitializeComponent; set back to False right after.
    ''' </summary>
    Private mInitializing As Boolean = False
    Private mDisposing As Boolean = False

    ''' <summary>
    ''' This CellFormat will be shown
    ''' </summary>
    ''' <remarks></remarks>
    Private mFormat As RDFormat

    ''' <summary>
    '''  if the cell style should be offered
    ''' </summary>
    Private mCellFormatAllowed As Boolean = True

    ''' <summary>
    ''' If the text style should be offered
    ''' </summary>
    Private mTextFormatAllowed As Boolean = True

    ''' <summary>
    ''' If the break line should be highlighted
    ''' </summary>
    Private mHighlightBreakLine As Boolean = False

    ''' <summary>
    ''' Checked by both MouseEnter and MouseLeave, so when False the tile keeps its current back
    ''' colors in both directions.
    ''' </summary>
    Private mHighlightOnMouseOver As Boolean = True

    ''' <summary>
    '''  If the area to show the style type (Cell, Text, Both) should be shown
    ''' </summary>
    Private mShowFormatTypeArea As Boolean = True

    ''' <summary>
    ''' If the tool tip should be shown or not
    ''' </summary>
    Private mShowToolTip As Boolean = True

    ''' <summary>
    ''' Read only in MouseDown; MouseMove starts a drag from mMouseDown alone, so this gates drags
    ''' at the moment the button is pressed.
    ''' </summary>
    Private mDragAndDropEnabled As Boolean = True

    ''' <summary>
    ''' Nothing means RenderContent derives the text from the format. RenderContent writes its
    ''' result back here, so after the first call it is usually no longer Nothing, and later calls
    ''' keep that text even if Format changes, unless DisplayString is set to Nothing again.
    ''' </summary>
    Private mDisplayString As String = Nothing

    ''' <summary>
    ''' Passed as the second argument to RDReportCommon.RenderImageForCell when RenderContent draws
    ''' the preview.
    ''' </summary>
    Private mRestrictBordersAndPadding As Boolean = False

    Private mOldWidth As Integer = -1
    Private mOldHeight As Integer = -1

    ''' <summary>
    ''' Holds the ToolTip made by the latest RenderContent, so the next call can dispose it before
    ''' making a new one; RenderContentOld does not store its tooltips here.
    ''' </summary>
    Private mToolTip As System.Windows.Forms.ToolTip = Nothing

#Region "properties / constructor"

    Public Sub New()
        ' The flag brackets the designer setup so code that runs during InitializeComponent can
        ' tell construction is in progress.
        mInitializing = True

        InitializeComponent()

        mInitializing = False
    End Sub

    ''' <summary>
    ''' This CellFormat will be shown
    ''' </summary>
    ''' <remarks>
    ''' Defaults to Nothing
    ''' </remarks>
    Public Property Format() As RDFormat
        Get
            ' Nothing until a caller assigns a format; RenderContent, the context menu and
            ' dragging all need it set.
            Return mFormat
        End Get
        Set(ByVal Value As RDFormat)
            ' Only stores the reference: nothing is re-rendered and no event handlers move from
            ' the old format to the new one. To switch formats, call RemoveEventsFromFormat on the
            ' old one, then setContextMenu and RenderContent for the new one.
            mFormat = Value
        End Set
    End Property

    ''' <summary>
    '''  if the cell style should be offered
    ''' </summary>
    ''' <remarks>
    ''' Defaults to True
    ''' </remarks>
    Public Property CellFormatAllowed() As Boolean
        Get
            ' Together with TextFormatAllowed this picks which text and tooltip RenderContent
            ' uses. When both are True the whole format's Text and Description are taken.
            Return mCellFormatAllowed
        End Get
        Set(ByVal Value As Boolean)
            mCellFormatAllowed = Value
        End Set
    End Property

    ''' <summary>
    ''' If the text style should be offered
    ''' </summary>
    ''' <remarks>
    ''' Defaults to True
    ''' </remarks>
    Public Property TextFormatAllowed() As Boolean
        Get
            ' When only one of the two allow flags is True, RenderContent takes text and tooltip
            ' from just that style part, and only if the format has it.
            Return mTextFormatAllowed
        End Get
        Set(ByVal Value As Boolean)
            mTextFormatAllowed = Value
        End Set
    End Property

    ''' <summary>
    ''' If the break line should be highlighted
    ''' </summary>
    ''' <remarks>
    ''' Defaults to False
    ''' </remarks>
    Public Property HighlightBreakLine() As Boolean
        Get
            ' Only affects hover coloring: when True, pnlBreakLine is recolored along with the
            ' selection panels on enter and leave.
            Return mHighlightBreakLine
        End Get
        Set(ByVal Value As Boolean)
            mHighlightBreakLine = Value
        End Set
    End Property

    Public Property HighlightOnMouseOver() As Boolean
        Get
            ' Read on every enter and leave event, so changing it between the two can leave the
            ' tile highlighted.
            Return mHighlightOnMouseOver
        End Get
        Set(ByVal Value As Boolean)
            mHighlightOnMouseOver = Value
        End Set
    End Property

    ''' <summary>
    '''  If the area to show the style type (Cell, Text, Both) should be shown
    ''' </summary>
    ''' <remarks>
    ''' Defaults to True
    ''' </remarks>
    Public Property ShowFormatTypeArea() As Boolean
        Get
            ' When False, RenderContent and RenderContentOld hide pnlFormatSigns and pnlBreakLine;
            ' no code here shows them again if this is later set to True.
            Return mShowFormatTypeArea
        End Get
        Set(ByVal Value As Boolean)
            mShowFormatTypeArea = Value
        End Set
    End Property

    ''' <summary>
    ''' If the tool tip should be shown or not
    ''' </summary>
    ''' <remarks>
    ''' Defaults to True
    ''' </remarks>
    Public Property ShowToolTip() As Boolean
        Get
            ' Checked at render time only; a tooltip attached by an earlier render stays in place
            ' when this is later set to False.
            Return mShowToolTip
        End Get
        Set(ByVal Value As Boolean)
            mShowToolTip = Value
        End Set
    End Property

    ''' <summary>
    ''' If the Cell should act as a source for Drag and Drop
    ''' </summary>
    ''' <remarks>
    ''' Defaults to True
    ''' </remarks>
    Public Property DragAndDropEnabled() As Boolean
        Get
            Return mDragAndDropEnabled
        End Get
        Set(ByVal Value As Boolean)
            mDragAndDropEnabled = Value
        End Set
    End Property

    ''' <summary>
    ''' The text shown in the preview
    ''' </summary>
    ''' <remarks>
    ''' Defaults to Nothing
    ''' </remarks>
    Public Property DisplayString() As String
        Get
            ' Returns whatever RenderContent last wrote back, which may differ from the value
            ' assigned here.
            Return mDisplayString
        End Get
        Set(ByVal Value As String)
            ' Assigning Nothing makes the next RenderContent derive the text from the format
            ' again.
            mDisplayString = Value
        End Set
    End Property

    Public Property RestrictBordersAndPadding() As Boolean
        Get
            ' Forwarded unchanged to RDReportCommon.RenderImageForCell by RenderContent.
            Return mRestrictBordersAndPadding
        End Get
        Set(ByVal Value As Boolean)
            mRestrictBordersAndPadding = Value
        End Set
    End Property

#End Region

#Region "public functions"

    Public Sub RenderContent()
        ' The shared flag is saved here and restored in Finally, so a nested call or an exception
        ' leaves RDCommon.SuppressEvents as it was before this method ran.
        Dim lOldSuppressEventsState As Boolean = RDCommon.SuppressEvents
        Try
            ' The temporary cell is built, filled, rendered and removed below while the shared
            ' SuppressEvents flag is set.
            RDCommon.SuppressEvents = True

            ' this is was in before in the constructor
            If Me.mShowFormatTypeArea = False Then
                ' Only hides; neither panel is made visible again here.
                Me.pnlFormatSigns.Visible = False
                Me.pnlBreakLine.Visible = False
            End If

            ' >display string
            If mDisplayString Is Nothing Then
                ' Uses And, not AndAlso, so both operands are always evaluated. In the Else branch
                ' at most one flag is True, so at most one of the two assignments below can apply.
                If Me.mCellFormatAllowed And Me.mTextFormatAllowed Then
                    Me.mDisplayString = Format.Text
                Else
                    ' Example: CellFormatAllowed True, TextFormatAllowed False and the format has
                    ' a cell style gives CellStyle.Text. If the allowed style part is missing, or
                    ' both flags are False, mDisplayString stays Nothing.
                    If Me.mCellFormatAllowed And Format.HasCellStyle Then
                        Me.mDisplayString = Format.CellStyle.Text
                    End If
                    If Me.mTextFormatAllowed And Format.HasTextStyle Then
                        Me.mDisplayString = Format.TextStyle.Text
                    End If
                End If
            Else
                ' An empty string and a single space are treated alike; both are replaced with the
                ' text RDCommon.GetTextFromBW returns for these arguments.
                If Me.mDisplayString = String.Empty OrElse Me.mDisplayString = " " Then
                    Me.mDisplayString = RDCommon.GetTextFromBW("454", "AaBbCcYyZz", "", "", "", "")
                Else
                    Me.mDisplayString = Me.mDisplayString
                End If
            End If

            ' eventing
            RemoveHandler pnlComponent.MouseEnter, AddressOf RDFormatCatalogCell_MouseEnter
            ' Removing before adding leaves one subscription per event however often RenderContent
            ' runs. VB's RemoveHandler does nothing when the delegate is not attached, and a
            ' delegate to the same method on Me compares equal to the one wired by the Handles
            ' clause.
            RemoveHandler pnlComponent.MouseLeave, AddressOf RDFormatCatalogCell_MouseLeave
            RemoveHandler pnlComponent.MouseDown, AddressOf RDFormatCatalogCell_MouseDown
            RemoveHandler pnlComponent.MouseUp, AddressOf RDFormatCatalogCell_MouseUp
            RemoveHandler pnlComponent.MouseMove, AddressOf RDFormatCatalogCell_MouseMove
            AddHandler pnlComponent.MouseEnter, AddressOf RDFormatCatalogCell_MouseEnter ' new style
            AddHandler pnlComponent.MouseLeave, AddressOf RDFormatCatalogCell_MouseLeave
            AddHandler pnlComponent.MouseDown, AddressOf RDFormatCatalogCell_MouseDown
            AddHandler pnlComponent.MouseUp, AddressOf RDFormatCatalogCell_MouseUp
            AddHandler pnlComponent.MouseMove, AddressOf RDFormatCatalogCell_MouseMove

            ' creating cell
            Dim lTempCell As New RDCell
            ' The cell gets the result of Format.Clone as its own format, which is marked
            ' temporary before anything is rendered.
            lTempCell.OwnFormat = Me.Format.Clone
            lTempCell.OwnFormat.IsTemporary = True

            'get text from format catalog
            Dim placeholderComp As New RDCellComponent(lTempCell)
            ' One component with a text field is inserted so the rendered cell has text content to
            ' draw with the format.
            placeholderComp.CreateTextField()
            lTempCell.InsertField(placeholderComp)

            ' Format Painter: the preview cell is behind the real cell
            lTempCell.Width = Me.pnlComponent.Width
            lTempCell.Height = Me.pnlComponent.Height

            ' rendering
            Dim lImage As System.Drawing.Image
            ' The image must be produced before the teardown below, which clears the cell's
            ' children and format.
            lImage = RDReportCommon.RenderImageForCell(lTempCell, Me.mRestrictBordersAndPadding)
            ' Undoes what the temporary cell leaves behind: its children, its format reference and
            ' any entry under its Guid in RDReportCommon's elements.
            lTempCell.Delete_Children()
            lTempCell.Format = Nothing
            RDReportCommon.Elements_Remove(lTempCell.Guid)

            ' The image replaces any earlier preview image on the panel.
            Me.pnlComponent.Image = lImage

            ' tool tips
            Dim tmptTooltip As String = ""
            If mCellFormatAllowed And mTextFormatAllowed Then
                tmptTooltip = Me.Format.Description
            Else
                If mCellFormatAllowed And Format.HasCellStyle Then
                    tmptTooltip = Me.Format.CellStyle.Description
                End If
                If mTextFormatAllowed And Format.HasTextStyle Then
                    tmptTooltip = Me.Format.TextStyle.Description
                End If
            End If
            If Me.mShowToolTip Then
                If mToolTip IsNot Nothing Then
                    ' The previous ToolTip is disposed first, so repeated renders do not leave
                    ' several ToolTip components on the same controls.
                    mToolTip.Dispose()
                End If
                Dim tmpToolTip As New System.Windows.Forms.ToolTip
                mToolTip = tmpToolTip
                ' 1,000,000 ms is about 16.7 minutes, so the tip stays up for as long as the
                ' pointer rests on the tile.
                tmpToolTip.AutoPopDelay = 1000000
                tmpToolTip.SetToolTip(Me, tmptTooltip)
                ' SetToolTip only covers the control it is given; FillToolTip walks every nested
                ' child so hovering any inner panel shows the same text.
                FillToolTip(Me, tmpToolTip, tmptTooltip)
            End If

        Catch ex As Exception
            ' Any failure, for example Format being Nothing, is logged and swallowed; the panel
            ' keeps whatever image it had before.
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
        Finally
            ' Runs on success and on failure, restoring the caller's suppression state.
            RDCommon.SuppressEvents = lOldSuppressEventsState
        End Try

    End Sub
    ''' <summary>
    ''' Builds the preview from live child controls instead of an image. A Label is positioned by
    ''' hand inside pnlComponent, with the designer's border and padding panels added around it. The
    ''' format is read directly, not cloned, and mDisplayString is read but never written back.
    ''' Tooltips made here are not kept in mToolTip.
    ''' </summary>
    Public Sub RenderContentOld()
        Try

            ' this is was in before in the constructor
            If Me.mShowFormatTypeArea = False Then
                ' Only hides; nothing here makes these panels visible again.
                Me.pnlFormatSigns.Visible = False
                Me.pnlBreakLine.Visible = False
            End If

            ' show format preview
            Me.pnlComponent.Controls.Clear()
            Dim lTempLabel As New System.Windows.Forms.Label

            ' first font is correct? and temporary format
            Dim lTempFormat As RDFormat = Me.Format
            ' Font and colors are taken from the text style only when it exists and text
            ' formatting is allowed; otherwise the label keeps its defaults and the text-style
            ' sign is hidden.
            If lTempFormat.HasTextStyle AndAlso Me.mTextFormatAllowed Then
                Me.pctTextStyle.Visible = True
                lTempLabel.Font = lTempFormat.TextStyle.Font
                lTempLabel.ForeColor = lTempFormat.TextStyle.TextColor
                lTempLabel.BackColor = lTempFormat.TextStyle.BackgroundColor
            Else
                Me.pctTextStyle.Visible = False
            End If

            ' second display string
            Dim lTempRDFormat As RDFormat = Me.Format
            ' The same text choice as RenderContent, but the result goes only into the label. A
            ' Nothing display string with no usable style leaves the label text empty.
            If mDisplayString Is Nothing Then
                If Me.mCellFormatAllowed And Me.mTextFormatAllowed Then
                    lTempLabel.Text = Me.Format.Text
                Else
                    If Me.mCellFormatAllowed And Format.HasCellStyle Then
                        lTempLabel.Text = Me.Format.CellStyle.Text
                    End If
                    If Me.mTextFormatAllowed And Format.HasTextStyle Then
                        lTempLabel.Text = Me.Format.TextStyle.Text
                    End If
                End If
            Else
                ' An empty string or a single space is replaced with the text from
                ' RDCommon.GetTextFromBW for these arguments.
                If Me.mDisplayString = String.Empty OrElse Me.mDisplayString = " " Then
                    lTempLabel.Text = RDCommon.GetTextFromBW("454", "AaBbCcYyZz", "", "", "", "")
                Else
                    lTempLabel.Text = Me.mDisplayString
                End If
            End If

            ' AutoSize is set before the alignment math below, so the Width and Height used there
            ' follow the label's text and font.
            lTempLabel.AutoSize = True

            ' >cellstyle
            If lTempRDFormat.HasCellStyle AndAlso Me.mCellFormatAllowed Then
                Me.pctCellStyle.Visible = True

                ' new code for new structure with pnlContent
                Dim lTmpDim(3) As Integer
                lTmpDim(0) = 0 ' borderTop
                lTmpDim(1) = 0 ' borderBottom
                lTmpDim(2) = 0 ' borderLeft
                lTmpDim(3) = 0 ' borderRight

                With lTempRDFormat
                    ' >customborders

                    ' config pnlComponent
                    If .CellStyle.BorderStyleLead <> RDCellStyle.eBorderStyle.None Then
                        pnlBorderLead.BackColor = .CellStyle.BorderColorLead
                        pnlBorderLead.Width = .CellStyle.BorderWidthLead
                        lTmpDim(2) = .CellStyle.BorderWidthLead
                        pnlComponent.Controls.Add(pnlBorderLead)
                    End If

                    If .CellStyle.BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then
                        pnlBorderTrail.BackColor = .CellStyle.BorderColorTrail
                        pnlBorderTrail.Width = .CellStyle.BorderWidthTrail
                        lTmpDim(3) = .CellStyle.BorderWidthTrail
                        pnlComponent.Controls.Add(pnlBorderTrail)
                    End If

                    If .CellStyle.BorderStyleTop <> RDCellStyle.eBorderStyle.None Then
                        pnlBorderTop.BackColor = .CellStyle.BorderColorTop
                        pnlBorderTop.Height = .CellStyle.BorderWidthTop
                        lTmpDim(0) = .CellStyle.BorderWidthTop
                        pnlComponent.Controls.Add(pnlBorderTop)

                    End If

                    If .CellStyle.BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then
                        pnlBorderBottom.BackColor = .CellStyle.BorderColorBottom
                        pnlBorderBottom.Height = .CellStyle.BorderWidthBottom
                        lTmpDim(1) = .CellStyle.BorderWidthBottom
                        pnlComponent.Controls.Add(pnlBorderBottom)
                    End If

                    ' Padding amounts, same index order as lTmpDim: 0 top, 1 bottom, 2 lead, 3
                    ' trail.
                    Dim lTmpDimPadding(3) As Integer
                    lTmpDimPadding(0) = 0 ' padding>top/bottom
                    lTmpDimPadding(1) = 0
                    lTmpDimPadding(2) = 0 ' padding>lead/trail
                    lTmpDimPadding(3) = 0

                    ' >paddings
                    If .CellStyle.PaddingLead > 0 Then
                        pnlPaddingLead.BackColor = .CellStyle.BackgroundColor
                        pnlPaddingLead.Width = .CellStyle.PaddingLead
                        lTmpDimPadding(2) = .CellStyle.PaddingLead


                        pnlComponent.Controls.Add(pnlPaddingLead)
                        pnlComponent.Controls.SetChildIndex(pnlPaddingLead, 0)
                    End If

                    If .CellStyle.PaddingTrail > 0 Then
                        pnlPaddingTrail.BackColor = .CellStyle.BackgroundColor
                        pnlPaddingTrail.Width = .CellStyle.PaddingTrail
                        lTmpDimPadding(3) = .CellStyle.PaddingTrail


                        pnlComponent.Controls.Add(pnlPaddingTrail)
                        pnlComponent.Controls.SetChildIndex(pnlPaddingTrail, 0)
                    End If

                    If .CellStyle.PaddingTop > 0 Then
                        pnlPaddingTop.BackColor = .CellStyle.BackgroundColor
                        pnlPaddingTop.Height = .CellStyle.PaddingTop
                        lTmpDimPadding(0) = .CellStyle.PaddingTop

                        pnlComponent.Controls.Add(pnlPaddingTop)
                        pnlComponent.Controls.SetChildIndex(pnlPaddingTop, 0)
                    End If

                    If .CellStyle.PaddingBottom > 0 Then
                        pnlPaddingBottom.BackColor = .CellStyle.BackgroundColor
                        pnlPaddingBottom.Height = .CellStyle.PaddingBottom
                        lTmpDimPadding(1) = .CellStyle.PaddingBottom

                        pnlComponent.Controls.Add(pnlPaddingBottom)
                        pnlComponent.Controls.SetChildIndex(pnlPaddingBottom, 0)
                    End If

                    ' The panel background is the cell color, so any area not covered by the label
                    ' or side panels shows it.
                    pnlComponent.BackColor = .CellStyle.BackgroundColor
                    Select Case lTempFormat.CellStyle.HorizontalAlign
                        Case RDCellStyle.eHAlignVal.BeginOfLine, RDCellStyle.eHAlignVal.Left
                            ' Left alignment puts the label just inside the lead border and
                            ' padding, e.g. a border of 1 and a padding of 2 give Left = 3.
                            lTempLabel.Left = lTmpDim(2) + lTmpDimPadding(2)
                        Case RDCellStyle.eHAlignVal.Center
                            ' Centers within the space left between both borders and paddings,
                            ' then shifts by the lead side. Example: width 100, label 40, lead
                            ' 1+2, trail 1+2 gives (100-40-6)/2 = 27, plus 3 = 30. CInt rounds
                            ' halves to even, so 27.5 becomes 28.
                            lTempLabel.Left = CInt((pnlComponent.Width - lTempLabel.Width - lTmpDim(3) - lTmpDimPadding(3) - lTmpDim(2) - lTmpDimPadding(2)) / 2) + lTmpDim(2) + lTmpDimPadding(2)
                        Case RDCellStyle.eHAlignVal.EndOfLine, RDCellStyle.eHAlignVal.Right
                            ' Right alignment places the label's right edge just inside the trail
                            ' border and padding: 100 - 40 - 1 - 2 = 57.
                            lTempLabel.Left = pnlComponent.Width - lTempLabel.Width - lTmpDim(3) - lTmpDimPadding(3)
                        Case Else
                            ' An unknown alignment is logged, and the label keeps Left = 0.
                            com.sap.bi.et.common.appl.Log.Debug.Fail("Case Else", "")
                    End Select


                    Select Case lTempFormat.CellStyle.VerticalAlign
                        Case RDCellStyle.eVAlignVal.Top
                            lTempLabel.Top = 0 + lTmpDim(0) + lTmpDimPadding(0)
                        Case RDCellStyle.eVAlignVal.Middle
                            ' The same scheme vertically. Example: height 30, label 14, top border
                            ' 1, bottom border 1, no padding gives (30-14-2)/2 = 7, plus 1 = 8.
                            lTempLabel.Top = CInt((pnlComponent.Height - lTempLabel.Height - lTmpDim(1) - lTmpDimPadding(1) - lTmpDim(0) - lTmpDimPadding(0)) / 2) + lTmpDim(0) + lTmpDimPadding(0)
                        Case RDCellStyle.eVAlignVal.Bottom
                            lTempLabel.Top = pnlComponent.Height - lTempLabel.Height - lTmpDim(1) - lTmpDimPadding(1)
                        Case Else
                            ' An unknown vertical alignment is logged, and the label keeps Top =
                            ' 0.
                            com.sap.bi.et.common.appl.Log.Debug.Fail("Case Else", "")
                    End Select



                End With
            Else
                ' Without a usable cell style no border or padding panels are added; the label is
                ' centered in the whole panel on the window color.
                Me.pctCellStyle.Visible = False
                lTempLabel.Left = CInt((pnlComponent.Width - lTempLabel.Width) / 2)
                lTempLabel.Top = CInt((pnlComponent.Height - lTempLabel.Height) / 2)
                pnlComponent.BackColor = System.Drawing.SystemColors.Window
            End If

            ' eventing
            AddHandler lTempLabel.MouseEnter, AddressOf RDFormatCatalogCell_MouseEnter ' new style
            AddHandler lTempLabel.MouseLeave, AddressOf RDFormatCatalogCell_MouseLeave
            AddHandler lTempLabel.MouseDown, AddressOf RDFormatCatalogCell_MouseDown
            AddHandler lTempLabel.MouseUp, AddressOf RDFormatCatalogCell_MouseUp
            AddHandler lTempLabel.MouseMove, AddressOf RDFormatCatalogCell_MouseMove

            ' The label is new on every call, so its handlers are only added. Adding it last keeps
            ' the positions set above and the hover and drag behavior on the text itself.
            pnlComponent.Controls.Add(lTempLabel)

            ' tool tips
            Dim tmptTooltip As String = ""
            If mCellFormatAllowed And mTextFormatAllowed Then
                tmptTooltip = Me.Format.Description
            Else
                If mCellFormatAllowed And Format.HasCellStyle Then
                    tmptTooltip = Me.Format.CellStyle.Description
                End If
                If mTextFormatAllowed And Format.HasTextStyle Then
                    tmptTooltip = Me.Format.TextStyle.Description
                End If
            End If
            ' A new ToolTip is made on every call and none is disposed here, so repeated calls add
            ' tooltip components.
            If Me.mShowToolTip Then
                Dim tmpToolTip As New System.Windows.Forms.ToolTip
                tmpToolTip.AutoPopDelay = 1000000
                tmpToolTip.SetToolTip(Me, tmptTooltip)
                FillToolTip(Me, tmpToolTip, tmptTooltip)
            End If

        Catch ex As Exception
            com.sap.bi.et.common.appl.Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the context menu and updates the text and image
    ''' </summary>
    Public Sub setContextMenu(Optional ByVal iWithEvents As Boolean = True)
        ' set context menu
        RDReportCommon.Controller.RDControl.SetXPContextMenu(Me, Me.Format(Me.mCellFormatAllowed, Me.mTextFormatAllowed, False))

        ' AddEventsToFormat does not remove earlier subscriptions, so each call with True adds
        ' another set, and every handler then runs once per subscription.
        If iWithEvents Then
            AddEventsToFormat(Me.Format)
        End If
    End Sub

    ''' <summary>
    ''' Recursive, depth first: sets the text on the given control, then on each child and their
    ''' children, so every nested panel shows the same tooltip.
    ''' </summary>
    Private Sub FillToolTip(ByVal lControl As Control, ByVal lToolTip As ToolTip, ByVal lToolTipText As String)
        lToolTip.SetToolTip(lControl, lToolTipText)

        If lControl.Controls.Count > 0 Then
            For Each lContainedControl As Control In lControl.Controls
                FillToolTip(lContainedControl, lToolTip, lToolTipText)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Loads the text-style and cell-style sign images from the shared image list; it does not
    ''' depend on Format or on rendering.
    ''' </summary>
    Public Sub FillImages()
        pctTextStyle.Image = com.sap.bi.et.common.BExSharedImageList.Image(com.sap.bi.et.common.BExSharedImageList.BExImage.TextStyle)
        pctCellStyle.Image = com.sap.bi.et.common.BExSharedImageList.Image(com.sap.bi.et.common.BExSharedImageList.BExImage.CellStyle)
    End Sub

    ''' <summary>
    ''' Shows whatever ContextMenu is assigned to this control at the point (X, Y) in this control's
    ''' client coordinates.
    ''' </summary>
    Public Sub ShowContextMenu(ByVal X As Integer, ByVal Y As Integer)
        Me.ContextMenu.Show(Me, New System.Drawing.Point(X, Y))
    End Sub

#End Region

#Region "eventing"

    ''' <summary>
    ''' Subscribes only to the style parts the format has at this moment, and a Nothing format is
    ''' ignored. Every handler acts on Me.Format, not on iFormat, so pass the same object that
    ''' Format holds.
    ''' </summary>
    Friend Sub AddEventsToFormat(ByVal iFormat As RDFormat)
        If Not iFormat Is Nothing Then
            If iFormat.HasCellStyle Then
                AddHandler iFormat.CellStyle.CellStyle_SetBackgroundColor, AddressOf Me.Format_SetBackgroundColor
                AddHandler iFormat.CellStyle.CellStyle_SetHorizontalAlignment, AddressOf Me.Format_SetHorizontalAlignment
                AddHandler iFormat.CellStyle.CellStyle_SetVerticalAlignment, AddressOf Me.Format_SetVerticalAlignment
                AddHandler iFormat.CellStyle.CellStyle_SetWrappingCell, AddressOf Me.Format_SetWrappingCell
                AddHandler iFormat.CellStyle.CellStyle_SetBorder, AddressOf Me.Format_SetBorder
            End If
            If iFormat.HasTextStyle Then
                AddHandler iFormat.TextStyle.TextStyle_SetTextColor, AddressOf Me.Format_SetTextColor
                AddHandler iFormat.TextStyle.TextStyle_SetTextBackgroundColor, AddressOf Me.Format_SetTextBackgroundColor
                AddHandler iFormat.TextStyle.TextStyle_SetTextBoldProperty, AddressOf Me.Format_SetTextBoldProperty
                AddHandler iFormat.TextStyle.TextStyle_SetTextItalicProperty, AddressOf Me.Format_SetTextItalicProperty
                AddHandler iFormat.TextStyle.TextStyle_SetTextSize, AddressOf Me.Format_SetTextSize
                AddHandler iFormat.TextStyle.TextStyle_SetWrappingText, AddressOf Me.Format_SetWrappingText
            End If
        End If
    End Sub
    ''' <summary>
    ''' Mirrors AddEventsToFormat exactly. If HasCellStyle or HasTextStyle changed since the
    ''' handlers were added, the handlers for the part that disappeared are not removed.
    ''' </summary>
    Friend Sub RemoveEventsFromFormat(ByVal iFormat As RDFormat)
        If Not iFormat Is Nothing Then
            If iFormat.HasCellStyle Then
                RemoveHandler iFormat.CellStyle.CellStyle_SetBackgroundColor, AddressOf Me.Format_SetBackgroundColor
                RemoveHandler iFormat.CellStyle.CellStyle_SetHorizontalAlignment, AddressOf Me.Format_SetHorizontalAlignment
                RemoveHandler iFormat.CellStyle.CellStyle_SetVerticalAlignment, AddressOf Me.Format_SetVerticalAlignment
                RemoveHandler iFormat.CellStyle.CellStyle_SetWrappingCell, AddressOf Me.Format_SetWrappingCell
                RemoveHandler iFormat.CellStyle.CellStyle_SetBorder, AddressOf Me.Format_SetBorder
            End If
            If iFormat.HasTextStyle Then
                RemoveHandler iFormat.TextStyle.TextStyle_SetTextColor, AddressOf Me.Format_SetTextColor
                RemoveHandler iFormat.TextStyle.TextStyle_SetTextBackgroundColor, AddressOf Me.Format_SetTextBackgroundColor
                RemoveHandler iFormat.TextStyle.TextStyle_SetTextBoldProperty, AddressOf Me.Format_SetTextBoldProperty
                RemoveHandler iFormat.TextStyle.TextStyle_SetTextItalicProperty, AddressOf Me.Format_SetTextItalicProperty
                RemoveHandler iFormat.TextStyle.TextStyle_SetTextSize, AddressOf Me.Format_SetTextSize
                RemoveHandler iFormat.TextStyle.TextStyle_SetWrappingText, AddressOf Me.Format_SetWrappingText
            End If
        End If
    End Sub

    ''' <summary>
    ''' The guard may set iElement to Nothing, since it is passed ByRef. The color dialog starts
    ''' from the current color. OK stores the color and redraws the content; cancel only redraws the
    ''' selection rectangle.
    ''' </summary>
    Private Sub Format_SetBackgroundColor(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        ' set new value
        Dim lColor As Color = lFormat.BackgroundColor
        If RDCommon.StartColorDialogCellBackground(lColor) Then
            lFormat.BackgroundColor = lColor
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
        Else
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.SelectionRectangle, iElement, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' The guard ensures a cell style exists before the alignment is written; the new value is
    ''' stored as given, then the content is redrawn.
    ''' </summary>
    Private Sub Format_SetHorizontalAlignment(ByVal iGuid As String, ByVal iElement As IRD_Element, ByVal lAlignment As RDCellStyle.eHAlignVal)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        lFormat.HorizontalAlign = lAlignment
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' Same flow as the horizontal case, for vertical alignment.
    ''' </summary>
    Private Sub Format_SetVerticalAlignment(ByVal iGuid As String, ByVal iElement As IRD_Element, ByVal lAlignment As RDCellStyle.eVAlignVal)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        lFormat.VerticalAlign = lAlignment
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' A toggle: every event flips the current wrapping value, so two events in a row restore the
    ''' original.
    ''' </summary>
    Private Sub Format_SetWrappingCell(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        If lFormat.CellWrapping Then
            lFormat.CellWrapping = False
        Else
            lFormat.CellWrapping = True
        End If
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' For one side, SetBorder gets the side and a Boolean that is True exactly when iStyle is
    ''' None, whatever style that side has now. All and None are expanded into four single-side
    ''' calls.
    ''' </summary>
    Private Sub Format_SetBorder(ByVal iOrientation As RDReportCommon.eBorderOrientation, ByVal iStyle As RDCellStyle.eBorderStyle, ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        Select Case iOrientation
            Case RDReportCommon.eBorderOrientation.Top
                If lFormat.CellStyle.BorderStyleTop <> RDCellStyle.eBorderStyle.None Then
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                Else
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                End If
            Case RDReportCommon.eBorderOrientation.Bottom
                If lFormat.CellStyle.BorderStyleBottom <> RDCellStyle.eBorderStyle.None Then
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                Else
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                End If
            Case RDReportCommon.eBorderOrientation.Left
                If lFormat.CellStyle.BorderStyleLead <> RDCellStyle.eBorderStyle.None Then
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                Else
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                End If
            Case RDReportCommon.eBorderOrientation.Right
                If lFormat.CellStyle.BorderStyleTrail <> RDCellStyle.eBorderStyle.None Then
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                Else
                    lFormat.SetBorder(iOrientation, iStyle = RDCellStyle.eBorderStyle.None)
                End If
            Case RDReportCommon.eBorderOrientation.All
                ' Each recursive call runs the guard and its own OnElementChanged, so All or None
                ' gives four side redraws plus the final one, five in total.
                Format_SetBorder(RDReportCommon.eBorderOrientation.Top, RDCellStyle.eBorderStyle.Solid, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Bottom, RDCellStyle.eBorderStyle.Solid, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Left, RDCellStyle.eBorderStyle.Solid, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Right, RDCellStyle.eBorderStyle.Solid, iGuid, iElement)
            Case RDReportCommon.eBorderOrientation.None
                Format_SetBorder(RDReportCommon.eBorderOrientation.Top, RDCellStyle.eBorderStyle.None, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Bottom, RDCellStyle.eBorderStyle.None, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Left, RDCellStyle.eBorderStyle.None, iGuid, iElement)
                Format_SetBorder(RDReportCommon.eBorderOrientation.Right, RDCellStyle.eBorderStyle.None, iGuid, iElement)
            Case Else
                ' An unknown orientation is logged, but the content redraw below still runs.
                com.sap.bi.et.common.appl.Log.Debug.Fail("NA", "")
        End Select

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' Same dialog flow as the cell background, applied to the text color: OK redraws the content,
    ''' cancel only the selection rectangle.
    ''' </summary>
    Private Sub Format_SetTextColor(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        ' set new value
        Dim lColor As Color = lFormat.TextColor
        If RDCommon.StartColorDialogTextColor(lColor) Then
            lFormat.TextColor = lColor
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
        Else
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.SelectionRectangle, iElement, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Seeds the text-background dialog with the current value; only a confirmed choice is stored.
    ''' </summary>
    Private Sub Format_SetTextBackgroundColor(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        ' set new value
        Dim lColor As Color = lFormat.TextBackgroundColor
        If RDCommon.StartColorDialogTextBackgroundColor(lColor) Then
            lFormat.TextBackgroundColor = lColor
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
        Else
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.SelectionRectangle, iElement, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' A toggle: Bold becomes Normal, and any other weight becomes Bold.
    ''' </summary>
    Private Sub Format_SetTextBoldProperty(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        If lFormat.FontWeight = RDTextStyle.eFontWeight.Bold Then
            lFormat.FontWeight = RDTextStyle.eFontWeight.Normal
        Else
            lFormat.FontWeight = RDTextStyle.eFontWeight.Bold
        End If

        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' A toggle: Italic becomes Normal, and any other style becomes Italic.
    ''' </summary>
    Private Sub Format_SetTextItalicProperty(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        If lFormat.FontStyle = RDTextStyle.eFontStyle.Italic Then
            lFormat.FontStyle = RDTextStyle.eFontStyle.Normal
        Else
            lFormat.FontStyle = RDTextStyle.eFontStyle.Italic
        End If
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' The size from the event is stored without any range check.
    ''' </summary>
    Private Sub Format_SetTextSize(ByVal iGuid As String, ByVal iElement As IRD_Element, ByVal iSize As Short)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        lFormat.FontSize = iSize
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub
    ''' <summary>
    ''' A toggle of text wrapping, like the cell wrapping handler.
    ''' </summary>
    Private Sub Format_SetWrappingText(ByVal iGuid As String, ByVal iElement As IRD_Element)
        Dim lFormat As RDFormat = GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
        If lFormat Is Nothing Then
            Exit Sub
        End If

        If lFormat.TextWrapping Then
            lFormat.TextWrapping = False
        Else
            lFormat.TextWrapping = True
        End If
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Content, iElement, Nothing)
    End Sub

    ''' <summary>
    ''' Always works on Me.Format; the format is never looked up from iGuid or iElement. Returns
    ''' Nothing when there is no format or the requested style part ("cell" or "text") is missing.
    ''' Any other style type is logged but the format is still returned. Callers stop on Nothing.
    ''' </summary>
    Private Function GuardEventingOrGetVisibleFormat(ByVal iGuid As String, ByRef iElement As IRD_Element, ByVal iStyleType As String) As RDFormat
        'Check if CellFormat should belong to an Element
        ' if from format manager and the the element reference is nothing already
        ' otherwise use element which is directly coming from the eventing

        Dim VisibleStyle As Boolean = False
        Dim lFormat As RDFormat

        ' Me.Format is read once into lFormat; every check below uses that value.
        lFormat = Me.Format

        'Set iElement to nothing, so that the style won't be connected to element
        If Me.Format.OwnerElementCreatedManually() = True Then
            ' iElement is ByRef, so clearing it here also clears the caller's variable; the caller
            ' then passes Nothing to OnElementChanged.
            iElement = Nothing
        End If

        ' guarding code so that we don't need to check something every time below
        If lFormat Is Nothing Then
            com.sap.bi.et.common.appl.Log.Debug.Fail("not allowed! Check who is calling!", "")
            Return Nothing
        Else
            Select Case iStyleType
                Case "cell"
                    If Not lFormat.HasCellStyle Then
                        com.sap.bi.et.common.appl.Log.Debug.Fail("This format is not correct. Parent elements are not clear specified", "")
                        Return Nothing
                    End If
                Case "text"
                    If Not lFormat.HasTextStyle Then
                        com.sap.bi.et.common.appl.Log.Debug.Fail("This format is not correct. Parent elements are not clear specified", "")
                        Return Nothing
                    End If
                Case Else
                    ' Falls through to return the format even though the style type was not
                    ' recognized.
                    com.sap.bi.et.common.appl.Log.Debug.Fail("What do you want?", "")
            End Select
        End If

        Return lFormat
    End Function

#End Region

#Region "UI events"

    Private Sub RDFormatCatalogCell_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
    End Sub

    ' Width property has to be overwritten because of ratio calculation
    Public Overloads Property Width() As Integer
        Get
            ' Overloads with the same signature hides the base property by name; code holding this
            ' control as a Control or UserControl goes straight to the base Width. Both paths end
            ' at MyBase.Width.
            Return MyBase.Width
        End Get
        Set(ByVal Value As Integer)
            MyBase.Width = Value

        End Set
    End Property
    Public Overloads Property Size() As Drawing.Size
        Get
            ' Same pattern as Width: a pass-through to MyBase.Size.
            Return MyBase.Size
        End Get
        Set(ByVal Value As Drawing.Size)
            MyBase.Size = Value
        End Set
    End Property

    ''' <summary>
    ''' Wired to the control and every inner panel and picture. Moving between two children raises a
    ''' Leave then an Enter, so the tile stays highlighted while the pointer is anywhere on it.
    ''' </summary>
    Public Sub RDFormatCatalogCell_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, pnlContent.MouseEnter, pnlBorderLead.MouseEnter, pnlBorderTrail.MouseEnter, pnlBorderTop.MouseEnter, pnlBorderBottom.MouseEnter, pnlFormatSigns.MouseEnter, pnlCellSign.MouseEnter, pnlTextSign.MouseEnter, pnlBreakLine.MouseEnter, pnlComponent.MouseEnter, pctCellStyle.MouseEnter, pctTextStyle.MouseEnter, pnlFullPanel.MouseEnter
        ' All four selection panels and the control's own background take the system highlight
        ' color.
        If mHighlightOnMouseOver Then
            Me.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlTopSelection.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlBottomSelection.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlLeftSelection.BackColor = System.Drawing.SystemColors.Highlight
            Me.pnlRightSelection.BackColor = System.Drawing.SystemColors.Highlight
            If mHighlightBreakLine Then
                Me.pnlBreakLine.BackColor = System.Drawing.SystemColors.Highlight
            End If
        End If
    End Sub
    ''' <summary>
    ''' Restores the window color on the same parts MouseEnter colored, including the break line
    ''' only when HighlightBreakLine is True.
    ''' </summary>
    Public Sub RDFormatCatalogCell_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, pnlContent.MouseLeave, pnlBorderLead.MouseLeave, pnlBorderTrail.MouseLeave, pnlBorderTop.MouseLeave, pnlBorderBottom.MouseLeave, pnlFormatSigns.MouseLeave, pnlCellSign.MouseLeave, pnlTextSign.MouseLeave, pnlBreakLine.MouseLeave, pnlComponent.MouseLeave, pctCellStyle.MouseLeave, pctTextStyle.MouseLeave, pnlFullPanel.MouseLeave
        If mHighlightOnMouseOver Then
            Me.BackColor = System.Drawing.SystemColors.Window
            Me.pnlTopSelection.BackColor = System.Drawing.SystemColors.Window
            Me.pnlBottomSelection.BackColor = System.Drawing.SystemColors.Window
            Me.pnlLeftSelection.BackColor = System.Drawing.SystemColors.Window
            Me.pnlRightSelection.BackColor = System.Drawing.SystemColors.Window
            If mHighlightBreakLine Then
                Me.pnlBreakLine.BackColor = System.Drawing.SystemColors.Window
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set by a left press, and cleared by MouseUp and by every MouseMove, so at most one drag
    ''' starts per press.
    ''' </summary>
    Private mMouseDown As Boolean = False
    Private Sub RDFormatCatalogCell_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown, pnlContent.MouseDown, pnlBorderLead.MouseDown, pnlBorderTrail.MouseDown, pnlBorderTop.MouseDown, pnlBorderBottom.MouseDown, pnlFormatSigns.MouseDown, pnlCellSign.MouseDown, pnlTextSign.MouseDown, pnlBreakLine.MouseDown, pnlComponent.MouseDown, pctCellStyle.MouseDown, pctTextStyle.MouseDown, pnlFullPanel.MouseDown
        If mDragAndDropEnabled Then
            ' A right or middle press clears any pending drag state; with drag disabled, a press
            ' leaves the flag unchanged.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                mMouseDown = True
            Else
                mMouseDown = False
            End If
        End If
    End Sub
    Private Sub RDFormatCatalogCell_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp, pnlContent.MouseUp, pnlBorderLead.MouseUp, pnlBorderTrail.MouseUp, pnlBorderTop.MouseUp, pnlBorderBottom.MouseUp, pnlFormatSigns.MouseUp, pnlCellSign.MouseUp, pnlTextSign.MouseUp, pnlBreakLine.MouseUp, pnlComponent.MouseUp, pctCellStyle.MouseUp, pctTextStyle.MouseUp, pnlFullPanel.MouseUp
        mMouseDown = False
    End Sub
    Private Sub RDFormatCatalogCell_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, pnlContent.MouseMove, pnlBorderLead.MouseMove, pnlBorderTrail.MouseMove, pnlBorderTop.MouseMove, pnlBorderBottom.MouseMove, pnlFormatSigns.MouseMove, pnlCellSign.MouseMove, pnlTextSign.MouseMove, pnlBreakLine.MouseMove, pnlComponent.MouseMove, pctCellStyle.MouseMove, pctTextStyle.MouseMove, pnlFullPanel.MouseMove
        ' Only the first move after a left press can start a drag, and only when a format is set.
        If Not Me.Format Is Nothing AndAlso mMouseDown Then
            ' Cleared before DoDragDrop, which blocks until the drop ends, so moves raised during
            ' the drag cannot start a second one.
            mMouseDown = False
            ' The Format object itself is the drag data, offered with the Copy effect only.
            DoDragDrop(Me.Format, DragDropEffects.Copy)
        End If
        ' Any move, with or without a drag, clears the flag, so a press followed by leaving and
        ' re-entering does not drag later.
        mMouseDown = False
    End Sub

#End Region

End Class
