' Hosts one property panel for the selected element, choosing the panel type from the element's
' runtime type. Initialize only refreshes the current panel when the same element is passed again.
' Otherwise ReInitPropertyControl disposes the old panel tree, and a new panel is built,
' initialized, sized and added. Selections are unwrapped to their element when single-only or a
' row or column, and other selections get a generic panel. mSelfChange keeps OnResize out while
' SetMySize runs.
Imports com.sap.bi.et.common.appl

Public Class RdPropertyContainer
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' Panel disposed on the next rebuild and used by PropertiesToXML. It stays Nothing while the
    ''' report panel is shown, since that one is only added to Controls.
    ''' </summary>
    Private pPropertyControl As RDPropertyRDbElement
    Private mMinimumWidth As Integer = 200

    Private mSelfChange As Boolean = False
#Region "sub New"
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub 'New
#End Region
#Region "function Initialize()"
    Public Sub Initialize(ByVal iRDElement As IRD_Element)
        ' The reuse test is by reference, and cell components are rebuilt even when the same one
        ' is selected again.
        If Not Me.pPropertyControl Is Nothing _
            AndAlso pPropertyControl.pRDbElement Is iRDElement AndAlso Not TypeOf iRDElement Is RDCellComponent Then
            pPropertyControl.UpdateFormatView()
        Else
            If TypeOf iRDElement Is RDSelection Then
                With CType(iRDElement, RDSelection)
                    If .Type = RDSelection.myType.Singleonly OrElse TypeOf .RDElement Is RDRow _
                            Or TypeOf .RDElement Is RDColumn Then
                        CreateControlForSpecified(.RDElement)
                        Return
                    End If
                End With
                ' Other selections get a generic panel initialized with the selection itself,
                ' docked Top instead of Fill and not passed through SetMySize.
                ReInitPropertyControl()
                Me.pPropertyControl = New RDPropertyRDbElement
                pPropertyControl.Initialize(CType(iRDElement, RDSelection))
                pPropertyControl.Dock = DockStyle.Top
                Me.Controls.Add(pPropertyControl)
                Me.Validate()
            Else
                CreateControlForSpecified(iRDElement)
            End If
        End If
    End Sub
