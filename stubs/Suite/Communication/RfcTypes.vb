' Stand-in for the structure and table types of the server's remote-call proxies (client library
' com.sap.bi.et.Communication): only the fields the designer reads or writes.

Namespace com.sap.bi.et.Communication

    ''' <summary>A table of a remote call: a list of rows of one structure type.</summary>
    Public Class RfcTable(Of T As New)
        Inherits List(Of T)

        ''' <summary>Adds a new empty row and returns it.</summary>
        Public Function AddNew() As Object
            Dim lRow As New T
            Add(lRow)
            Return lRow
        End Function

    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RS_BEX_REPORT

    ''' <summary>Import parameters of the report load call.</summary>
    Public Class RSER_IPAR_OBJGET
        Public OBJID As String = ""
        Public CHECK_AUTH_ONLY As String = ""
        Public ENQUEUE_MODE As String = ""
    End Class

    ''' <summary>Export parameters of the report load call: the user's authorizations.</summary>
    Public Class RSER_EPAR_OBJGET
        Public DISPLAY_AUTH As String = ""
        Public CHANGE_AUTH As String = ""
    End Class

    ''' <summary>Import parameters of the report save call.</summary>
    Public Class RSER_IPAR_OBJSET
        Public IS_NEW As String = ""
        Public ENQUEUE_MODE As String = ""
    End Class

    ''' <summary>Report header.</summary>
    Public Class RSER_X_HEADER
        Public REPORT_ID As String = ""
        Public OBJVERS As String = ""
    End Class

    ''' <summary>Report description.</summary>
    Public Class RSER_X_TEXT
        Public REPORT_ID As String = ""
        Public TEXT As String = ""
    End Class

    ''' <summary>One line of a language-dependent report text.</summary>
    Public Class RSER_X_ERPTTEXTS
        Public REPORT_ID As String = ""
        Public OBJVERS As String = ""
        Public LANGU As String = ""
        Public TEXT_KEY As String = ""
        Public TEXT_ORDNUMC As String = ""
        Public TEXT As String = ""
    End Class

    ''' <summary>Table of report text lines.</summary>
    Public Class RSER_X_ERPTTEXTSTable
        Inherits RfcTable(Of RSER_X_ERPTTEXTS)
    End Class

    ''' <summary>Cross reference from a report to one of its data providers.</summary>
    Public Class RSER_X_ERPTXREF
        Public OBJNM As String = ""
        Public TLOGO As String = ""
        Public COUNTER As String = ""
    End Class

    ''' <summary>Table of cross references.</summary>
    Public Class RSER_X_ERPTXREFTable
        Inherits RfcTable(Of RSER_X_ERPTXREF)
    End Class

    ''' <summary>A message of a remote call.</summary>
    Public Class BICS_PROV_MESSAGE
        Public CONTEXT_ID As String = ""
        Public MSGID As String = ""
        Public MSGNO As String = ""
        Public MSGTY As String = ""
        Public MSGV1 As String = ""
        Public MSGV2 As String = ""
        Public MSGV3 As String = ""
        Public MSGV4 As String = ""
        Public TEXT As String = ""
    End Class

    ''' <summary>Table of messages of a remote call.</summary>
    Public Class BICS_PROV_T_MESSAGE
        Inherits RfcTable(Of BICS_PROV_MESSAGE)
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RSBOLAP_BICS_CONSUMER

    ''' <summary>A message of a query-view call: the fields of a report call's message.</summary>
    Public Class BICS_PROV_MESSAGE
        Inherits RS_BEX_REPORT.BICS_PROV_MESSAGE
    End Class

    ''' <summary>Table of messages of a query-view call.</summary>
    Public Class BICS_PROV_MESSAGETable
        Inherits RfcTable(Of BICS_PROV_MESSAGE)
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RSWAD

    ''' <summary>Table of messages of a web-server call.</summary>
    Public Class BICS_PROV_T_MESSAGE
        Inherits RfcTable(Of RS_BEX_REPORT.BICS_PROV_MESSAGE)
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RZX2

    ''' <summary>One object to release from its lock.</summary>
    Public Class RSZW_IPAR_OBJDEQUEUE
        Public OBJID As String = ""
        Public OBJTYPE As String = ""
        Public DEQUEUE_MODE As String = ""
    End Class

    ''' <summary>Table of objects to release.</summary>
    Public Class RSZW_IPAR_OBJDEQUEUETable
        Inherits RfcTable(Of RSZW_IPAR_OBJDEQUEUE)
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RZX0

    ''' <summary>Import parameters of the hierarchy level call.</summary>
    Public Class RSZX_IPAR_HLVL_GET
        Public HIENM As String = ""
        Public INFOCUBE As String = ""
        Public CHANM As String = ""
        Public CONTEXT As String = ""
        Public HANDLE As String = ""
        Public NODEKEY As String = ""
    End Class

    ''' <summary>Table of hierarchy level requests.</summary>
    Public Class RSZX_IPAR_HLVL_GETTable
        Inherits RfcTable(Of RSZX_IPAR_HLVL_GET)
    End Class

    ''' <summary>Table of export parameters of the hierarchy level call.</summary>
    Public Class RSZX_EPAR_HLVL_GETTable
        Inherits RfcTable(Of RSZX_IPAR_HLVL_GET)
    End Class

    ''' <summary>One hierarchy node.</summary>
    Public Class RSZX_HVALUES
        Public NODEKEY As String = ""
        Public RELATKEY As String = ""
        Public CHAVL As String = ""
        Public CHAVL_EXT As String = ""
        Public TXTLG As String = ""
        Public NIOBJNM As String = ""
        Public IS_FOLDER As String = ""
    End Class

    ''' <summary>Table of hierarchy nodes.</summary>
    Public Class RSZX_HVALUESTable
        Inherits RfcTable(Of RSZX_HVALUES)
    End Class

    ''' <summary>A member of a characteristic.</summary>
    Public Class RRX_MEM
        Public POSIT As Integer
        Public CHAVLTXT As String = ""
        Public CHAVL As String = ""
    End Class

End Namespace
