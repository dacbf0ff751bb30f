' Hosts a format editor control for one report element's format and writes the user's explicitly
' defined settings back to the report. A caller assigns Format, which stores one clone as a backup
' and gives ucEditor another clone with its user changes cleared, then calls Run to show the
' dialog modally. Apply pushes the edited values into the report through ApplyChanges while the
' dialog stays open. OK closes it with a True result once ucEditor.CheckFormating passes, and
' Cancel notifies RDReportCommon without a redraw before closing. The Format getter reads
' ucEditor.Format, so ApplyChanges works on the editor's working copy.
Option Strict On
Option Explicit On 

#Region "Imports"

Imports com.sap.bi.et.common.appl

#End Region 'Imports 

Partial Public Class RDbFormatDialogForm

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        InitializeComponent()

    End Sub

#End Region 'Constructor 

#Region "Methods"

    ''' <summary>
    ''' Setting builds two clones of Value. After each Clone, the owner elements, the three flags
    ''' and the GUID properties are assigned again from Value one by one, so both clones point at
    ''' the same owner elements as Value.
    ''' </summary>
    Public Property Format() As RDFormat
        Get
            Return ucEditor.Format
        End Get
        Set(ByVal Value As RDFormat)
            '1. Backup format
            mBackupFormat = Value.Clone
            mBackupFormat.OwnerElement = Value.OwnerElement
            mBackupFormat.CellStyle.OwnerElement = Value.CellStyle.OwnerElement
            mBackupFormat.TextStyle.OwnerElement = Value.TextStyle.OwnerElement

            mBackupFormat.OwnerElementCreatedManually = Value.OwnerElementCreatedManually
            mBackupFormat.CanEditTextStyle = Value.CanEditTextStyle
            mBackupFormat.CellFormatIsArtificiallyAttached = Value.CellFormatIsArtificiallyAttached

            mBackupFormat.CellGuids = Value.CellGuids
            mBackupFormat.TextGuids = Value.TextGuids
            mBackupFormat.ElementGuids = Value.ElementGuids

            '2. Create a working copy of the format for the edit session
            ucEditor.Format = Value.Clone
            ucEditor.Format.OwnerElement = Value.OwnerElement
            ucEditor.Format.CellStyle.OwnerElement = Value.CellStyle.OwnerElement
            ucEditor.Format.TextStyle.OwnerElement = Value.TextStyle.OwnerElement

            ucEditor.Format.OwnerElementCreatedManually = Value.OwnerElementCreatedManually
            ucEditor.Format.CanEditTextStyle = Value.CanEditTextStyle
            ucEditor.Format.CellFormatIsArtificiallyAttached = Value.CellFormatIsArtificiallyAttached

            ucEditor.Format.CellGuids = Value.CellGuids
            ucEditor.Format.TextGuids = Value.TextGuids
            ucEditor.Format.ElementGuids = Value.ElementGuids

            ' ApplyChanges copies only values whose UserDefined flags are set, so this call on the
            ' fresh working copy decides which settings count as user-defined at the start of the
            ' session.
            ucEditor.Format.ClearUserChanges()

        End Set
    End Property

    ''' <summary>
    ''' Format must be set, with an owner element, before this is called, because both asserts read
    ''' ucEditor.Format. Returns True only when the dialog closes with OK, which btnOK_Click sets
    ''' after a successful check. Closing by Cancel or the close box returns False.
    ''' </summary>
    Public Function Run() As Boolean
        Log.Trace.Assert(Not (ucEditor.Format Is Nothing), "No information provided")
        Log.Trace.Assert(Not (ucEditor.Format.OwnerElement Is Nothing), "No information provided")
        Dim dr As System.Windows.Forms.DialogResult

        dr = ShowDialog()

        If dr = System.Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "Private"
#Region "Members"
    ''' <summary>
    ''' Filled by the Format setter with a clone of the incoming format that carries the same owner
    ''' elements, flags and GUID properties as Value.
    ''' </summary>
    Private mBackupFormat As RDFormat = Nothing

#End Region 'Members 

