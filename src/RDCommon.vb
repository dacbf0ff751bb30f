Option Strict Off
Option Explicit On 

Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Klasse, in die Teile aus dem Code gepackt werden, die nicht direkt in eine andere Klasse passen (z.B. Benutzereigenschaften)
''' </summary>
Friend Class RDgGlobal

    Shared pServerVersion As String = "40"

    Public Shared Property ServerVersion() As String
        Get
            Return pServerVersion
        End Get
        Set(ByVal Value As String)
            pServerVersion = Value
        End Set
    End Property

    Public Shared ReadOnly Property SPS() As Integer
        Get
            ' Mid is 1-based, so this reads the digits from the fifth character on. Versions
            ' shorter than five characters, including the default "40", give 0.
            SPS = CInt(Val(Mid(pServerVersion, 5)))
        End Get
    End Property

End Class

''' <summary>
''' Statisches Array für Zeilen- bzw. Spaltenhandle, an dem kein Handle dranhängt.
''' Es gibt nur eine Instanz dieser Klasse im Sinne eines statischen Array-Attributs
''' </summary>
''' <remarks>Nicht in der klasse RDReportGrid untergebracht, da mehrere Instanzen, aber nur 1 StaticHandle!</remarks>
Class RDColRowHandleArray
    Inherits CollectionBase

    ''' <summary>
    ''' Every handle in the list is also a child control of this panel. Add and Remove keep both in
    ''' step.
    ''' </summary>
    Private ReadOnly HostPanel As Panel

    Public Sub New(ByVal host As Panel) 'Konstruktor
        HostPanel = host
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Button
        Get
            Return DirectCast(List.Item(Index), Button)
        End Get
    End Property


    Function AddNewHandle() As Button
        Dim handle As New Button
        List.Add(handle)
        HostPanel.Controls.Add(handle)
        ' WinForms docks from the back of the z-order. Bringing the new handle to the front puts
        ' it after the existing ones, to the right for columns or below for rows.
        handle.BringToFront()
        ' 1-based position: the first handle added gets Tag 1.
        handle.Tag = Me.Count

        If HostPanel.Name = "pnlColumn" Then
            handle.Dock = DockStyle.Left
        Else
            handle.Dock = DockStyle.Top
        End If
        Return handle
    End Function

    Sub Remove()
        ' Only the last handle is removed, so the Tags of the remaining handles stay contiguous.
        ' On an empty list nothing happens.
        If Me.Count > 0 Then
            Dim lHandle As Button = Me.Item(Count - 1)
            HostPanel.Controls.Remove(lHandle)
            List.RemoveAt(Count - 1)
            lHandle.Dispose()
        End If
    End Sub


    Sub ClickHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) 'Für Tests
        MessageBox.Show("you have clicked button " & CType(sender, Button).Tag)
    End Sub


End Class

''' <summary>
''' SortedList mit allen Entitaeten, die Teil einer Merge-Region des zugehoerigen RowPattern sind
''' </summary>
Partial Public Class RDMerges
    Inherits SortedList

    ''' <summary>
    ''' row pattern whose cells the merges cover
    ''' </summary>
    Private pRowPattern As RDRowpattern

    Sub New(ByVal iRowPattern As RDRowpattern)
        pRowPattern = iRowPattern
    End Sub

    Default Overloads ReadOnly Property Item(ByVal key As Object) As RDCommon.GridCordinates
        Get
            Return CType(MyBase.Item(key), RDCommon.GridCordinates)
        End Get
    End Property

    ''' <summary>
    ''' gibt einen Merge anhand der Top linken Zelle zurueck
    ''' </summary>
    Function GetMerge(ByVal Itop As Integer, ByVal iLeft As Integer) As RDCommon.GridCordinates
        Dim rmerge As RDCommon.GridCordinates
        ' Linear search that matches only the top-left cell. With no match the function returns
        ' the default value of GridCordinates.
        For Each rmerge In MyBase.Values
            If rmerge.Left = iLeft And rmerge.Top = Itop Then
                Return rmerge
            End If
        Next
    End Function

    ''' <summary>
    ''' gibt An ob iTop und iLeft in einem Merge zu finden sind
    ''' </summary>
    ''' <returns>True falls iTop und iLeft in einem Merge befinden, False sonst</returns>
    Function isCellInMerge(ByVal iTop As Integer, ByVal iLeft As Integer) As Boolean
        Dim rmerge As RDCommon.GridCordinates
        ' Returns True only when the cell is the top-left corner of a merge. Inner cells of a
        ' merge give False.
        For Each rmerge In MyBase.Values
            If rmerge.Left = iLeft And rmerge.Top = iTop Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' gibt alle Zellen eines Merges zurueck, der die angegebene Top liche Zelle hat
    ''' </summary>
    ReadOnly Property GetMergedCells(ByVal iTop As Integer, ByVal iLeft As Integer) As RDCells
        Get
            Dim rcells As New RDCells
            Dim rCell As RDCell
            ' Requires a merge starting at exactly this cell. Cells are collected row by row with
            ' keys 1, 2, 3… For example, rows 2–3 by columns 4–5 give four cells keyed 1–4.
            Dim mergexy As RDCommon.GridCordinates = GetMerge(iTop, iLeft)

            For X As Integer = iTop To mergexy.Bottom
                For y As Integer = iLeft To mergexy.Right
                    rCell = pRowPattern(X, y)
                    rcells.Add(rcells.Count + 1, rCell)
                Next
            Next
            Return rcells
        End Get
    End Property
