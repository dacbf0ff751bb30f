' Stand-in for the ActiveX chart control (AxSAPCHARTCONTROLLib.AxChartControl). The chart renderer is not rebuilt:
' a plain control that keeps the customizing XML and the properties set on it, makes data series and points in
' that XML, walks the wizard pages and paints a plain summary.
Imports System.ComponentModel
Imports System.Text

Namespace AxSAPCHARTCONTROLLib

    ''' <summary>The chart control: customizing XML, data, wizard pages.</summary>
    Public Class AxChartControl
        Inherits Control
        Implements ISupportInitialize

#Region "Fields"
        ''' <summary>Number of wizard pages.</summary>
        Private Const cWizardPages As Short = 6
        ''' <summary>Customizing: root/Settings/&lt;section&gt;/@&lt;property&gt; and root/Values with Series and Point elements.</summary>
        Private mCustomizing As New XmlDocument
        Private mOcxState As AxHost.State
        Private mContainingControl As ContainerControl
        Private mDesignMode As Boolean
        Private mWizardActive As Boolean
        Private mWizardPage As Short = 1
#End Region

#Region "Constructor"
        Public Sub New()
            mCustomizing.LoadXml("<ChartCustomizing><Settings/><Values><Series id=""1""/><Point id=""1""/></Values></ChartCustomizing>")
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
#End Region

#Region "Properties"
        ''' <summary>The control's saved state (from the form's resources; may be Nothing).</summary>
        Public Property OcxState() As AxHost.State
            Get
                Return mOcxState
            End Get
            Set(ByVal iValue As AxHost.State)
                mOcxState = iValue
            End Set
        End Property

        ''' <summary>The form that holds the control.</summary>
        Public Property ContainingControl() As ContainerControl
            Get
                Return mContainingControl
            End Get
            Set(ByVal iValue As ContainerControl)
                mContainingControl = iValue
            End Set
        End Property

        ''' <summary>Design mode of the chart (stored).</summary>
        Public Shadows Property DesignMode() As Boolean
            Get
                Return mDesignMode
            End Get
            Set(ByVal iValue As Boolean)
                mDesignMode = iValue
            End Set
        End Property

        ''' <summary>Language of the chart's texts (kept as property Control/Language).</summary>
        Public Property Language() As String
            Get
                Dim lNode As XmlAttribute = Settings("Control").GetAttributeNode("Language")
                Return If(lNode Is Nothing, "", lNode.Value)
            End Get
            Set(ByVal iValue As String)
                SetProperty("Control", "Language", iValue)
            End Set
        End Property

        ''' <summary>Number of data points (categories) of the chart.</summary>
        Public ReadOnly Property DataCategoryCount() As Integer
            Get
                Return mCustomizing.SelectNodes("//Point[@id]").Count
            End Get
        End Property

        ''' <summary>The chart drawn at the control's size.</summary>
        Public ReadOnly Property Image() As Image
            Get
                Dim lImage As New Bitmap(Math.Max(Width, 1), Math.Max(Height, 1))
                Using lGraphics As Graphics = Graphics.FromImage(lImage)
                    lGraphics.Clear(BackColor)
                    Render(lGraphics, New Rectangle(0, 0, lImage.Width, lImage.Height))
                End Using
                Return lImage
            End Get
        End Property
#End Region

#Region "Customizing"
        ''' <summary>Sets a property of a section of the customizing.</summary>
        Public Sub SetProperty(ByVal iSection As String, ByVal iName As String, ByVal iValue As String)
            Settings(iSection).SetAttribute(iName, iValue)
            Invalidate()
        End Sub

        ''' <summary>Takes a whole customizing XML.</summary>
        Public Sub SetCustomizing(ByVal iXml As String)
            Dim lDoc As New XmlDocument
            lDoc.XmlResolver = Nothing
            lDoc.LoadXml(iXml)
            mCustomizing = lDoc
            Invalidate()
        End Sub

        ''' <summary>The customizing XML as text.</summary>
        Public Function GetCustomizing() As String
            Return mCustomizing.OuterXml
        End Function

        ''' <summary>The customizing XML as bytes in the encoding, indented if asked, with or without the XML declaration.</summary>
        Public Function GetCustomizing(ByVal iIndent As Boolean, ByVal iEncoding As String, ByVal iDeclaration As Boolean) As Object
            Dim lEncoding As Encoding = Encoding.GetEncoding(iEncoding)
            Dim lSettings As New XmlWriterSettings
            lSettings.Indent = iIndent
            lSettings.OmitXmlDeclaration = Not iDeclaration
            lSettings.Encoding = lEncoding
            Using lStream As New MemoryStream
                Using lWriter As XmlWriter = XmlWriter.Create(lStream, lSettings)
                    mCustomizing.DocumentElement.WriteTo(lWriter)
                End Using
                ' without the byte order mark
                Return lEncoding.GetBytes(lEncoding.GetString(lStream.ToArray()).TrimStart(ChrW(&HFEFF)))
            End Using
        End Function

        ''' <summary>Makes the chart have exactly iSeries data series and iPoints data points (ids 1..n): existing ones
        ''' are kept, missing ones added, the rest removed.</summary>
        Public Sub CreateData(ByVal iSeries As Short, ByVal iPoints As Short)
            Dim lFirst As XmlNode = mCustomizing.SelectSingleNode("//Series[@id] | //Point[@id]")
            Dim lValues As XmlNode = If(lFirst Is Nothing, Section(mCustomizing.DocumentElement, "Values"), lFirst.ParentNode)
            FitElements(lValues, "Series", iSeries)
            FitElements(lValues, "Point", iPoints)
            Invalidate()
        End Sub

        ''' <summary>Keeps the elements of that name with ids 1..iCount under the parent, adding and removing as needed.</summary>
        Private Sub FitElements(ByVal iParent As XmlNode, ByVal iName As String, ByVal iCount As Integer)
            Dim lNodes As New List(Of XmlElement)
            For Each lNode As XmlElement In mCustomizing.SelectNodes("//" & iName & "[@id]")
                lNodes.Add(lNode)
            Next
            For Each lNode As XmlElement In lNodes
                Dim lId As Integer
                If Not Integer.TryParse(lNode.GetAttribute("id"), lId) OrElse lId < 1 OrElse lId > iCount Then lNode.ParentNode.RemoveChild(lNode)
            Next
            For lId As Integer = 1 To iCount
                If mCustomizing.SelectSingleNode("//" & iName & "[@id='" & lId & "']") Is Nothing Then
                    Dim lNode As XmlElement = mCustomizing.CreateElement(iName)
                    lNode.SetAttribute("id", lId.ToString())
                    iParent.AppendChild(lNode)
                End If
            Next
        End Sub

        ''' <summary>The element of a settings section, made when missing.</summary>
        Private Function Settings(ByVal iSection As String) As XmlElement
            Return Section(Section(mCustomizing.DocumentElement, "Settings"), iSection)
        End Function

        ''' <summary>The child element of that name, made when missing.</summary>
        Private Function Section(ByVal iParent As XmlNode, ByVal iName As String) As XmlElement
            Dim lNode As XmlElement = CType(iParent.SelectSingleNode(iName), XmlElement)
            If lNode Is Nothing Then
                lNode = mCustomizing.CreateElement(iName)
                iParent.AppendChild(lNode)
            End If
            Return lNode
        End Function