#Region "Methods"

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' When CheckFormating fails, DialogResult is left unset and the modal dialog stays open so
        ' the user can correct the input.
        If ucEditor.CheckFormating Then
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Notifies listeners with NoRedraw and no element before closing. Calling Close on a modal
        ' dialog makes ShowDialog return Cancel, so Run returns False.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoRedraw, Nothing, Nothing)
        Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Uses the same check as OK, but applies the changes while the dialog stays open, so Apply
        ' can be pressed repeatedly.
        If ucEditor.CheckFormating Then
            Me.ApplyChanges()
        End If
    End Sub

    ''' <summary>
    ''' Public, so changes can also be applied without the Apply button. It picks a target format
    ''' and copies into it only the text and cell attributes whose UserDefined flags are set. It
    ''' then routes borders either to that target or to the owner element, and finally raises
    ''' OnElementChanged. Any exception is logged and swallowed, so changes made before the failure
    ''' stay in place.
    ''' </summary>
    Public Sub ApplyChanges()
        Try
            Log.Trace.Assert(Not (Format.OwnerElement Is Nothing), "No information provided")

            Dim newFormat As RDFormat = Nothing

            ' For a manually created owner, the working copy itself is the target; otherwise edits
            ' go into the owner's FormatForToolbarCommands. Example: if only the font size was
            ' changed, only newFormat.FontSize is written, and every other attribute of the target
            ' keeps its value.
            If Format.OwnerElementCreatedManually Then
                newFormat = Format
            Else
                newFormat = Format.OwnerElement.FormatForToolbarCommands
            End If

            If Format.HasTextStyle Then
                With Format.TextStyle
                    If .UserDefinedFontFamily Then
                        newFormat.FontFamily = .FontFamily
                    End If
                    If .UserDefinedFontSize Then
                        newFormat.FontSize = .FontSize
                    End If
                    If .UserDefinedFontWeight Then
                        newFormat.FontWeight = .FontWeight
                    End If
                    If .UserDefinedFontStyle Then
                        newFormat.FontStyle = .FontStyle
                    End If
                    If .UserDefinedWrapping Then
                        newFormat.TextWrapping = .Wrapping
                    End If

                    If .UserDefinedTextColor Then
                        newFormat.TextColor = .TextColor
                    End If

                    If .UserDefinedBackgroundColor Then
                        newFormat.TextBackgroundColor = .BackgroundColor
                    End If
                End With
            End If

            If Format.HasCellStyle Then
                With Format.CellStyle
                    If .UserDefinedHorizontalAlign Then
                        newFormat.HorizontalAlign = .HorizontalAlign
                    End If
                    If .UserDefinedVerticalAlign Then
                        newFormat.VerticalAlign = .VerticalAlign
                    End If

                    If .UserDefinedBackgroundColor Then
                        newFormat.BackgroundColor = .BackgroundColor
                    End If

                    If .UserDefinedWrapping Then
                        newFormat.CellWrapping = .Wrapping
                    End If

                    ' Without vertical internal borders, the lead and trail settings map to Left
                    ' and Right on the target format. With them, the cell style's lead and trail
                    ' settings go to the owner's outer borders and ucEditor.InternalBordersStyle
                    ' supplies the internal ones, while padding still comes from the cell style.
                    If Not Format.OwnerElement.HasVerticalInternalBorders Then
                        newFormat.DefineBorder(RDReportCommon.eBorderOrientation.Left, .BorderStyleLead, .BorderWidthLead, .BorderColorLead, .PaddingLead, .UserDefinedBorderStyleLead, .UserDefinedBorderWidthLead, .UserDefinedBorderColorLead, .UserDefinedPaddingLead)
                        newFormat.DefineBorder(RDReportCommon.eBorderOrientation.Right, .BorderStyleTrail, .BorderWidthTrail, .BorderColorTrail, .PaddingTrail, .UserDefinedBorderStyleTrail, .UserDefinedBorderWidthTrail, .UserDefinedBorderColorTrail, .UserDefinedPaddingTrail)
                    Else
                        Format.OwnerElement.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Left, .BorderStyleLead, .BorderWidthLead, .BorderColorLead, .PaddingLead, .UserDefinedBorderStyleLead, .UserDefinedBorderWidthLead, .UserDefinedBorderColorLead, .UserDefinedPaddingLead)
                        Format.OwnerElement.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Right, .BorderStyleTrail, .BorderWidthTrail, .BorderColorTrail, .PaddingTrail, .UserDefinedBorderStyleTrail, .UserDefinedBorderWidthTrail, .UserDefinedBorderColorTrail, .UserDefinedPaddingTrail)
                        Format.OwnerElement.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Left, ucEditor.InternalBordersStyle.BorderStyleLead, ucEditor.InternalBordersStyle.BorderWidthLead, ucEditor.InternalBordersStyle.BorderColorLead, .PaddingLead, ucEditor.InternalBordersStyle.UserDefinedBorderStyleLead, ucEditor.InternalBordersStyle.UserDefinedBorderWidthLead, ucEditor.InternalBordersStyle.UserDefinedBorderColorLead, .UserDefinedPaddingLead)
                        Format.OwnerElement.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Right, ucEditor.InternalBordersStyle.BorderStyleLead, ucEditor.InternalBordersStyle.BorderWidthLead, ucEditor.InternalBordersStyle.BorderColorLead, .PaddingTrail, ucEditor.InternalBordersStyle.UserDefinedBorderStyleLead, ucEditor.InternalBordersStyle.UserDefinedBorderWidthLead, ucEditor.InternalBordersStyle.UserDefinedBorderColorLead, .UserDefinedPaddingTrail)
                    End If

                    ' Applies the same split to Top and Bottom, keyed on whether the owner has
                    ' horizontal internal borders.
                    If Not Format.OwnerElement.HasHorizontalInternalBorders Then
                        newFormat.DefineBorder(RDReportCommon.eBorderOrientation.Top, .BorderStyleTop, .BorderWidthTop, .BorderColorTop, .PaddingTop, .UserDefinedBorderStyleTop, .UserDefinedBorderWidthTop, .UserDefinedBorderColorTop, .UserDefinedPaddingTop)
                        newFormat.DefineBorder(RDReportCommon.eBorderOrientation.Bottom, .BorderStyleBottom, .BorderWidthBottom, .BorderColorBottom, .PaddingBottom, .UserDefinedBorderStyleBottom, .UserDefinedBorderWidthBottom, .UserDefinedBorderColorBottom, .UserDefinedPaddingBottom)
                    Else
                        Format.OwnerElement.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Top, .BorderStyleTop, .BorderWidthTop, .BorderColorTop, .PaddingTop, .UserDefinedBorderStyleTop, .UserDefinedBorderWidthTop, .UserDefinedBorderColorTop, .UserDefinedPaddingTop)
                        Format.OwnerElement.ApplyOuterBorders(RDReportCommon.eBorderOrientation.Bottom, .BorderStyleBottom, .BorderWidthBottom, .BorderColorBottom, .PaddingBottom, .UserDefinedBorderStyleBottom, .UserDefinedBorderWidthBottom, .UserDefinedBorderColorBottom, .UserDefinedPaddingBottom)
                        Format.OwnerElement.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Top, ucEditor.InternalBordersStyle.BorderStyleTop, ucEditor.InternalBordersStyle.BorderWidthTop, ucEditor.InternalBordersStyle.BorderColorTop, .PaddingTop, ucEditor.InternalBordersStyle.UserDefinedBorderStyleTop, ucEditor.InternalBordersStyle.UserDefinedBorderWidthTop, ucEditor.InternalBordersStyle.UserDefinedBorderColorTop, .UserDefinedPaddingTop)
                        Format.OwnerElement.ApplyInternalBorders(RDReportCommon.eBorderOrientation.Bottom, ucEditor.InternalBordersStyle.BorderStyleTop, ucEditor.InternalBordersStyle.BorderWidthTop, ucEditor.InternalBordersStyle.BorderColorTop, .PaddingBottom, ucEditor.InternalBordersStyle.UserDefinedBorderStyleTop, ucEditor.InternalBordersStyle.UserDefinedBorderWidthTop, ucEditor.InternalBordersStyle.UserDefinedBorderColorTop, .UserDefinedPaddingBottom)
                    End If
                End With
            End If

            ' Both branches request AddToElementSet, DeterminNewCellStyles and RedrawMode; only
            ' the non-manual case passes the owner element along.
            If Format.OwnerElementCreatedManually Then
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.AddToElementSet Or RDCommon.RedrawMode.DeterminNewCellStyles Or RDCommon.RedrawMode.RedrawMode, Nothing, Nothing)
            Else
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.AddToElementSet Or RDCommon.RedrawMode.DeterminNewCellStyles Or RDCommon.RedrawMode.RedrawMode, Format.OwnerElement, Nothing)
            End If

        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub


    Private Sub RDbFormatDialogForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captions come from RDCommon.GetTextFromBW by text ID, with the English caption passed
        ' alongside.
        btnOK.Text = RDCommon.GetTextFromBW("469", "OK", "", "", "", "")
        btnCancel.Text = RDCommon.GetTextFromBW("470", "Cancel", "", "", "", "")
        btnApply.Text = RDCommon.GetTextFromBW("471", "Apply", "", "", "", "")
    End Sub

#End Region 'Methods 

#End Region 'Private 

#End Region 'Methods 

End Class
