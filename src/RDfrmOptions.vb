' Presents an options dialog whose button bar closes the form on either OK or Cancel.
Option Strict On
Option Explicit On 
Imports com.sap.bi.et.common.data
Imports com.sap.bi.et.xmlserviceslayer
Imports System.Windows.Forms
Imports com.sap.bi.et.common.appl


#Region " Imports "


#End Region

Public Class RDfrmOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Private Sub BExBCDlgButtonBar1_ClickedOK() Handles BExBCDlgButtonBar1.ClickedOK

        Try
            Close()
        Catch ex As Exception
            ' Exceptions from Close are only logged and not rethrown, so a failure while closing
            ' never propagates past this handler.
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Private Sub BExBCDlgButtonBar1_ClickedCancel() Handles BExBCDlgButtonBar1.ClickedCancel

        Try
            ' Cancel follows the same path as OK, so neither button saves or discards anything
            ' here.
            Close()
        Catch ex As Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub

    Public Sub initDialog()

    End Sub
End Class
