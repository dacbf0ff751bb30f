' Stand-in for the suite's shared controls built on the grid/menu library: com.sap.bi.et.common.BExSB.BExStatusBar
' (the applications' status bar) and com.sap.bi.et.common.BExMenuSupport (menu access keys).
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus

Namespace com.sap.bi.et.common.BExSB

    ''' <summary>The status bar of the suite's applications.</summary>
    Public Class BExStatusBar
        Inherits StatusBarAdv

        ''' <summary>Kinds of status bar.</summary>
        Public Enum EnumBEXSBType
            application
        End Enum

        Private mBExStatusBarType As EnumBEXSBType = EnumBEXSBType.application

        ''' <summary>Starts with the bar's message panel (panel 0); the application appends its own panels after it.</summary>
        Public Sub New()
            AddPanel(New StatusBarAdvPanel With {.Width = 300})
        End Sub

        ''' <summary>The kind of status bar.</summary>
        Public Property BExStatusBarType() As EnumBEXSBType
            Get
                Return mBExStatusBarType
            End Get
            Set(ByVal iValue As EnumBEXSBType)
                mBExStatusBarType = iValue
            End Set
        End Property

        ''' <summary>Removes and disposes the panels (before the application's window goes).</summary>
        Public Sub Terminate()
            For Each lPanel As StatusBarAdvPanel In Panels
                Controls.Remove(lPanel)
                lPanel.Dispose()
            Next
        End Sub

    End Class

End Namespace

Namespace com.sap.bi.et.common

    ''' <summary>Access keys of menus.</summary>
    Public NotInheritable Class BExMenuSupport

        ''' <summary>Gives each item of the main menu an access key of its own.</summary>
        Public Shared Sub CreateMnemonic(ByVal iManager As MainFrameBarManager)
            For Each lBar As Bar In iManager.Bars
                If (lBar.BarStyle And BarStyle.IsMainMenu) = BarStyle.IsMainMenu Then CreateMnemonic(lBar.Items)
            Next
        End Sub

        ''' <summary>Gives each item of the menu an access key of its own.</summary>
        Public Shared Sub CreateMnemonic(ByVal iMenu As ParentBarItem)
            CreateMnemonic(iMenu.Items)
        End Sub

        ''' <summary>Keeps the access keys the texts have (&amp;x) and gives the other items the first letter or digit
        ''' of their text not yet taken.</summary>
        Private Shared Sub CreateMnemonic(ByVal iItems As BarItems)
            Dim lTaken As New List(Of Char)
            For Each lItem As BarItem In iItems
                Dim lKey As Char = AccessKey(lItem.Text)
                If lKey <> Nothing Then lTaken.Add(lKey)
            Next
            For Each lItem As BarItem In iItems
                Dim lText As String = lItem.Text
                If lText = "" OrElse lText = "-" OrElse AccessKey(lText) <> Nothing Then Continue For
                For lIndex As Integer = 0 To lText.Length - 1
                    Dim lChar As Char = Char.ToUpperInvariant(lText(lIndex))
                    If Char.IsLetterOrDigit(lChar) AndAlso Not lTaken.Contains(lChar) Then
                        lTaken.Add(lChar)
                        lItem.Text = lText.Insert(lIndex, "&")
                        Exit For
                    End If
                Next
            Next
        End Sub

        ''' <summary>The access key marked in a text (upper case), or Nothing.</summary>
        Private Shared Function AccessKey(ByVal iText As String) As Char
            Dim lIndex As Integer = 0
            While lIndex < iText.Length - 1
                If iText(lIndex) = "&"c Then
                    If iText(lIndex + 1) <> "&"c Then Return Char.ToUpperInvariant(iText(lIndex + 1))
                    lIndex += 1
                End If
                lIndex += 1
            End While
            Return Nothing
        End Function

    End Class

End Namespace
