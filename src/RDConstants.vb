' Holds shared constants as public fields: string codes grouped in nested classes for block types,
' element types, section types and presentation codes, plus top-level save-version bounds, name
' prefixes, object-type codes and enqueue and dequeue flags. Every member is Const, so its value
' is fixed at compile time and inlined wherever it is referenced.
#Region "Imports"
Option Explicit On
Option Strict On
Imports com.sap.bi.et.common.appl.Log
#End Region


Public Class RDConstants
    Public Class RDBlocktypes
        Public Const RDBlockStatic As String = "static"
        Public Const RDBlockDynamic As String = "dynamic"
        Public Const RDBlockHeaderFooter As String = "HeaderFooter"
    End Class

#Region "Constants"
    Public Class RDbElementypes
        Public Const RDbElementGroup As String = "group"
        Public Const RDbElementSection As String = "section"
    End Class

    Public Class RDSectionTypes
        Public Const Head As String = "header"
        Public Const Detail As String = "detail"
        Public Const Foot As String = "footer"
        Public Const PageHeader As String = "PageHeader"
        Public Const PageFooter As String = "PageFooter"
        Public Const None As String = ""
    End Class

    Public Class RDIobjPresentations
        ''' <summary>
        ''' The codes are single characters: digits 0 to 7, then letters B to G; no constant here
        ''' uses 8, 9 or A.
        ''' </summary>
        Public Const KeyAndText           As String = "0"
        Public Const Text                 As String = "1"
        Public Const Key                  As String = "2"
        Public Const TextAndKey           As String = "3"
        Public Const LongText             As String = "4"
        Public Const MiddelText           As String = "5"
        Public Const NoDisplay            As String = "6"
        Public Const ShortText            As String = "7"
        Public Const TextAndKeyShort      As String = "B"
        Public Const TextAndKeyMiddle     As String = "C"
        Public Const TextAndKeyLong       As String = "D"
        Public Const KeyAndTextshort      As String = "E"
        Public Const KeyAndTextMiddle     As String = "F"
        Public Const KeyAndTextLong       As String = "G"
    End Class
    Public Const gcMinSaveVersion As Integer = 22
    Public Const gcMaxSaveVersion As Integer = 31
    Public Const gcEHP1_SP18 As String = "70118"
    ''' <summary>
    ''' All four end with an opening bracket and no closing one, so they serve as the leading text
    ''' of longer names rather than as complete values.
    ''' </summary>
    Public Const GenericColumnDimension As String = "GenericColumnDimension["
    Public Const GenericRowDimension As String = "GenericRowDimension["
    Public Const GenericKeyFigure As String = "GenericKeyFigure["
    Public Const GenericMember As String = "GenericMember["

    Public Const gcTlogoERPT As String = "ERPT"
    Public Const gcTlogoEREL As String = "EREL"
    Public Const gcEnqueueWrite As String = "X"
    Public Const gcDequeue As String = ""

    Public Const gcTotals As String = "SUMME"
    Public Const gcLengthReport_ID As Integer = 30
#End Region
End Class
