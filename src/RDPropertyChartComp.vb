' Edits a chart component held in a report cell, as a property panel. Initialize reads the
' element's size, data provider and chart options into the controls and sets their labels. Each
' change handler then writes one edit back to the element and calls
' RDReportCommon.OnElementChanged so the report redraws. The shared InitializingJustNow flag keeps
' the handlers quiet while code, not the user, sets control values: during Initialize, and while
' one size box rescales the other. Handlers that use pChartComp depend on Initialize having set
' it, and the chart options stay disabled unless the backend passes a version check.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports System.Windows.Forms
Imports Syncfusion

#Region " Class RDPropertyRDbElement "
Public Class RDPropertyChartComp
    Inherits RDPropertyRDbElement

    ''' <summary>
    ''' The element cast to RDCellComponent in Initialize and read or changed by the handlers;
    ''' Nothing until Initialize reaches the cast.
    ''' </summary>
    Private pChartComp As RDCellComponent

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overloads Overrides Sub Initialize(ByVal iRDbElement As IRD_Element)
        ' Raised first because assigning control values below fires their ValueChanged,
        ' CheckedChanged and SelectedIndexChanged handlers, which would otherwise write the same
        ' values back and trigger redraws.
        InitializingJustNow = True
        ' Any failure is traced and the remaining controls are left as they were; the flag is
        ' reset after the Try, so it is cleared even then.
        Try
            ' Initialize the result stated controls and the specific chart controls
            InitializeBase(iRDbElement)
            ' DirectCast throws if the element is not an RDCellComponent, which ends
            ' initialization here through the Catch.
            pChartComp = DirectCast(iRDbElement, RDCellComponent)
            'Initialize the size
            Me.nmcHeight.Value = pChartComp.ImageHeight
            ' A stored size outside the NumericUpDown's Minimum to Maximum range throws
            ' ArgumentOutOfRangeException, which also lands in the Catch.
            Me.nmcWidth.Value = pChartComp.ImageWidth
            Me.chkKeepRatio.Checked = pChartComp.KeepRatio

            'Now we have to initialize the specific chart controls
            Me.grpSpecificChart.Text = RDCommon.GetTextFromBW("936", _
                                                              "Chart", _
                                                              "", _
                                                              "", _
                                                              "", _
                                                              "")
            Me.lblDataProviderChart.Text = RDCommon.GetTextFromBW("937", _
                                                                  "Data Provider", _
                                                                  "", _
                                                                  "", _
                                                                  "", _
                                                                  "")
            Me.lblAddDataprovider.Text = RDCommon.GetTextFromBW("938", _
                                                                "Add Dataprovider", _
                                                                "", _
                                                                "", _
                                                                "", _
                                                                "")
            ' This caption is fixed and not fetched by id.
            Me.cmdChangeDataProvider.Text = "..."
            Me.lblCustomizing.Text = RDCommon.GetTextFromBW("917", _
                                                            "Edit Chart", _
                                                            "", _
                                                            "", _
                                                            "", _
                                                            "")

            'populate data providers in combobox
            Me.cmbDataProvider.Items.Clear()
            ' The combo index plus one is used as the data provider id, both here and in
            ' cmbDataProvider_SelectedIndexChanged, so entries must be added in id order starting
            ' at 1.
            Dim iQ As RDQuery
            For Each iQ In RDReportCommon.QueryCollection.Values
                ' Each entry reads "{id} text [name]".
                Me.cmbDataProvider.Items.Add("{" & iQ.QueryID & "} " & iQ.QueryText & " [" & iQ.QueryName & "]")
            Next
            Dim dpid As Integer = iRDbElement.DataProviderId
            ' Example: with three queries and dpid 3, index 2 is selected. A dpid larger than the
            ' item count makes SelectedIndex throw, which the Catch traces.
            If dpid > 0 Then
                Me.cmbDataProvider.SelectedIndex = dpid - 1
            Else
                'Header/Footer Cell
                Me.cmbDataProvider.Items.Add(RDCommon.GetTextFromBW("939", _
                                                                    "Not Assigned", _
                                                                    "", _
                                                                    "", _
                                                                    "", _
                                                                    ""))
                ' For dpid zero or below, an extra "Not Assigned" entry is appended after the
                ' queries and selected, so no query appears chosen.
                Me.cmbDataProvider.SelectedIndex = Me.cmbDataProvider.Items.Count - 1
            End If

            lblWidth.Text = RDCommon.GetTextFromBW("405", _
                                                    "Width", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "")
            lblHeight.Text = RDCommon.GetTextFromBW("406", _
                                                    "Height", _
                                                    "", _
                                                    "", _
                                                    "", _
                                                    "")
            Me.chkKeepRatio.Text = RDCommon.GetTextFromBW("407", _
                                                          "Keep Ratio", _
                                                          "", _
                                                          "", _
                                                          "", _
                                                          "")
            Me.grpImg.Text = RDCommon.GetTextFromBW("408", _
                                                      "Image", _
                                                      "", _
                                                      "", _
                                                      "", _
                                                      "")

            'Special handling for Component move
            Me.numPosition.Maximum = RDReportCommon.cRDCell(pChartComp.Parent).Components.Count
            Me.chkContextSensitive.Text = RDCommon.GetTextFromBW("500", _
                                                                 "Context Sensitive", _
                                                                 "", _
                                                                 "", _
                                                                 "", _
                                                                 "")
            ' Each chart option checkbox mirrors one Boolean of the component; the flag stops
            ' these assignments from writing back.
            Me.chkContextSensitive.Checked = pChartComp.GrpLvlChart
            Me.chkSwapAxes.Text = RDCommon.GetTextFromBW("502", _
                                                         "Swap Axes", _
                                                         "", _
                                                         "", _
                                                         "", _
                                                         "")
            Me.chkSwapAxes.Checked = pChartComp.SwapAxes
            Me.chkResultVisible.Text = RDCommon.GetTextFromBW("501", _
                                                              "Results Visible", _
                                                              "", _
                                                              "", _
                                                              "", _
                                                              "")
            Me.chkResultVisible.Checked = pChartComp.ResultVisible
            Me.chkExceptions.Text = RDCommon.GetTextFromBW("504", _
                                                           "Display Exceptions", _
                                                           "", _
                                                           "", _
                                                           "", _
                                                           "")
            Me.chkExceptions.Checked = pChartComp.ShowExceptions
            Me.chkHierNodes.Text = RDCommon.GetTextFromBW("503", _
                                                          "Show Expanded Hierarchy Nodes", _
                                                          "", _
                                                          "", _
                                                          "", _
                                                          "")
            Me.chkHierNodes.Checked = pChartComp.ShowExpHierNodes

            ' Runs last, after every value is set, because when the check fails it also shrinks
            ' the layout.
            EnableEHPFeatures(Info.Backend.isEHPMinSP("70118"))

        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try

        InitializingJustNow = False
    End Sub

