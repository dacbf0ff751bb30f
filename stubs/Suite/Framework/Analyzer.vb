' Stand-in for the suite's analyzer interface (com.sap.bi.et.analyzer.api): axes of dimensions,
' members and server messages.
Namespace com.sap.bi.et.analyzer.api

    ''' <summary>A dimension of a query.</summary>
    Public NotInheritable Class BExDimension

        ''' <summary>Axis of a dimension; the numbers are stored in reports and must not change.</summary>
        Public Enum BExAxis
            COLUMNS = 0
            ROWS = 1
            FREE = 2
            ColAxis = COLUMNS
        End Enum

    End Class

    ''' <summary>A member of a dimension.</summary>
    Public Class BExMember
        Public Position As Integer
        Public Text As String
        Public Member As String
    End Class

    ''' <summary>A message of the server.</summary>
    Public Class BExMessage

        ''' <summary>Message types: error, warning, information, abort, success, exit.</summary>
        Public Enum MessageType
            E
            W
            I
            A
            S
            X
        End Enum

        Public MsgTy As MessageType
        Public Arbgb As String = ""
        Public TextNR As String = ""
        Public Text As String = ""
        Public MSGV1 As String = ""
        Public MSGV2 As String = ""
        Public MSGV3 As String = ""
        Public MSGV4 As String = ""
    End Class

    ''' <summary>A result set of a query.</summary>
    Public Class BExResult
    End Class

    ''' <summary>An analysis application (a query view opened on the server).</summary>
    Public Class BExApplication

        ''' <summary>The connection to the server was lost; carries the server's messages.</summary>
        Public Class BExConnectionLostException
            Inherits Exception

            Private ReadOnly mMessages As New List(Of BExMessage)

            Public Sub New(ByVal iMessage As String)
                MyBase.New(iMessage)
            End Sub

            ''' <summary>The server's messages.</summary>
            Public ReadOnly Property MessageCollection() As List(Of BExMessage)
                Get
                    Return mMessages
                End Get
            End Property

        End Class

    End Class

End Namespace