End Class


Public Class RDBorderStyle2

    Dim pBorderOrientation As RDReportCommon.eBorderOrientation

    Public ReadOnly Property BorderOrientation() As RDReportCommon.eBorderOrientation
        Get
            Return pBorderOrientation
        End Get
    End Property

    Public ReadOnly Property HasBorders() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Sub SetBorderOrientation(ByVal iBorderType As RDReportCommon.eBorderOrientation)
        pBorderOrientation = iBorderType

        Select Case iBorderType

        End Select
    End Sub


    Function GetCSS() As String
        Dim lReturn As String = ""

        Return lReturn
    End Function


    ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim lNode As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("BorderStyle")
            Dim lNode2 As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Orientation")
            ' The enum is written as its numeric value, not its name.
            lNode2.InnerText = pBorderOrientation
            lNode.AppendChild(lNode2)
            Return lNode
        End Get
    End Property

    Public Sub Deserialize(ByVal iNode As XmlElement)
    End Sub


End Class

Public Class RDBorder2

    ''' <summary>
    ''' These numbers are what GetSerializedNode stores as Type and Weight. Changing them alters the
    ''' meaning of saved documents.
    ''' </summary>
    Public Enum eBorderType
        solid = 6
        dashed = 2
        dotted = 3
        standard = 7
    End Enum

    Public Enum eBorderWeight
        thick = 4
        medium = 2
        thin = 1
    End Enum

    Private pType As eBorderType
    Private pWeight As eBorderWeight
    Private pColor As Drawing.Color = Drawing.Color.Black

    Public Sub New(ByVal iBorderType As eBorderType, ByVal iBorderWeight As eBorderWeight, ByVal iColor As System.Drawing.Color)
        BorderType = iBorderType
        BorderWeight = iBorderWeight
        BorderColor = iColor
    End Sub

    Public Sub New()
        ' Type and Weight stay 0, which matches no named member. GetCSS then writes "0" as the
        ' style.
        BorderColor = System.Drawing.Color.Black
    End Sub

    Public Property BorderColor() As System.Drawing.Color
        Get
            Return pColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            pColor = Value
        End Set
    End Property

    Property BorderType() As eBorderType
        Get
            Return pType
        End Get
        Set(ByVal Value As eBorderType)
            pType = Value
        End Set
    End Property

    Property BorderWeight() As eBorderWeight
        Get
            Return pWeight
        End Get
        Set(ByVal Value As eBorderWeight)
            pWeight = Value
        End Set
    End Property

    Function GetCSS(ByVal iOrientation As RDReportCommon.eBorderOrientation) As String
        Const lPrefix As String = "border-"
        Dim lSide As String = lPrefix

        Select Case iOrientation
            Case RDReportCommon.eBorderOrientation.Left
                lSide = lSide & "left"
            Case RDReportCommon.eBorderOrientation.Right
                lSide = lSide & "right"
            Case RDReportCommon.eBorderOrientation.Top
                lSide = lSide & "top"
            Case RDReportCommon.eBorderOrientation.Bottom
                lSide = lSide & "bottom"
        End Select
        ' Member names go straight into the CSS, so renaming a member changes the output. Width is
        ' fixed at 1pt and BorderWeight does not enter the CSS. Example for Left and solid:
        ' "border-left-style: solid; border-left-width: 1pt; border-left-color: …; ".
        Dim lReturn As String = lSide & "-style: " & BorderType.ToString & "; "
        lReturn = lReturn & lSide & "-width: 1pt; "
        lReturn = lReturn & lSide & "-color: " & com.sap.bi.et.common.BExTypeConversions.ColorConversion.ColorToHTMLColor(BorderColor, True) & "; "
        Return lReturn
    End Function

    ReadOnly Property GetSerializedNode() As XmlElement
        Get
            ' Nodes come from the shared SerializeXMLDocument so they can be appended into that
            ' document.
            Dim lXMLNode As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Border")
            Dim lXMLType As XmlElement = RDReportCommon.SerializeXMLDocument.CreateElement("Type")
            lXMLType.InnerText = pType
            lXMLNode.AppendChild(lXMLType)
            lXMLType = RDReportCommon.SerializeXMLDocument.CreateElement("Weight")
            lXMLType.InnerText = pWeight
            lXMLNode.AppendChild(lXMLType)
            lXMLNode.AppendChild(RDReportCommon.ColorToXmlNode(pColor, "Color"))
            Return lXMLNode
        End Get
    End Property

    Public Sub Deserialize(ByVal iNode As XmlElement)
        ' Type and Weight are read when present; otherwise they keep their current values.
        Dim lNode As XmlNode = iNode.SelectSingleNode("Type")
        If lNode IsNot Nothing Then pType = CInt(lNode.InnerText)
        lNode = iNode.SelectSingleNode("Weight")
        If lNode IsNot Nothing Then pWeight = CInt(lNode.InnerText)
        lNode = iNode.SelectSingleNode("Color")
        pColor = RDReportCommon.ColorFromXmlNode(lNode)
    End Sub

End Class
