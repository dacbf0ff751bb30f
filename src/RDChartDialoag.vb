' Runs the hosted chart control's wizard inside a dialog and returns the chart's customizing XML
' and a rendered image to the caller. The caller may set CustomizingXML and the requested width
' and height before the form loads. Back and Next move the control between wizard pages 1 to 6,
' and pCurrentPage tracks which page is shown. Finish reads the customizing back, adds the
' requested size to it, redraws the control at that size and captures its image. The designer
' button switches the control between design mode and the wizard.
Option Strict Off
Option Explicit On 

Imports SAPCHARTCONTROLLib
Imports System.Windows.Forms
Imports System.Xml


Public Class RDChartDialoag
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Page shown by the wizard; the button enabling keeps it within 1 to 6, and leaving design
    ''' mode reopens this page.
    ''' </summary>
    Dim pCurrentPage As Integer = 1
    Dim lCustomizingXml As String
    Dim pImage As System.Drawing.Image
    Dim pWidth As Integer = 400
    Dim pHeight As Integer = 300
    Dim pDesignmode As Boolean = False

    Private Sub RDChartDialoag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Customizing is applied only if the caller set it before load; Back starts disabled
        ' because the wizard opens on page 1.
        If Not lCustomizingXml Is Nothing Then
            AxChartControl2.SetCustomizing(lCustomizingXml)
        End If
        AxChartControl2.RaiseWizard()
        Me.cmdBack.Enabled = False
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' The control moves to the page first, then the counter follows; stepping from page 5
        ' reaches 6, where only Back stays enabled.
        AxChartControl2.PageWizard(pCurrentPage + 1)
        pCurrentPage = pCurrentPage + 1
        If pCurrentPage = 6 Then
            Me.cmdNext.Enabled = False
            Me.cmdBack.Enabled = True
        Else
            Me.cmdNext.Enabled = True
            If pCurrentPage = 1 Then
                Me.cmdBack.Enabled = False
            Else
                Me.cmdBack.Enabled = True
            End If
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        ' From page 2 this reaches page 1 and disables Back; Next is re-enabled on any page below
        ' 6.
        AxChartControl2.PageWizard(pCurrentPage - 1)
        pCurrentPage = pCurrentPage - 1
        If pCurrentPage = 1 Then
            Me.cmdBack.Enabled = False
        Else
            If pCurrentPage = 6 Then
                Me.cmdNext.Enabled = False
            Else
                Me.cmdNext.Enabled = True
            End If
            Me.cmdBack.Enabled = True
        End If
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdFinish.Click
        Dim lxml As New XmlDocument
        lCustomizingXml = AxChartControl2.GetCustomizing
        lxml.LoadXml(lCustomizingXml)
        ' Width and Height are appended under the root's first child, so with the defaults they
        ' read "400" and "300"; the root's outer XML then replaces the stored string.
        Dim lNode As XmlElement = lxml.CreateElement("Width")
        lNode.InnerText = pWidth
        lxml.DocumentElement.FirstChild.AppendChild(lNode)
        lNode = lxml.CreateElement("Height")
        lNode.InnerText = pHeight
        lxml.DocumentElement.FirstChild.AppendChild(lNode)
        lCustomizingXml = lxml.DocumentElement.OuterXml
        AxChartControl2.FinishWizard()
        ' The control is undocked and resized before Refresh so the captured Image has the
        ' requested size.
        Me.AxChartControl2.Dock = DockStyle.None
        Me.AxChartControl2.Width = pWidth
        Me.AxChartControl2.Height = pHeight
        Me.AxChartControl2.Refresh()
        pImage = AxChartControl2.Image
        Me.Close()
        Me.DialogResult = DialogResult.OK
    End Sub

    Property CustomizingXML() As String
        Get
            Return lCustomizingXml
        End Get
        Set(ByVal Value As String)
            lCustomizingXml = Value
        End Set
    End Property

    ''' <summary>
    ''' The index is ignored; each get parses the stored string anew, so edits to the returned
    ''' element persist only when assigned back.
    ''' </summary>
    Property CustomizingXML(ByVal iItem As Integer) As XmlElement
        Get
            Dim lDoc As New XmlDocument
            lDoc.LoadXml(lCustomizingXml)
            Return lDoc.DocumentElement
        End Get
        Set(ByVal Value As XmlElement)
            lCustomizingXml = Value.OuterXml
        End Set
    End Property

    ReadOnly Property Image() As System.Drawing.Image
        Get
            Return pImage
        End Get
    End Property

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Me.DialogResult = DialogResult.Cancel
    End Sub


    ''' <summary>
    ''' Read by Finish, so set these before the dialog is shown.
    ''' </summary>
    Public Property RequestedChartHeight() As Integer
        Get
            Return pHeight
        End Get
        Set(ByVal Value As Integer)
            pHeight = Value
        End Set
    End Property

    Public Property RequestedChartWidth() As Integer
        Get
            Return pWidth
        End Get
        Set(ByVal Value As Integer)
            pWidth = Value
        End Set
    End Property

    Private Sub cmdDesigner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDesigner.Click
        ' Leaving design mode raises the wizard again and returns to the page that was current
        ' before.
        If pDesignmode = False Then
            AxChartControl2.DesignMode = True
            pDesignmode = True
            cmdDesigner.Text = "WizardMode"
        Else
            AxChartControl2.DesignMode = False
            pDesignmode = False
            AxChartControl2.RaiseWizard()
            AxChartControl2.PageWizard(pCurrentPage)
            cmdDesigner.Text = "DesignMode"
        End If
    End Sub
End Class