#Region "private CreateControlForSpecified(), ReInitPropertyControl(), ClearControlsRecursive()"
    Private Sub CreateControlForSpecified(ByVal iRDbElement As IRD_Element)
        ReInitPropertyControl()
        Try
            ' Nothing stands for the report. Its panel is not kept in pPropertyControl, so a later
            ' Initialize always rebuilds and PropertiesToXML returns the placeholder.
            If iRDbElement Is Nothing Then
                Dim lPropPanel As New RDPropertyReport
                lPropPanel.Dock = DockStyle.Fill
                lPropPanel.Initialize(RDReportCommon.Report)
                Me.Controls.Add(lPropPanel)
            Else
                ' The checks run in order and the first match wins. Unlisted element types fall
                ' back to RDPropertyRDbElement, and unlisted component types to
                ' RDPropertyCellComp.
                If TypeOf iRDbElement Is RDCellComponent Then
                    Select Case RDReportCommon.cRDCellComponent(iRDbElement).Type
                        Case RDCellComponent.eComponentType.BWField : pPropertyControl = New RDPropertyCellComponentBWField
                        Case RDCellComponent.eComponentType.CustomText : pPropertyControl = New RDPropertyCellCompText
                        Case RDCellComponent.eComponentType.BWChart : pPropertyControl = New RDPropertyChartComp
                        Case Else : pPropertyControl = New RDPropertyCellComp
                    End Select

                ElseIf TypeOf iRDbElement Is RDRow Then
                    pPropertyControl = New RDPropertyRow
                ElseIf TypeOf iRDbElement Is RDColumn Then
                    pPropertyControl = New RDPropertyColumn
                ElseIf TypeOf iRDbElement Is RDCell Then
                    pPropertyControl = New RDPropertyCell
                ElseIf TypeOf iRDbElement Is RDRowpattern Then
                    pPropertyControl = New RDPropertyRowPattern
                ElseIf TypeOf iRDbElement Is RDGroup Then
                    pPropertyControl = New RDPropertyGroup
                Else
                    pPropertyControl = New RDPropertyRDbElement
                End If
                pPropertyControl.Dock = DockStyle.Fill
                pPropertyControl.Initialize(iRDbElement)
                Me.SetMySize(pPropertyControl)
                Me.Controls.Add(pPropertyControl)
            End If
            Me.Validate()
        Catch ex As Exception
            Log.Debug.Exception(ex, "$ Fatal error in CreateControlForSpecified")
        End Try
    End Sub
    Private Sub ReInitPropertyControl()
        ' Disposes the Controls-List and all containing controls and removes the pPropertyControl if exists.
        Log.Debug.Assert(Me.Controls.Count = 1 OrElse (Me.Controls.Count = 0 AndAlso pPropertyControl Is Nothing), _
            "Assuming that only one panel is in the controls. Dispose implemented only for one panel!", "")
        ' Clear only detaches the children. The detached children and their descendants are disposed
        ' below.
        Dim lOldControls(Me.Controls.Count - 1) As Control
        Me.Controls.CopyTo(lOldControls, 0)
        Me.Controls.Clear()
        For Each lOld As Control In lOldControls
            ' pPropertyControl is skipped here and disposed once below, which also covers it when
            ' it was not in Controls.
            If Not lOld Is pPropertyControl Then
                ClearControlsRecursive(lOld)
                lOld.Dispose()
            End If
        Next
        If Not pPropertyControl Is Nothing Then
            ClearControlsRecursive(pPropertyControl)
            pPropertyControl.Dispose()
            pPropertyControl = Nothing
        End If
    End Sub
    Private Sub ClearControlsRecursive(ByVal lControl As Control)
        Dim lTmp As Control
        Try
            ' Always takes index 0: each child is emptied depth-first, then disposing it detaches
            ' it from this collection, so the next child moves up.
            While lControl.Controls.Count > 0
                lTmp = lControl.Controls.Item(0)
                ClearControlsRecursive(lTmp)

                If lTmp.Disposing = False AndAlso lTmp.IsDisposed = False Then lTmp.Dispose()
                lTmp = Nothing
            End While
            lControl.Controls.Clear()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub
#End Region
#End Region
    Public Sub Clear()
        Me.ReInitPropertyControl()
    End Sub
#Region "private SetMySize(), Protected OnResize()"
    ''' <summary>
    ''' Example: a container 300 wide holding a taller panel gives 300 - 20 + 1 = 281, while a
    ''' container 150 wide gives 200 whatever the height.
    ''' </summary>
    Private Sub SetMySize(ByRef lControl As RDPropertyRDbElement)
        mSelfChange = True
        If Me.Width < mMinimumWidth Then
            lControl.Width = mMinimumWidth 'Width of mMinimumWidth px set as MinimumWidth.
        Else
            If lControl.Height > Me.Height Then  'That means that a vertical scollbar exists.
                lControl.Width = Me.Width - 20 + 1 'Then we subtract 20 and add a pixel in the right for the vertical frame line.
            Else
                lControl.Width = Me.Width
            End If
        End If
        mSelfChange = False
    End Sub
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        If mSelfChange Then Return
        Log.Debug.Assert(Me.Controls.Count <= 1, "Many controls?", "")
        ' Applies the SetMySize width rules to every child, including the report panel and the
        ' Top-docked selection panel.
        For Each c As Control In Me.Controls

            If Me.Width < mMinimumWidth Then
                c.Width = mMinimumWidth 'Width of mMinimumWidth px set as MinimumWidth.
            Else
                If c.Height > Me.Height Then  'That means that a vertical scollbar exists.
                    c.Width = Me.Width - 20 + 1 'Then we subtract 20 and add a pixel in the right for the vertical frame line.
                Else
                    c.Width = Me.Width
                End If
            End If

        Next
        MyBase.OnResize(e)
    End Sub
#End Region
    Public Function PropertiesToXML() As String
        If Not pPropertyControl Is Nothing Then
            Return pPropertyControl.PropertiesToXML()
        End If
        ' When no panel is held, such as while the report panel is shown or after Clear, a fixed
        ' placeholder is returned.
        Dim rXML As String = "<PROP>"
        rXML += "<OBJ>NOTHING</OBJ>"
        rXML += "</PROP>"
        Return rXML
    End Function

End Class
