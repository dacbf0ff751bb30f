' Stand-in for the suite's MIME repository client (BExMime): images the server holds, in the Mime folder of the local server.
Namespace com.sap.bi.et.common.BExMime

    ''' <summary>Loads the images of the MIME repository.</summary>
    Public NotInheritable Class Services

#Region "BExMimeFile"
        ''' <summary>An image of the MIME repository.</summary>
        Public Class BExMimeFile

            ''' <summary>The name of the object in the repository.</summary>
            Public Url As String
            ''' <summary>The repository path of the object, e.g. /sap/bw/mime/Customer/Images/logo.gif.</summary>
            Public FullPath As String
            ''' <summary>The mime type, e.g. image/gif.</summary>
            Public Type As String
            Public CurrentWidth As Integer
            Public CurrentHeight As Integer
            Public Image As Image

            ''' <summary>The repository path that a bwmimerep:// link names.</summary>
            Public ReadOnly Property FullMimePath() As String
                Get
                    Return FullPath
                End Get
            End Property

            ''' <summary>Writes the image to iPath, creating its folder.</summary>
            Public Sub DumpImageToFile(ByVal iPath As String)
                Dim lPath As String = iPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
                Directory.CreateDirectory(System.IO.Path.GetDirectoryName(lPath))
                Using lStream As New FileStream(lPath, FileMode.Create)
                    Image.Save(lStream, Imaging.ImageFormat.Png)
                End Using
            End Sub

        End Class
#End Region

#Region "Repository"
        ''' <summary>The folder of the server that holds the repository.</summary>
        Friend Shared ReadOnly Property Folder() As String
            Get
                Return System.IO.Path.Combine(com.sap.bi.et.Communication.LocalServer.Folder, "Mime")
            End Get
        End Property

        ''' <summary>Loads the image a bwmimerep:// link (or a plain repository path) names; Nothing when not found.</summary>
        Public Shared Function GetBExMimeFile(ByVal iLink As String, ByVal iContext As Object) As BExMimeFile
            If String.IsNullOrEmpty(iLink) Then Return Nothing
            Dim lPath As String = iLink
            If lPath.StartsWith("bwmimerep://") Then lPath = lPath.Substring("bwmimerep://".Length)
            Dim lFile As String = System.IO.Path.Combine(Folder, lPath.TrimStart("/"c).Replace("/"c, System.IO.Path.DirectorySeparatorChar))
            If Not File.Exists(lFile) Then Return Nothing
            Return LoadFile(lFile)
        End Function

        ''' <summary>Reads the image file iFile of the repository folder.</summary>
        Friend Shared Function LoadFile(ByVal iFile As String) As BExMimeFile
            Dim lMimeFile As New BExMimeFile
            Dim lRelative As String = iFile.Substring(Folder.Length).Replace(System.IO.Path.DirectorySeparatorChar, "/"c)
            lMimeFile.FullPath = "/" & lRelative.TrimStart("/"c)
            lMimeFile.Url = System.IO.Path.GetFileName(iFile)
            Select Case System.IO.Path.GetExtension(iFile).ToLower
                Case ".gif"
                    lMimeFile.Type = "image/gif"
                Case ".jpg", ".jpeg"
                    lMimeFile.Type = "image/jpeg"
                Case ".png"
                    lMimeFile.Type = "image/png"
                Case Else
                    lMimeFile.Type = "application/octet-stream"
            End Select
            Try
                lMimeFile.Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(iFile)))
                lMimeFile.CurrentWidth = lMimeFile.Image.Width
                lMimeFile.CurrentHeight = lMimeFile.Image.Height
            Catch ex As ArgumentException
                ' not an image: the file is found, but has no image
            End Try
            Return lMimeFile
        End Function
