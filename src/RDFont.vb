' Wraps a System.Drawing.Font with an identifier string that is fixed at construction; cloning
' copies the font.
Option Strict On

Imports com.sap.bi.et.common

Public Class RDFont
	Private pFont As System.Drawing.Font
	Private pGuid As String
#Region "Property Font"
	Public ReadOnly Property Font() As System.Drawing.Font
		Get
			Return pFont
		End Get
	End Property

#End Region

	Public Sub New(ByVal iFont As System.Drawing.Font)
		pFont = iFont
		pGuid = BExGUID.GetGuid25()
	End Sub

	Public ReadOnly Property Guid() As String
		Get
			Return pGuid
		End Get
	End Property


	Public Function Clone() As RDFont
		' Going through New means the clone gets its own Guid from BExGUID.GetGuid25, not this
		' instance's.
		Return New RDFont(DirectCast(Font.Clone(), System.Drawing.Font))
	End Function
End Class