#End Region

#Region "Wizard"
        ''' <summary>Starts the wizard on its first page.</summary>
        Public Sub RaiseWizard()
            mWizardActive = True
            mWizardPage = 1
            Invalidate()
        End Sub

        ''' <summary>Shows a wizard page (1..6); returns the page shown.</summary>
        Public Function PageWizard(ByVal iPage As Short) As Short
            mWizardPage = Math.Min(Math.Max(iPage, CShort(1)), cWizardPages)
            Invalidate()
            Return mWizardPage
        End Function

        ''' <summary>Ends the wizard.</summary>
        Public Sub FinishWizard()
            mWizardActive = False
            Invalidate()
        End Sub
#End Region

#Region "Painting"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Render(e.Graphics, ClientRectangle)
        End Sub

        ''' <summary>A plain summary: the chart renderer is not rebuilt.</summary>
        Private Sub Render(ByVal iGraphics As Graphics, ByVal iArea As Rectangle)
            Dim lText As String = "Chart: " & mCustomizing.SelectNodes("//Series[@id]").Count & " series, " & DataCategoryCount & " points"
            If mWizardActive Then lText &= vbNewLine & "Wizard page " & mWizardPage & " of " & cWizardPages
            iGraphics.DrawRectangle(SystemPens.ControlDark, iArea.X, iArea.Y, iArea.Width - 1, iArea.Height - 1)
            TextRenderer.DrawText(iGraphics, lText, Font, iArea, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub
#End Region

    End Class

End Namespace
