' Shows nine buttons that let the user pick a content alignment, keeps the pick in one private
' field, and raises AlignmentChanged with the control itself as the argument. Handlers then read
' the choice back either as a whole ContentAlignment or split into horizontal and vertical
' cell-style values. Each click stores the new value before the event is raised, so handlers see
' the new selection. Nothing in this class sets the field except the button handlers.
Option Explicit On

Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Drawing
Imports com.sap.bi.et.common.appl

Public Class RDAlignmentCtl

    ''' <summary>
    ''' Until a button is clicked, the stored alignment keeps the enum's default value. That value
    ''' matches none of the nine ContentAlignment members, so both mapping properties go to their
    ''' Case Else branch.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    '------------------------------------------------------------
    Private pSelectedAlignment As System.Drawing.ContentAlignment
    '------------------------------------------------------------

    Public Event AlignmentChanged(ByVal eAlignment As RDAlignmentCtl)

    ''' <summary>
    ''' Every button handler does the same two steps: store the alignment for its grid position,
    ''' then raise the event. The store must come first because listeners get Me and read the
    ''' properties while the event runs.
    ''' </summary>
    Private Sub BtnTopLeft_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) _
                                 Handles BtnTopLeft.Click
        pSelectedAlignment = ContentAlignment.TopLeft
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnTopCenter_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles BtnTopCenter.Click
        pSelectedAlignment = ContentAlignment.TopCenter
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnTopRight_Click(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles BtnTopRight.Click
        pSelectedAlignment = ContentAlignment.TopRight
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnCenterLeft_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles BtnCenterLeft.Click
        ' The middle-row buttons are named Center, but they store the Middle members of
        ' ContentAlignment, which VerticalAlignment maps to eVAlignVal.Middle.
        pSelectedAlignment = ContentAlignment.MiddleLeft
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnCenterCenter_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles BtnCenterCenter.Click
        pSelectedAlignment = ContentAlignment.MiddleCenter
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnCenterRight_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles BtnCenterRight.Click
        pSelectedAlignment = ContentAlignment.MiddleRight
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnBottomLeft_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) _
                                    Handles BtnBottomLeft.Click
        pSelectedAlignment = ContentAlignment.BottomLeft
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnBottomCenter_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles BtnBottomCenter.Click
        pSelectedAlignment = ContentAlignment.BottomCenter
        RaiseEvent AlignmentChanged(Me)
    End Sub

    Private Sub BtnBottomRight_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) _
                                     Handles BtnBottomRight.Click
        pSelectedAlignment = ContentAlignment.BottomRight
        RaiseEvent AlignmentChanged(Me)
    End Sub

    ''' <summary>
    ''' Reduces the nine-way ContentAlignment to its column. For example, MiddleRight falls in the
    ''' third Case group and gives Right, the same as TopRight and BottomRight.
    ''' </summary>
    ReadOnly Property HorizontalAlignment() As RDCellStyle.eHAlignVal
        '------------------------------------------------------------
        'Zweck     : Horizontale Zellenausrichtung des selektierten
        '            ContentAlignment
        '
        'Returns   : Horizontale Zellenausrichtung
        '------------------------------------------------------------
        Get
            Select Case pSelectedAlignment
                Case ContentAlignment.BottomLeft, _
                     ContentAlignment.MiddleLeft, _
                     ContentAlignment.TopLeft
                    Return RDCellStyle.eHAlignVal.Left
                Case ContentAlignment.BottomCenter, _
                     ContentAlignment.MiddleCenter, _
                     ContentAlignment.TopCenter
                    Return RDCellStyle.eHAlignVal.Center
                Case ContentAlignment.BottomRight, _
                     ContentAlignment.MiddleRight, _
                     ContentAlignment.TopRight
                    Return RDCellStyle.eHAlignVal.Right
                ' Reached only before the first click, because the handlers assign only the nine
                ' listed members. If Log.Debug.Fail returns, the Get ends without a Return and the
                ' property gives the default value of eHAlignVal.
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Works like HorizontalAlignment but keeps the row instead of the column, so BottomLeft gives
    ''' Bottom and TopCenter gives Top.
    ''' </summary>
    ReadOnly Property VerticalAlignment() As RDCellStyle.eVAlignVal
        '------------------------------------------------------------
        'Zweck     : Vertikale Zellenausrichtung des selektierten
        '            ContentAlignment
        '
        'Returns   : Vertikale Zellenausrichtung
        '------------------------------------------------------------
        Get
            Select Case pSelectedAlignment
                Case ContentAlignment.BottomCenter, _
                     ContentAlignment.BottomLeft, _
                     ContentAlignment.BottomRight
                    Return RDCellStyle.eVAlignVal.Bottom
                Case ContentAlignment.MiddleCenter, _
                     ContentAlignment.MiddleLeft, _
                     ContentAlignment.MiddleRight
                    Return RDCellStyle.eVAlignVal.Middle
                Case ContentAlignment.TopCenter, _
                     ContentAlignment.TopLeft, _
                     ContentAlignment.TopRight
                    Return RDCellStyle.eVAlignVal.Top
                ' Same default-value case as in HorizontalAlignment: before any click the Get ends
                ' without a Return and gives the default value of eVAlignVal.
                Case Else
                    Log.Debug.Fail("Case Else", "")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored value with no mapping, so before any click it is the unnamed default
    ''' rather than one of the nine members.
    ''' </summary>
    ReadOnly Property Alignment() As ContentAlignment
        '------------------------------------------------------------
        'Zweck     : ContentAlignment
        '
        'Returns   : Current Alignment from AlignmentControl
        '------------------------------------------------------------
        Get
            Return pSelectedAlignment
        End Get
    End Property
End Class