#End Region

    End Class

    ''' <summary>A dialog that lists the images of the repository and lets the user pick one.</summary>
    Public Class Browser
        Inherits Form

#Region "Declarations"
        Private mPath As String = ""
        Private mFilters As Hashtable
        Private mList As New ListView
        Private mPreview As New PictureBox
#End Region

#Region "Properties"
        ''' <summary>The link or repository path of the current image; it is selected when the dialog opens.</summary>
        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(ByVal iValue As String)
                mPath = iValue
            End Set
        End Property

        ''' <summary>The mime types shown (keys); Nothing or empty shows all files.</summary>
        Public Property Filters() As Hashtable
            Get
                Return mFilters
            End Get
            Set(ByVal iValue As Hashtable)
                mFilters = iValue
            End Set
        End Property

        ''' <summary>The picked image, or Nothing.</summary>
        Public ReadOnly Property SelectedImage() As Services.BExMimeFile
            Get
                If mList.SelectedItems.Count = 0 Then Return Nothing
                Return CType(mList.SelectedItems(0).Tag, Services.BExMimeFile)
            End Get
        End Property
#End Region

#Region "Dialog"
        Public Sub New()
            Dim lOK As New Button
            Dim lCancel As New Button
            Text = "MIME Repository"
            Size = New Size(560, 360)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            mList.View = View.Details
            mList.FullRowSelect = True
            mList.HideSelection = False
            mList.MultiSelect = False
            mList.Columns.Add("Path", 220)
            mList.Columns.Add("Type", 80)
            mList.Columns.Add("Size", 60)
            mList.SetBounds(8, 8, 360, 280)
            mList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            mPreview.SetBounds(376, 8, 160, 160)
            mPreview.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            mPreview.BorderStyle = BorderStyle.FixedSingle
            mPreview.SizeMode = PictureBoxSizeMode.Zoom
            lOK.Text = "OK"
            lOK.DialogResult = DialogResult.OK
            lOK.SetBounds(376, 296, 75, 24)
            lOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            lCancel.Text = "Cancel"
            lCancel.DialogResult = DialogResult.Cancel
            lCancel.SetBounds(460, 296, 75, 24)
            lCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.AddRange(New Control() {mList, mPreview, lOK, lCancel})
            AcceptButton = lOK
            CancelButton = lCancel
            AddHandler mList.SelectedIndexChanged, AddressOf List_SelectedIndexChanged
            AddHandler mList.DoubleClick, AddressOf List_DoubleClick
        End Sub

        ''' <summary>Lists the images that pass the filters and selects the current one.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Dim lCurrent As String = mPath
            If lCurrent IsNot Nothing AndAlso lCurrent.StartsWith("bwmimerep://") Then lCurrent = lCurrent.Substring("bwmimerep://".Length)
            mList.Items.Clear()
            If Directory.Exists(Services.Folder) Then
                Dim lFiles() As String = Directory.GetFiles(Services.Folder, "*", SearchOption.AllDirectories)
                Array.Sort(lFiles)
                For Each lFile As String In lFiles
                    Dim lMimeFile As Services.BExMimeFile = Services.LoadFile(lFile)
                    If mFilters Is Nothing OrElse mFilters.Count = 0 OrElse mFilters.ContainsKey(lMimeFile.Type) Then
                        Dim lItem As ListViewItem = mList.Items.Add(lMimeFile.FullPath)
                        lItem.SubItems.Add(lMimeFile.Type)
                        lItem.SubItems.Add(lMimeFile.CurrentWidth & "x" & lMimeFile.CurrentHeight)
                        lItem.Tag = lMimeFile
                        lItem.Selected = (lMimeFile.FullPath = lCurrent)
                    End If
                Next
            End If
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>Keeps OK from closing the dialog without a pick.</summary>
        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If DialogResult = DialogResult.OK AndAlso SelectedImage Is Nothing Then e.Cancel = True
            MyBase.OnFormClosing(e)
        End Sub

        Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedImage Is Nothing Then
                mPreview.Image = Nothing
            Else
                mPreview.Image = SelectedImage.Image
            End If
        End Sub

        Private Sub List_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedImage IsNot Nothing Then
                DialogResult = DialogResult.OK
            End If
        End Sub
#End Region

    End Class

End Namespace
