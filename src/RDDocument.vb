' Hosts a report page (mMainPage) with a horizontal and a vertical ruler around it, and passes the
' page's selection, data provider and static-section events on to its own listeners. After the
' page is updated or its group level is shown or hidden, the control resizes itself to the ruler
' panels plus the page, then calls AdjustRulers. AdjustRulers sizes the spacers and rulers to the
' report and lines the rulers up with the page's position. A new ruler unit is set on both rulers
' with event suppression on, then raised as RulerUnitChanged. A new page header or footer is
' stored in shared report state before its event is raised.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports com.sap.bi.et.common.appl
'****************************************************************************
'* Class        Document                                                       *
'****************************************************************************
Partial Public Class RDDocument
    Inherits System.Windows.Forms.UserControl

    '****************************************************************************
    '                                                  F I E L D S
    '****************************************************************************

    'Repository
    Private pRepository As New RDGridRepository

    Private WithEvents pRepDesCtl As RDControl
    'Flag to prevent double actions
    Private pUpdating As Boolean = False

    '****************************************************************************
    '                                                  C O N S T R U C T / D.E.S.T.R. U C T  E V E N T S
    '****************************************************************************
    Public Sub New()
        'This call is required by the Windows Form Designer.
        MyBase.New()

        InitializeComponent()

        ' Both rulers share one scale-mode handler, so changing units on either ruler goes through
        ' RulerUnit's setter, which sets both. Only the vertical ruler's hover is wired, but its
        ' handler still reports the positions of both rulers.
        AddHandler Me.ctlRulerHorizontal.ScaleModeChanged, AddressOf Me.ctlRuler_ScaleModeChanged
        AddHandler Me.ctlRulerVertical.ScaleModeChanged, AddressOf Me.ctlRuler_ScaleModeChanged
        AddHandler Me.ctlRulerVertical.HooverValue, AddressOf Me.ctlRuler_HooverValueChanged

    End Sub 'New 

    '****************************************************************************
    '                                                  E V E N T S
    '****************************************************************************
#Region " Events & Delegates "

    Public Event Cell_Changed(ByVal iCell As RDCell)
    Public Event RDbElementSelected(ByRef iElement As RDSelection)
    Public Event GroupLevelRowSelected(ByVal iRowTop As Integer, ByVal iRowBottom As Integer)
    Public Event ReportHeaderCreated()
    Public Event ReportFooterCreated()
    Public Event PageHeaderCreated()
    Public Event PageFooterCreated()

    Public Event AddDataprovider()
    Public Event InsertStaticSection()

    Public Event MousePositionChanged(ByVal iLeft As Double, ByVal iTop As Double)

    Public Event RulerUnitChanged(ByVal iScale As com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode)

    Private Sub GridControl1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        ' DragModeCopy follows the Control key while a key is held; KeyUp clears it whichever key
        ' is released.
        RDGridGlobals.DragModeCopy = e.Control

    End Sub

    Private Sub GridControl1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        RDGridGlobals.DragModeCopy = False

    End Sub

    Private Sub GridControl1_CellDoubleClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.GridCellClickEventArgs)

    End Sub

    Private Sub HeaderFooter_ElementSelected(ByVal iElement As RDSelection)

        ' The selection is stored on the page before the event is raised, so listeners that read
        ' CurrentSelection see the new element.
        Me.mMainPage.CurrentSelection = iElement

        RaiseEvent RDbElementSelected(iElement)

    End Sub

    Private Sub MainGrid_RDbElementSelected(ByRef iElement As RDSelection)

        RaiseEvent RDbElementSelected(iElement)

    End Sub

    Private Sub MainPage_RDbElementSelected(ByRef iElement As RDSelection) Handles mMainPage.RDbElementSelected

        RaiseEvent RDbElementSelected(iElement)

    End Sub

    Private Sub MainPage_AddDataprovider() Handles mMainPage.AddDataprovider

        RaiseEvent AddDataprovider()

    End Sub
    Private Sub MainPage_InsertStaticSection() Handles mMainPage.InsertStaticSection

        RaiseEvent InsertStaticSection()

    End Sub

    Private Sub ctlRuler_ScaleModeChanged(ByVal sender As Object, ByVal e As RDRulerControl.RulerControl.ScaleModeChangedEventArgs)

        ' RulerUnit's setter sets this flag while it assigns ScaleMode to both rulers, so changes
        ' made by the setter itself are ignored here and do not re-enter it.
        If RDCommon.SuppressEvents Then Exit Sub

        Me.RulerUnit = e.Mode

    End Sub

    Private Sub ctlRuler_HooverValueChanged(ByVal sender As Object, ByVal e As RDRulerControl.RulerControl.HooverValueEventArgs)

        ' Reports the scale value each ruler currently holds, in the current unit, rather than a
        ' value taken from the event arguments.
        RaiseEvent MousePositionChanged(Me.ctlRulerHorizontal.ScaleValue, Me.ctlRulerVertical.ScaleValue)

    End Sub

