' Lets the user choose how a BW field cell component is presented, through a Syncfusion combo box
' whose drop-down list is a private ListBox. Initialize must run first: it casts the element,
' fills the list with the allowed presentations and preselects the current one. Committing a
' choice in the combo writes that presentation back to the cell's result set context and requests
' a complete redraw.
#Region " Option Statements "
Option Explicit On 
Option Strict On
#End Region

#Region " Imports "
Imports com.sap.bi.et.common.appl
Imports Syncfusion.Windows
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Design
#End Region

Public Class RDPropertyCellComponentBWField
    Inherits RDPropertyRDbElement

#Region " Class Variables "
    ''' <summary>
    ''' Holds RDPresentation objects and serves as the combo's list control, so its indices are the
    ''' combo's indices.
    ''' </summary>
    Private mListbox As New ListBox
    Private mBWField As RDCellComponent
#End Region

#Region " Ctor / Dtor "
    Public Sub New()
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call

    End Sub
#End Region

#Region " Public Functions "

    Public Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        ' The flag stays set while the list is filled and preselected, and it is cleared on both
        ' exit paths.
        Me.InitializingJustNow = True
        InitializeBase(iRDbElement)
        InitTexts()
        mBWField = DirectCast(iRDbElement, RDCellComponent)
        ' Components of any other type leave the list empty and the combo disabled.
        If mBWField.Type <> RDCellComponent.eComponentType.BWField Then
            scmbPresentation.Enabled = False
            Me.InitializingJustNow = False
            Return
        End If
        Dim RSCont As RDResultSetContext = mBWField.CellContext
        Dim presContChoice As RDPresentation = mBWField.CellContext.Presentation
        ' Only a Y-dimension context with presentation choices offers alternatives. These are
        ' filtered to the current presentation's IsKey value, so a key presentation can only be
        ' swapped for another key presentation. In every other case the list holds just the
        ' current presentation.
        If RSCont.Type = RDResultSetContext.ResultSetType.DimensionY AndAlso RSCont.RowDimension.PresentationsChoice.Count > 0 Then
            For Each presChoice As RDPresentation In mBWField.CellContext.RowDimension.PresentationsChoice
                If presChoice.IsKey = presContChoice.IsKey Then
                    mListbox.Items.Add(presChoice)
                End If
            Next
        Else
            mListbox.Items.Add(presContChoice)
        End If
        mListbox.SelectionMode = SelectionMode.One
        SetCurrentPresentation(mBWField.CellContext.Presentation)
        mListbox.Height = mListbox.PreferredHeight
        Me.scmbPresentation.ListControl = Me.mListbox
        Me.scmbPresentation.MatchFirstCharacterOnly = True
        Me.scmbPresentation.DropDownStyle = ComboBoxStyle.DropDownList
        ' Older backends get the first entry selected and the combo locked.
        If Not Info.Backend.isMinimumSP12 Then
            mListbox.SetSelected(0, True)
            scmbPresentation.Enabled = False
        End If
        Me.InitializingJustNow = False
    End Sub
    Private Sub InitTexts()
    End Sub
#End Region

#Region " Private Functions "

    Private Sub scmbPresentation_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scmbPresentation.SelectionChangeCommitted
        Dim ListIndex As Integer = Me.scmbPresentation.ListControl.SelectedIndex
        If Not mListbox.Items(ListIndex) Is Nothing Then
            Dim iPresentation As RDPresentation = DirectCast(mListbox.Items(ListIndex), RDPresentation)
            mBWField.CellContext.Presentation = iPresentation
        End If
        ' The complete redraw is requested even when no presentation was written back.
        RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Complete, mBWField, Nothing)
    End Sub


    Private Sub SetCurrentPresentation(ByVal iPresentation As Object)
        Dim success As Boolean = False
        Dim tmpPres As RDPresentation, presentation As RDPresentation = mBWField.CellContext.Presentation
        For Each tmpPres In mListbox.Items
            ' Matching is by Name rather than by reference, and the first entry with the current
            ' presentation's name is selected. If none matches, entry 0 is selected and a trace
            ' failure is logged.
            If tmpPres.Name = presentation.Name Then
                mListbox.SetSelected(mListbox.Items.IndexOf(tmpPres), True)
                success = True
                Exit For
            End If
        Next
        If Not success Then
            mListbox.SetSelected(0, True)
            Log.Trace.Fail("Presentation Dropdown: could not set selected value", "")
        End If
    End Sub
#End Region

#Region " Event Handlers "
#End Region

End Class
