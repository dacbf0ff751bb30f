' Stand-in for the suite's tool interfaces and hosting types: com.sap.bi.et.common.BExTools (IReportDesigner and the
' Query Designer, another program of the suite that is not rebuilt), com.sap.bi.et.wad.hosted and the about box
' of com.sap.bi.et.common.BExControls.
Namespace com.sap.bi.et.common

    ''' <summary>The suite's tools as seen by one another.</summary>
    Public NotInheritable Class BExTools

        ''' <summary>What the suite's host calls on the report designer.</summary>
        Public Interface IReportDesigner
            Property ReportName() As String
            Property ReportText() As String
            Property ReportHeight() As Integer
            Property ReportWidth() As Integer
            Property DataSourceMapping() As System.Array
            Property HeaderFooterVisible() As Boolean
            Property InitialPage() As Integer
            Sub Run()
            Sub Run(ByVal iOffline As Boolean)
            Sub Run(ByVal iQuery As String, ByVal iInfoProvider As String)
            Sub Run(ByVal iQueryView As String)
            Function RunFromWAD() As DialogResult
        End Interface

        ''' <summary>The Query Designer as another tool starts it.</summary>
        Public Interface IQueryDesigner
            Property QueryName() As String
            Sub Run()
        End Interface

        ''' <summary>The Query Designer installed in the folder.</summary>
        Public Shared Function QueryDesigner(ByVal iFolder As String) As IQueryDesigner
            Return New QueryDesignerStandIn(iFolder)
        End Function

        ''' <summary>The Query Designer is not rebuilt: Run logs the query it was asked to open.</summary>
        Private NotInheritable Class QueryDesignerStandIn
            Implements IQueryDesigner

            Private mFolder As String
            Private mQueryName As String = ""

            Public Sub New(ByVal iFolder As String)
                mFolder = iFolder
            End Sub

            Public Property QueryName() As String Implements IQueryDesigner.QueryName
                Get
                    Return mQueryName
                End Get
                Set(ByVal iValue As String)
                    mQueryName = iValue
                End Set
            End Property

            Public Sub Run() Implements IQueryDesigner.Run
                appl.Log.Push(appl.Log.Level.Info, "Query Designer (" & mFolder & "): open query '" & mQueryName & "'")
            End Sub

        End Class

    End Class

End Namespace

Namespace com.sap.bi.et.common.BExControls

    ''' <summary>The suite's applications.</summary>
    Public Enum BExApps
        ReportDesigner
    End Enum

    ''' <summary>Splash screen and about box of the suite's applications.</summary>
    Public NotInheritable Class BExSplashScreen

        ''' <summary>Shows a plain about box with the application's name and the version passed in (only logged in unit-test mode).</summary>
        Public Shared Sub ShowAboutBox(ByVal iApp As BExApps, ByVal iVersion As System.Diagnostics.FileVersionInfo, ByVal iText As String, ByVal iOwner As IWin32Window, ByVal iLogo As Image)
            Dim lText As String = System.Text.RegularExpressions.Regex.Replace(iApp.ToString(), "([a-z])([A-Z])", "$1 $2")
            If iVersion IsNot Nothing Then lText &= vbNewLine & "Version " & iVersion.FileVersion
            If Not String.IsNullOrEmpty(iText) Then lText &= vbNewLine & iText
            If appl.Log.Trace.UnitTestsMode Then
                appl.Log.Push(appl.Log.Level.Info, "About: " & lText.Replace(vbNewLine, " | "))
                Exit Sub
            End If
            Using lForm As New Form, lLabel As New Label, lLogo As New PictureBox, lOk As New Button
                lForm.Text = "About"
                lForm.FormBorderStyle = FormBorderStyle.FixedDialog
                lForm.StartPosition = FormStartPosition.CenterParent
                lForm.MinimizeBox = False
                lForm.MaximizeBox = False
                lForm.ShowInTaskbar = False
                lForm.ClientSize = New Size(360, 140)
                lLogo.Image = iLogo
                lLogo.SetBounds(12, 12, 48, 48)
                lLogo.SizeMode = PictureBoxSizeMode.Zoom
                lLabel.Text = lText
                lLabel.SetBounds(72, 12, 276, 80)
                lOk.Text = "OK"
                lOk.DialogResult = DialogResult.OK
                lOk.SetBounds(273, 105, 75, 23)
                lForm.Controls.AddRange(New Control() {lLogo, lLabel, lOk})
                lForm.AcceptButton = lOk
                lForm.CancelButton = lOk
                lForm.ShowDialog(iOwner)
            End Using
        End Sub

    End Class

End Namespace

Namespace com.sap.bi.et.wad.hosted

    ''' <summary>A form hosted by the web application designer that works on several data providers.</summary>
    Public Interface IMultiDataProviderHostedForm

        ''' <summary>One data provider of the host: its kind, names and the host's cookie.</summary>
        Class DataSource

            ''' <summary>Kinds of data provider.</summary>
            Public Enum EnumDPType
                Query
                QueryView
            End Enum

            Public DPType As EnumDPType
            Public TechName As String
            Public Text As String
            Public Cookie As String

        End Class

    End Interface

End Namespace