#End Region ' Events & Delegates

    '****************************************************************************
    '                                                  P R O P E R T I E S 
    '****************************************************************************


    Friend WriteOnly Property RepDesCtl() As RDControl
        Set(ByVal Value As RDControl)
            pRepDesCtl = Value
        End Set
    End Property


    Public Property CurrentSelection() As RDSelection
        Get
            Return Me.mMainPage.CurrentSelection()
        End Get
        Set(ByVal iSelection As RDSelection)
            Me.mMainPage.CurrentSelection = iSelection
        End Set
    End Property

    Public ReadOnly Property MainPage() As RDPage
        Get
            Return Me.mMainPage
        End Get
    End Property

    ''' <summary>
    ''' Only PageHeader and PageFooter are handled. Any other type is logged as a debug failure, and
    ''' nothing is stored or raised.
    ''' </summary>
    Public Sub HeaderFooterCreated(ByVal iRowPatt As RDRowpattern, ByVal iType As RDCommon.eHeaderFooterType)

        Select Case iType

            Case RDCommon.eHeaderFooterType.PageHeader

                RDReportCommon.PageHeader = iRowPatt
                RaiseEvent PageHeaderCreated()

            Case RDCommon.eHeaderFooterType.PageFooter

                RDReportCommon.PageFooter = iRowPatt
                RaiseEvent PageFooterCreated()

            Case Else

                Log.Debug.Fail("Case Else", "")

        End Select

    End Sub

    Public Sub ClearOtherGrids(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iRemove As Boolean)

        Me.mMainPage.ClearOtherGrids(iReport, iObject, iRemove)

    End Sub

    Public Sub UpdateView(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iIsBackground As Boolean)

        Dim sucess As Boolean = False

        sucess = Me.mMainPage.UpdateView(iReport, iObject, iIsBackground)

        ' The control is sized to hold the ruler strip plus the page. For example, a 20-pixel
        ' ruler panel and a 500-pixel-high page give a height of 520.
        Me.Height = Me.pnlHorizRuler.Height + Me.mMainPage.Height
        Me.Width = Me.pnlVertRuler.Width + Me.mMainPage.Width

        Me.AdjustRulers()

    End Sub

    Public Sub UpdateViewOnlyRowHeightChanged(ByVal iReport As RDReport, ByVal iObject As IRD_Element, ByVal iRemove As Boolean)

        Dim sucess As Boolean = False

        sucess = Me.mMainPage.UpdateViewOnlyRowHeightChanged(iReport, iObject, iRemove)

        Me.Height = Me.pnlHorizRuler.Height + Me.mMainPage.Height
        Me.Width = Me.pnlVertRuler.Width + Me.mMainPage.Width

        Me.AdjustRulers()

    End Sub
    Public Sub ShowGroupLevel(ByVal iVisible As Boolean)

        Me.mMainPage.ShowGroupLevel = iVisible
        ' The page is re-laid out before the rulers, because AdjustRulers reads the page's Left,
        ' Top and Panel2 offsets.
        Me.mMainPage.AdjustPage()

        Me.AdjustRulers()

    End Sub

    Public Sub AdjustRulers()

        ' Does nothing while rulers are hidden, so sizes and offsets can be out of date until it
        ' runs with rulers visible.
        If Not RDCommon.RulerVisible Then Exit Sub

        ' Lines up the rulers' origin with the page's inner panel. For example, page Left 30,
        ' Panel2.Left 10 and a 20-pixel vertical ruler panel give a left spacer of 20. Ruler
        ' lengths follow the report size, not the page control's size.
        Me.pnlSpacerLeft.Width = Me.mMainPage.Left + Me.mMainPage.Panel2.Left - Me.pnlVertRuler.Width
        Me.ctlRulerHorizontal.Width = RDReportCommon.Report.Width

        Me.pnlSpace.Height = Me.mMainPage.Top + Me.mMainPage.Panel2.Top
        Me.ctlRulerVertical.Height = RDReportCommon.Report.Height

        ' Calls the location handler directly, so ruler offsets are worked out again from the new
        ' spacer width even when the page did not move.
        MainPage_LocationChanged(Nothing, Nothing)

        ' The ruler panels and the corner are brought to the front so the page cannot draw over
        ' them.
        Me.pnlHorizRuler.BringToFront()
        Me.pnlVertRuler.BringToFront()
        Me.pnlCornerOnTop.BringToFront()

    End Sub

    Public Property RulerUnit() As com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode
        Get
            Return Me.ctlRulerHorizontal.ScaleMode
        End Get

        Set(ByVal iScale As com.sap.bi.et.ReportDesigner.RDRulerControl.enumScaleMode)

            ' The previous flag is saved and restored rather than reset to False, so a caller that
            ' had already suppressed events keeps suppression.
            Dim suppressevents As Boolean = RDCommon.SuppressEvents
            RDCommon.SuppressEvents = True

            Me.ctlRulerHorizontal.ScaleMode = iScale
            Me.ctlRulerVertical.ScaleMode = iScale

            RDCommon.SuppressEvents = suppressevents

            ' Raised on every set, even when the scale is unchanged or events were already
            ' suppressed.
            RaiseEvent RulerUnitChanged(iScale)

        End Set
    End Property


#Region " Handlers "

    Private Sub MainPage_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMainPage.LocationChanged

        ' Fixed pixel offsets of -3 and +4 align the rulers with the page. The horizontal position
        ' depends on pnlSpacerLeft.Width, which AdjustRulers sets just before it calls this
        ' handler.
        Me.ctlRulerVertical.Top = Me.mMainPage.Top - 3
        Me.ctlRulerHorizontal.Left = Me.mMainPage.Left + Me.pnlSpacerLeft.Width + 4

    End Sub

#End Region ' Handlers

End Class 'RDDocument