#Region " controls: Chart size "

    ''' <summary>
    ''' Opens the chart editor for the current element; errors are traced and not shown.
    ''' </summary>
    Private Sub btnChart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChart.Click

        Try
            Dim cell As RDCellComponent = RDReportCommon.cRDCellComponent(pRDbElement)
            cell.LaunchChartEditior()
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub nmcWidth_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmcWidth.ValueChanged
        Dim iScalewidth As Double
        Try
            ' Skips the rescale that nmcHeight_ValueChanged triggers when it sets this control.
            If InitializingJustNow Then Exit Sub

            Dim lRDCell As RDCellComponent = DirectCast(pRDbElement, RDCellComponent)

            'Changes the width and preserves the ratio if required 
            iScalewidth = CDbl(Me.nmcWidth.Value / lRDCell.ImageWidth)

            ' The scale above was taken against the old width, so it must be computed before this
            ' assignment. Example: old width 200 and new value 300 give 1.5, and height 100
            ' becomes 150. A stored width of 0 makes the decimal division throw, and then nothing
            ' is saved.
            lRDCell.ImageWidth = CInt(Me.nmcWidth.Value)
            If Me.chkKeepRatio.Checked Then
                ' Setting nmcHeight fires nmcHeight_ValueChanged; the flag stops it from rescaling
                ' the width back in a loop. Finally clears the flag even if the product exceeds
                ' the control's Maximum and throws.
                InitializingJustNow = True
                Try
                    Me.nmcHeight.Value *= CDec(iScalewidth)
                Finally
                    InitializingJustNow = False
                End Try
                ' The stored height comes from the control after scaling; CInt rounds to the
                ' nearest integer, so 133.33 becomes 133.
                lRDCell.ImageHeight = CInt(Me.nmcHeight.Value)
            End If
            ' Size edits redraw with opmNoRefreshCache, while the checkbox handlers use
            ' NoProperties.
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.opmNoRefreshCache, pRDbElement, Nothing)

        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of nmcWidth_ValueChanged with the roles of width and height swapped.
    ''' </summary>
    Private Sub nmcHeight_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmcHeight.ValueChanged
        Dim iScaleHeight As Double
        Try
            If InitializingJustNow Then Exit Sub

            Dim lRDCell As RDCellComponent = DirectCast(pRDbElement, RDCellComponent)

            'Changes the height and preserves the ratio if required 
            iScaleHeight = CDbl(Me.nmcHeight.Value / lRDCell.ImageHeight)

            ' Assigned only after the scale was taken from the old height; an old height of 0
            ' throws and skips the update.
            lRDCell.ImageHeight = CInt(Me.nmcHeight.Value)

            If Me.chkKeepRatio.Checked Then
                ' Keeps nmcWidth_ValueChanged from rescaling the height in return while the width
                ' follows.
                InitializingJustNow = True
                Try
                    Me.nmcWidth.Value *= CDec(iScaleHeight)
                Finally
                    InitializingJustNow = False
                End Try
                ' Width follows the height by the same ratio. Example: height 100 to 50 gives 0.5,
                ' so width 200 becomes 100.
                lRDCell.ImageWidth = CInt(Me.nmcWidth.Value)
            End If
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.opmNoRefreshCache, pRDbElement, Nothing)

        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Only stores the setting; the current size is not rescaled until the next width or height
    ''' edit.
    ''' </summary>
    Private Sub chkKeepRatio_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKeepRatio.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.KeepRatio = chkKeepRatio.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

