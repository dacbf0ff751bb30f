' Stand-in for the suite's BEx text pool services (BExTextsServices): language-dependent texts kept in the local server's folder.
Namespace com.sap.bi.et.common.BExTextsServices

    ''' <summary>The rows of the text pool.</summary>
    Public NotInheritable Class dtsBExTextPoolTexts

        ''' <summary>A text of the pool in one language.</summary>
        Public Class DTABEXTEXTPOOLRow
            Public KEY As String
            Public LANGU As String
            Public TEXT As String
        End Class

    End Class

    ''' <summary>
    ''' The text pool (TextsPool.tsv in the server folder, lines "key TAB language TAB text") and
    ''' the dialog that maintains it.
    ''' </summary>
    Public Class BExdlgTextpoolMaintenance
        Inherits Form

#Region "Declarations"
        Private Shared mTexts As List(Of dtsBExTextPoolTexts.DTABEXTEXTPOOLRow)
        Private mLanguage As String
        Private mList As New ListView
        Private mKey As New TextBox
        Private mText As New TextBox
#End Region

#Region "Text pool"
        ''' <summary>The pool file of the server.</summary>
        Private Shared ReadOnly Property PoolFile() As String
            Get
                Return Path.Combine(com.sap.bi.et.Communication.LocalServer.Folder, "TextsPool.tsv")
            End Get
        End Property

        ''' <summary>All texts of the pool, in all languages (read from the server on first use).</summary>
        Public Shared ReadOnly Property DTABEXTexts() As List(Of dtsBExTextPoolTexts.DTABEXTEXTPOOLRow)
            Get
                If mTexts Is Nothing Then
                    mTexts = New List(Of dtsBExTextPoolTexts.DTABEXTEXTPOOLRow)
                    If File.Exists(PoolFile) Then
                        For Each lLine As String In File.ReadAllLines(PoolFile)
                            Dim lParts() As String = lLine.Split(ControlChars.Tab)
                            If lParts.Length >= 3 Then
                                Dim lRow As New dtsBExTextPoolTexts.DTABEXTEXTPOOLRow
                                lRow.KEY = lParts(0)
                                lRow.LANGU = lParts(1)
                                lRow.TEXT = lParts(2)
                                mTexts.Add(lRow)
                            End If
                        Next
                    End If
                End If
                Return mTexts
            End Get
        End Property

        ''' <summary>Sets the text of iKey in iLanguage (adding the row if new) and writes the pool back.</summary>
        Private Shared Sub SaveText(ByVal iKey As String, ByVal iLanguage As String, ByVal iText As String)
            Dim lFound As dtsBExTextPoolTexts.DTABEXTEXTPOOLRow = Nothing
            Dim lLines As New List(Of String)
            For Each lRow As dtsBExTextPoolTexts.DTABEXTEXTPOOLRow In DTABEXTexts
                If lRow.KEY = iKey AndAlso lRow.LANGU = iLanguage Then lFound = lRow
            Next
            If lFound Is Nothing Then
                lFound = New dtsBExTextPoolTexts.DTABEXTEXTPOOLRow
                lFound.KEY = iKey
                lFound.LANGU = iLanguage
                DTABEXTexts.Add(lFound)
            End If
            lFound.TEXT = iText
            For Each lRow As dtsBExTextPoolTexts.DTABEXTEXTPOOLRow In DTABEXTexts
                lLines.Add(lRow.KEY & ControlChars.Tab & lRow.LANGU & ControlChars.Tab & lRow.TEXT)
            Next
            File.WriteAllLines(PoolFile, lLines.ToArray())
        End Sub

        ''' <summary>
        ''' Shows the texts of the logon language; the user picks one or saves a new or changed one.
        ''' Returns the key picked, or "" on cancel.
        ''' </summary>
        Public Shared Function MaintainBExTextpool(ByVal iOwner As IWin32Window) As String
            Using lDialog As New BExdlgTextpoolMaintenance(com.sap.bi.et.Communication.CommunicationFactory.SAPConnection.BWLanguage)
                If lDialog.ShowDialog(iOwner) = DialogResult.OK AndAlso lDialog.mList.SelectedItems.Count > 0 Then
                    Return lDialog.mList.SelectedItems(0).Text
                End If
                Return ""
            End Using
        End Function
#End Region

#Region "Dialog"
        Private Sub New(ByVal iLanguage As String)
            Dim lSave As New Button
            Dim lOK As New Button
            Dim lCancel As New Button
            mLanguage = iLanguage
            Text = "BEx Text Pool (" & iLanguage & ")"
            Size = New Size(480, 400)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            mList.View = View.Details
            mList.FullRowSelect = True
            mList.HideSelection = False
            mList.MultiSelect = False
            mList.Columns.Add("Key", 140)
            mList.Columns.Add("Text", 290)
            mList.SetBounds(8, 8, 456, 260)
            mList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            mKey.SetBounds(8, 276, 140, 22)
            mKey.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
            mText.SetBounds(156, 276, 228, 22)
            mText.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lSave.Text = "Save Text"
            lSave.SetBounds(390, 275, 75, 24)
            lSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            lOK.Text = "OK"
            lOK.DialogResult = DialogResult.OK
            lOK.SetBounds(308, 336, 75, 24)
            lOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            lCancel.Text = "Cancel"
            lCancel.DialogResult = DialogResult.Cancel
            lCancel.SetBounds(390, 336, 75, 24)
            lCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.AddRange(New Control() {mList, mKey, mText, lSave, lOK, lCancel})
            AcceptButton = lOK
            CancelButton = lCancel
            AddHandler mList.SelectedIndexChanged, AddressOf List_SelectedIndexChanged
            AddHandler mList.DoubleClick, AddressOf List_DoubleClick
            AddHandler lSave.Click, AddressOf Save_Click
            FillList("")
        End Sub

        ''' <summary>Lists the texts of the language and selects iKey.</summary>
        Private Sub FillList(ByVal iKey As String)
            mList.Items.Clear()
            For Each lRow As dtsBExTextPoolTexts.DTABEXTEXTPOOLRow In DTABEXTexts
                If lRow.LANGU = mLanguage Then
                    Dim lItem As ListViewItem = mList.Items.Add(lRow.KEY)
                    lItem.SubItems.Add(lRow.TEXT)
                    If lRow.KEY = iKey Then
                        lItem.Selected = True
                        lItem.EnsureVisible()
                    End If
                End If
            Next
        End Sub

        Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            If mList.SelectedItems.Count > 0 Then
                mKey.Text = mList.SelectedItems(0).Text
                mText.Text = mList.SelectedItems(0).SubItems(1).Text
            End If
        End Sub

        Private Sub List_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            If mList.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
        End Sub

        Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim lKey As String = mKey.Text.Trim()
            If lKey = "" Then Exit Sub
            SaveText(lKey, mLanguage, mText.Text)
            FillList(lKey)
        End Sub
#End Region

    End Class

End Namespace