#End Region

#Region " controls: specific chart "

    ''' <summary>
    ''' Only BWChart components can get a data provider here; any other type is logged through
    ''' Log.Trace.Fail and left unchanged.
    ''' </summary>
    Private Sub cmdChangeDataProvider_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChangeDataProvider.Click

        If Me.InitializingJustNow Then Exit Sub

        Try
            If pChartComp.Type = RDCellComponent.eComponentType.BWChart Then
                ' Add a DataProvider for this component:
                Dim retVal As Boolean = pChartComp.InsertDataProviderForChart
                ' All views are redrawn, with no element passed, only when the insert reports
                ' success.
                If retVal = True Then
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.opmRefreshAllViews, Nothing, Nothing)
                End If
            Else
                Log.Trace.Fail("not supported", "")
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Maps the selected index back to a query id by adding one, matching the order in which
    ''' Initialize filled the list.
    ''' </summary>
    Private Sub cmbDataProvider_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDataProvider.SelectedIndexChanged
        Try
            If InitializingJustNow Then Exit Sub

            If pChartComp.Type = RDCellComponent.eComponentType.BWChart Then
                'The chart belongs to the report, and is an object
                Dim aQuery As RDQuery = RDReportCommon.getFromQueryCollection(Me.cmbDataProvider.SelectedIndex + 1)
                ' If no query is found for that index, the chart keeps its current context and
                ' nothing is redrawn.
                If aQuery IsNot Nothing Then
                    ' A new context carrying only the QueryID replaces the chart's previous
                    ' CellContext entirely.
                    Dim context As New RDResultSetContext
                    context.QueryID = aQuery.QueryID
                    pChartComp.CellContext = CType(context, RDResultSetContext)
                    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pChartComp, Nothing)
                End If
            Else
                Log.Trace.Fail("not supported", "")
            End If
        Catch ex As Exception
            Log.Trace.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Like the other chart option handlers below, it checks the flag before the Try, stores one
    ''' Boolean on the component and redraws with NoProperties; failures go only to the debug log.
    ''' </summary>
    Private Sub chkContextSensitive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkContextSensitive.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.GrpLvlChart = chkContextSensitive.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub chkSwapAxes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
       Handles chkSwapAxes.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.SwapAxes = chkSwapAxes.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub chkResultVisible_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles chkResultVisible.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.ResultVisible = chkResultVisible.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the handlers above; the value is stored on ShowExceptions.
    ''' </summary>
    Private Sub chkExceptions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkExceptions.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.ShowExceptions = chkExceptions.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern; the value is stored on ShowExpHierNodes.
    ''' </summary>
    Private Sub chkHierNodes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkHierNodes.CheckedChanged
        If InitializingJustNow Then Exit Sub
        Try
            pChartComp.ShowExpHierNodes = chkHierNodes.Checked
            RDReportCommon.OnElementChanged(RDCommon.RedrawMode.NoProperties, pRDbElement, Nothing)
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the five chart option checkboxes together. When they are disabled, it
    ''' removes the part of the chart group below lblSpacer2 so no blank area is left.
    ''' </summary>
    Private Sub EnableEHPFeatures(ByVal iEnabled As Boolean)
        Dim iDelta As Integer = 0

        chkContextSensitive.Enabled = iEnabled
        chkSwapAxes.Enabled = iEnabled
        chkResultVisible.Enabled = iEnabled

        chkHierNodes.Enabled = iEnabled
        chkExceptions.Enabled = iEnabled
        If (Not iEnabled) Then
            ' Example: a group 200 high with the spacer at 120 gives a delta of 80. Once the group
            ' ends at the spacer's top, the delta becomes 0, so a repeated call shrinks nothing
            ' more.
            iDelta = grpSpecificChart.Height - lblSpacer2.Top
            grpSpecificChart.Height -= iDelta
            pnlMainSpecific.Height -= iDelta
            ' The component panel moves up by the same delta to close the gap left by the shrunken
            ' panels.
            pnlMainComponent.Top -= iDelta
        End If
    End Sub
#End Region

End Class
#End Region
