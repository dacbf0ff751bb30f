' Keeps the report's cell and text styles in a sorted list keyed by their Guid text, and writes
' and restores the six default styles held on RDReportCommon. AddFormat and RemoveFormat take
' either a single style or an RDFormat that carries a cell style, a text style or both, and they
' act on each part by its Guid. GetSerializedNode writes the six default Guids and then the six
' default styles. Deserialize reads style nodes back, keeps only those flagged as default, points
' the RDReportCommon defaults at them and blanks DefaultStyle links whose Guid is not listed.
' Alongside sit two shared helpers: static click and change events, and a process-wide table of
' grid coordinates keyed by element Guid.
Imports com.sap.bi.et.common.CommonTypes
Imports com.sap.bi.et.common.appl
Imports System.Xml

''' <summary>
''' Holds every Format in the Report 
''' </summary>
''' <remarks></remarks>
Public Class RDFormats
    Inherits SortedList
    ''' <summary>
    ''' Starts empty; entries are kept in key order by the SortedList comparer, so enumeration runs
    ''' in Guid string order, not insertion order.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Adds an RDbFormat to the RDFormats Collection, if Format is not listed before
    ''' </summary>
    ''' <param name="iFormat">RDFormat: The format to be added</param>
    ''' <remarks></remarks>
    Public Sub AddFormat(ByVal iFormat As RDbFormat)
        Dim lCellStyle As RDCellStyle
        Dim lTextStyle As RDTextStyle

        ' Any exception in here, for example a Nothing Guid used as a SortedList key, is only
        ' logged; the caller gets no sign that nothing was added.
        Try
            'Cell Style or Text Style
            If TypeOf (iFormat) Is RDCellStyle Then
                'Check if Format is listed
                If Not Me.ContainsKey(iFormat.Guid) Then
                    lCellStyle = CType(iFormat, RDCellStyle)
                    Me.Add(iFormat.Guid, lCellStyle)
                Else
                    'Format is listed
                    Dim lExistingFormat As IRD_Format
                    ' On a duplicate Guid the listed instance is kept and the passed object is
                    ' dropped, so later lookups return the first one added.
                    lExistingFormat = CType(Me.Item(iFormat.Guid), IRD_Format)
                    'Log if its not a default format
                    If Not lExistingFormat.isDefaultFormat Then
                        ' Default formats are expected to arrive more than once, so only a
                        ' repeated non-default format is reported.
                        Log.Debug.Fail("Not default format is used twice!", "")
                    End If
                End If
            ElseIf TypeOf (iFormat) Is RDTextStyle Then
                If Not Me.ContainsKey(iFormat.Guid) Then
                    lTextStyle = CType(iFormat, RDTextStyle)
                    Me.Add(iFormat.Guid, lTextStyle)
                Else
                    Dim lExistingFormat As IRD_Format
                    lExistingFormat = CType(Me.Item(iFormat.Guid), IRD_Format)
                    If Not lExistingFormat.isDefaultFormat Then
                        Log.Debug.Fail("Not default format is used twice!", "")
                    End If

                End If

            ElseIf TypeOf (iFormat) Is RDFormat Then
                ' An RDFormat is split into its parts, each checked on its own, so an already
                ' listed cell style does not stop its text style from being added.
                If cRDFormat(iFormat).HasCellStyle Then
                    If Not Me.ContainsKey(cRDFormat(iFormat).CellStyle.Guid) Then
                        Me.Add(cRDFormat(iFormat).CellStyle.Guid, cRDFormat(iFormat).CellStyle)
                    Else
                        Dim lExistingFormat As IRD_Format
                        lExistingFormat = CType(Me.Item(cRDFormat(iFormat).CellStyle.Guid), IRD_Format)
                        If Not lExistingFormat.isDefaultFormat Then
                            Log.Debug.Fail("Not default format is used twice!", "")
                        End If

                    End If
                End If
                If cRDFormat(iFormat).HasTextStyle Then
                    If Not Me.ContainsKey(cRDFormat(iFormat).TextStyle.Guid) Then
                        Me.Add(cRDFormat(iFormat).TextStyle.Guid, cRDFormat(iFormat).TextStyle)
                    Else
                        Dim lExistingFormat As IRD_Format
                        lExistingFormat = CType(Me.Item(cRDFormat(iFormat).TextStyle.Guid), IRD_Format)
                        If Not lExistingFormat.isDefaultFormat Then
                            Log.Debug.Fail("Not default format is used twice!", "")
                        End If
                    End If
                End If
            Else
                ' Any other RDbFormat type adds nothing and is reported only at trace level.
                Log.Trace.Fail("Unknown Format Type!", "")
            End If
        Catch ex As System.Exception
            Log.Debug.Exception(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the Format from List AND the Repository.
    ''' Only Formats used by the current Report and not already used by any Element are allowed to be removed
    ''' </summary>
    ''' <param name="iFormat">The format to be removed</param>
    ''' <remarks></remarks>
    Public Sub RemoveFormat(ByVal iFormat As RDbFormat)

        ' As in AddFormat, exceptions are logged and swallowed.
        Try
            'Delete only if not default format
            If TypeOf (iFormat) Is RDCellStyle Then
                If ContainsKey(cRDCellStyle(iFormat).Guid) Then
                    Dim lExistingFormat As IRD_Format
                    lExistingFormat = CType(Me.Item(cRDCellStyle(iFormat).Guid), IRD_Format)
                    ' The default flag is read from the listed entry, not from the argument, so a
                    ' default can't be removed by passing a different object with the same Guid.
                    If Not lExistingFormat.isDefaultFormat Then
                        Remove(iFormat.Guid)
                    Else
                        Log.Debug.Fail("Default format cannot be removed!", "")
                    End If

                Else
                    ' Removing a Guid that is not listed changes nothing and is only logged.
                    Log.Debug.Fail("Format not in the list!: " & cRDCellStyle(iFormat).Guid, "")
                End If
            ElseIf TypeOf (iFormat) Is RDTextStyle Then
                If ContainsKey(cRDTextStyle(iFormat).Guid) Then
                    Dim lExistingFormat As IRD_Format
                    lExistingFormat = CType(Me.Item(cRDTextStyle(iFormat).Guid), IRD_Format)
                    If Not lExistingFormat.isDefaultFormat Then
                        Remove(iFormat.Guid)
                    Else
                        Log.Debug.Fail("Default format cannot be removed!", "")
                    End If
                Else
                    Log.Debug.Fail("Format not in the list!: " & cRDTextStyle(iFormat).Guid, "")
                End If
            ElseIf TypeOf (iFormat) Is RDFormat Then
                ' Both parts of an RDFormat are handled on their own; a default or missing cell
                ' style does not block removal of a listed non-default text style.
                If cRDFormat(iFormat).HasCellStyle Then
                    If ContainsKey(cRDFormat(iFormat).CellStyle.Guid) Then
                        Dim lExistingFormat As IRD_Format
                        lExistingFormat = CType(Me.Item(cRDFormat(iFormat).CellStyle.Guid), IRD_Format)
                        If Not lExistingFormat.isDefaultFormat Then
                            Remove(cRDFormat(iFormat).CellStyle.Guid)
                        Else
                            Log.Debug.Fail("Default format cannot be removed!", "")
                        End If
                    Else
                        Log.Debug.Fail("Format not in the list!: " & cRDFormat(iFormat).CellStyle.Guid, "")
                    End If
                End If
                If cRDFormat(iFormat).HasTextStyle Then
                    If ContainsKey(cRDFormat(iFormat).TextStyle.Guid) Then
                        Dim lExistingFormat As IRD_Format
                        lExistingFormat = CType(Me.Item(cRDFormat(iFormat).TextStyle.Guid), IRD_Format)
                        If Not lExistingFormat.isDefaultFormat Then
                            Remove(cRDFormat(iFormat).TextStyle.Guid)
                        Else
                            Log.Debug.Fail("Default format cannot be removed!", "")
                        End If
                    Else
                        Log.Debug.Fail("Format not in the list!: " & cRDFormat(iFormat).TextStyle.Guid, "")
                    End If
                End If
            Else
                ' Other RDbFormat types remove nothing.
                Log.Trace.Fail("Unknown Format Type!", "")
            End If
        Catch ex As System.Exception
            Log.Debug.Exception(ex, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the Format from List.
    ''' Only Formats used by the current Report and not already used by any Element are allowed to be removed
    ''' </summary>
    ''' <param name="iGuid">The id of the format in the repository</param>
    ''' <remarks></remarks>
    Public Sub RemoveFormat(ByVal iGuid As String)
        ' Unlike the other overload this one has no default-format check, so it can drop a default
        ' style; a Guid that isn't listed is ignored by SortedList.Remove, while Nothing raises
        ' ArgumentNullException.
        Me.Remove(iGuid)
    End Sub

    ''' <summary>
    ''' Gets a format from the repository.
    ''' </summary>
    ''' <param name="iGuid">The id of the format in the repository</param>
    Default Public ReadOnly Property GetFormat(ByVal iGuid As String) As IRD_Format
        Get
            ' Checked first because ContainsKey throws on a Nothing key; Nothing in gives Nothing
            ' out without a log entry.
            If iGuid Is Nothing Then
                Return Nothing
            End If
            If ContainsKey(iGuid) Then
                Return CType(Me.Item(CObj(iGuid)), IRD_Format)
            Else
                ' A Guid that is not listed is logged and gives Nothing, so callers such as
                ' Deserialize must cope with a Nothing result.
                Log.Trace.Fail("Alarm: format not in the list!: " & iGuid, "")
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the XML-Source of the RDElement
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property GetSerializedNode() As XmlElement
        Get
            Dim lRoot As XmlElement
            Dim lNode As XmlElement

            ' Nodes are created on the shared SerializeXMLDocument, so the returned element can
            ' only be appended into that document.
            lRoot = SerializeXMLDocument.CreateElement("Formats")
            lNode = SerializeXMLDocument.CreateElement("DefaultHeadCellStyle")
            ' The first six children are references holding just the Guid of each default;
            ' Deserialize uses these to repoint the RDReportCommon defaults after the styles are
            ' read.
            lNode.InnerText = RDReportCommon.DefaultHeadCellStyle.Guid
            lRoot.AppendChild(lNode)

            ' Each default should also be listed here, because on reload it is found again by Guid
            ' through the indexer.
            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultHeadCellStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultHeadCellStyle.Guid, "")

            lNode = SerializeXMLDocument.CreateElement("DefaultFootCellStyle")
            lNode.InnerText = RDReportCommon.DefaultFootCellStyle.Guid
            lRoot.AppendChild(lNode)

            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultFootCellStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultFootCellStyle.Guid, "")

            lNode = SerializeXMLDocument.CreateElement("DefaultDetailCellStyle")
            lNode.InnerText = RDReportCommon.DefaultDetailCellStyle.Guid
            lRoot.AppendChild(lNode)

            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultDetailCellStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultDetailCellStyle.Guid, "")

            lNode = SerializeXMLDocument.CreateElement("DefaultHeadTextStyle")
            lNode.InnerText = RDReportCommon.DefaultHeadTextStyle.Guid
            lRoot.AppendChild(lNode)

            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultHeadTextStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultHeadTextStyle.Guid, "")

            lNode = SerializeXMLDocument.CreateElement("DefaultFootTextStyle")
            lNode.InnerText = RDReportCommon.DefaultFootTextStyle.Guid
            lRoot.AppendChild(lNode)

            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultFootTextStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultFootTextStyle.Guid, "")

            lNode = SerializeXMLDocument.CreateElement("DefaultDetailTextStyle")
            lNode.InnerText = RDReportCommon.DefaultDetailTextStyle.Guid
            lRoot.AppendChild(lNode)

            Log.Debug.Assert(Me.ContainsKey(RDReportCommon.DefaultDetailTextStyle.Guid), "Format not in the list!: " & RDReportCommon.DefaultDetailTextStyle.Guid, "")

            '1st the defaultFormats
            lRoot.AppendChild(RDReportCommon.DefaultHeadCellStyle.Serialize())
            ' Only the six default styles are written as style nodes; Deserialize in turn keeps
            ' only style nodes flagged as default, so the two stay in step.
            lRoot.AppendChild(RDReportCommon.DefaultFootCellStyle.Serialize())
            lRoot.AppendChild(RDReportCommon.DefaultDetailCellStyle.Serialize())
            lRoot.AppendChild(RDReportCommon.DefaultHeadTextStyle.Serialize())
            lRoot.AppendChild(RDReportCommon.DefaultFootTextStyle.Serialize())
            lRoot.AppendChild(RDReportCommon.DefaultDetailTextStyle.Serialize())
            ' Resulting order: six Guid reference nodes, then head, foot and detail cell styles,
            ' then head, foot and detail text styles.
            Return lRoot
        End Get
    End Property

    ''' <summary>
    ''' For unit tests only.
    ''' Returns the XML-Source of the RDElement
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetSerializedNodeOnlyForUnitTests(ByVal lRoot As XmlElement)
        ' Picks each default by its Name and writes the first match for each name; since Values
        ' runs in Guid order, the lowest Guid wins when a name repeats. Output order here is head,
        ' detail, foot, each cell then text, unlike GetSerializedNode.
        Dim lFormat As IRD_Format

        'First the default formats
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultHeadCell" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultHeadText" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultDetailCell" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultDetailText" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultFootCell" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
        For Each lFormat In Values
            If lFormat.isDefaultFormat AndAlso lFormat.Name = "DefaultFootText" Then
                lRoot.AppendChild(lFormat.Serialize)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Deserializes from an XMLNode
    ''' </summary>
    ''' <param name="iFormatsNode">the XMLNode representing the Format</param>
    ''' <remarks></remarks>
    Public Sub Deserialize(ByVal iFormatsNode As XmlNode)
        Dim lFormatNodes As XmlNodeList
        Dim lFormatNode As XmlNode
        ' SelectNodes with a bare name matches direct children of the Formats node only.
        lFormatNodes = iFormatsNode.SelectNodes("CellStyle")
        Dim lFormatCellStyle As RDCellStyle

        'Create formatElements ...
        For Each lFormatNode In lFormatNodes
            ' A fresh style object is built for each node and filled from it by its own
            ' Deserialize.
            lFormatCellStyle = New RDCellStyle(False, RDbFormat.eStyleContext.Custom, "")
            lFormatCellStyle.Deserialize(lFormatNode)
            ' Non-default styles found here are dropped; only defaults go into the shared list.
            If lFormatCellStyle.isDefaultFormat Then
                ' Adds go to RDReportCommon.RDFormats, while the asserts below check Me, so they
                ' agree only when this instance is that shared collection.
                RDReportCommon.RDFormats.AddFormat(lFormatCellStyle)
            End If
        Next

        lFormatNodes = iFormatsNode.SelectNodes("TextStyle")
        Dim lFormatTextStyle As RDTextStyle
        'Create formatElements ...
        For Each lFormatNode In lFormatNodes
            ' Text styles follow the same pattern as cell styles above.
            lFormatTextStyle = New RDTextStyle(False, RDbFormat.eStyleContext.Head, "")
            lFormatTextStyle.Deserialize(lFormatNode)
            If lFormatTextStyle.isDefaultFormat Then
                RDReportCommon.RDFormats.AddFormat(lFormatTextStyle)
            End If
        Next

        ' When a reference node is missing, the current RDReportCommon default is left as it was.
        lFormatNode = iFormatsNode.SelectSingleNode("DefaultHeadCellStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            ' The Guid is resolved through the default indexer, so an unlisted Guid is logged
            ' there and yields Nothing.
            RDReportCommon.DefaultHeadCellStyle = cRDCellStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        lFormatNode = iFormatsNode.SelectSingleNode("DefaultFootCellStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            RDReportCommon.DefaultFootCellStyle = cRDCellStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        lFormatNode = iFormatsNode.SelectSingleNode("DefaultDetailCellStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            RDReportCommon.DefaultDetailCellStyle = cRDCellStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        lFormatNode = iFormatsNode.SelectSingleNode("DefaultHeadTextStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            RDReportCommon.DefaultHeadTextStyle = cRDTextStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        lFormatNode = iFormatsNode.SelectSingleNode("DefaultFootTextStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            RDReportCommon.DefaultFootTextStyle = cRDTextStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        lFormatNode = iFormatsNode.SelectSingleNode("DefaultDetailTextStyle")
        If Not lFormatNode Is Nothing Then
            Log.Debug.Assert(Me.ContainsKey(lFormatNode.InnerText), "Format not in the list! : " & lFormatNode.InnerText, "")
            RDReportCommon.DefaultDetailTextStyle = cRDTextStyle(RDReportCommon.RDFormats(lFormatNode.InnerText))
        End If

        'Replace all links to defaultFormats
        Dim lRootNode As XmlNode = iFormatsNode.ParentNode
        ' The link check below runs on the parent of the Formats node and needs it to be
        ' non-Nothing.
        Log.Debug.Assert(lRootNode IsNot Nothing, "Parent cannot be nothing", "")
        ' The .// path searches the whole subtree under that parent, so DefaultStyle links inside
        ' any element's CellStyle are checked, not only those under the Formats node.
        Dim lNodesList As XmlNodeList = lRootNode.SelectNodes(".//CellStyle/DefaultStyle")
        For Each lNode As XmlNode In lNodesList
            ' An empty DefaultStyle means no link and is left alone.
            If lNode.InnerText <> String.Empty Then
                ' A link is expected to be 25 characters long; other lengths are only reported.
                Log.Debug.Assert(lNode.InnerText.Length = 25, "Must be guid", "")
                If Not RDReportCommon.RDFormats.ContainsKey(lNode.InnerText) Then
                    Log.Debug.Fail("Format with link to default that is not listed!", "")
                    ' The dangling link is blanked in the XML itself, so anything reading this
                    ' tree after this call sees no link rather than one to an unlisted Guid.
                    lNode.InnerText = ""
                End If
            End If
        Next

        ' Same check for links held in TextStyle nodes.
        Dim lNodesList2 As XmlNodeList = lRootNode.SelectNodes(".//TextStyle/DefaultStyle")
        For Each lNode As XmlNode In lNodesList2
            If lNode.InnerText <> String.Empty Then
                Log.Debug.Assert(lNode.InnerText.Length = 25, "Must be guid", "")
                If Not RDReportCommon.RDFormats.ContainsKey(lNode.InnerText) Then
                    Log.Debug.Fail("Format with link to default that is not listed!", "")
                    lNode.InnerText = ""
                End If
            End If
        Next

    End Sub
End Class

''' <summary>
''' Shared events let any code listen to clicks and changes without holding a reference to the grid;
''' a handler added here hears every raise in the process.
''' </summary>
Public Class RDGridGlobals
    ''' <summary>
    ''' Shared flag with no logic in this class; whoever reads it sees the last value set anywhere.
    ''' </summary>
    Public Shared DragModeCopy As Boolean

    ''' <summary>
    ''' Signature for ComponentClicked handlers, which receive the clicked element.
    ''' </summary>
    Public Delegate Sub ComponentClickedEventHandler(ByVal iElement As IRD_Element)
    ''' <summary>
    ''' Handlers get the redraw mode together with the changed element.
    ''' </summary>
    Public Delegate Sub ElementChangedEventHandler(ByVal RedrawNecessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element)

    ' Declare the event.
    Public Shared Event ComponentClicked As ComponentClickedEventHandler
    Public Shared Event ElementChanged As ElementChangedEventHandler

    ''' <summary>
    ''' VB allows RaiseEvent only inside the declaring class, so other code raises the shared events
    ''' through these wrappers; with no handlers attached the raise does nothing.
    ''' </summary>
    Public Shared Sub RaiseEventComponentClicked(ByVal iElement As IRD_Element)
        RaiseEvent ComponentClicked(iElement)
    End Sub

    ''' <summary>
    ''' Passes the redraw mode through unchanged to every ElementChanged handler.
    ''' </summary>
    Public Shared Sub OnElementChanged(ByVal redrawNeccessary As RDCommon.RedrawMode, ByVal iElement As IRD_Element)
        RaiseEvent ElementChanged(redrawNeccessary, iElement)
    End Sub


End Class

''' <summary>
''' Helper Class to store Grid Poisitions of Items in Hashtables
''' </summary>
''' <remarks></remarks>
Public Class RDGridRepository
    ''' <summary>
    ''' One table for the whole process, from element Guid to its grid coordinates; entries live
    ''' until DeleteItem or Clear.
    ''' </summary>
    Shared pCoords As New Hashtable                     'Coordinates for each element

    Public Shared Sub addItem(ByVal iElement As IRD_Element, ByVal iCoordinates As RDCommon.GridCordinates)
        ' An element stored before under the same guid takes the new coordinates.
        pCoords.Item(iElement.Guid) = iCoordinates
    End Sub
    ''' <summary>
    ''' Looks up by the element's Guid, so any element object with the same Guid gets the same
    ''' coordinates.
    ''' </summary>
    Public Shared Function ReadCoordinates(ByVal iElement As IRD_Element) As RDCommon.GridCordinates
        Dim lRes As Object
        lRes = pCoords.Item(iElement.Guid)
        ' No entry gives Nothing, which for a value type means its default value, so callers can't
        ' tell a missing entry from default coordinates unless the type is a class.
        If lRes Is Nothing Then Return Nothing
        Return CType(lRes, RDCommon.GridCordinates)
    End Function
    ''' <summary>
    ''' Removing a Guid that has no entry is a no-op for Hashtable.Remove.
    ''' </summary>
    Public Shared Sub DeleteItem(ByVal iElement As IRD_Element)

        pCoords.Remove(iElement.Guid)
    End Sub

    ''' <summary>
    ''' Returns the RDElements of an area
    ''' </summary>
    ''' <params></params>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRDbElement(ByVal iTop As Integer, ByVal iLeft As Integer, ByVal iBottom As Integer, ByVal iRight As Integer) As Hashtable
        ' Returns elements whose stored box encloses the whole requested area. Example: stored Top
        ' 2, Bottom 5, Left 1, Right 3 with a query of top 3, left 2, bottom 4, right 2 passes,
        ' since 3 >= 2, 4 <= 5, 2 >= 1 and 2 <= 3.
        Dim lElid As String
        Dim lCoordinates As RDCommon.GridCordinates
        Dim lRdbElement As IRD_Element
        Dim lHashTable As New Hashtable

        Try
            ' Every stored Guid is tested, so cost grows with the table size.
            For Each lElid In pCoords.Keys
                ' Collect Cooordinates for the element to examine
                lCoordinates = CType(pCoords.Item(lElid), RDCommon.GridCordinates)
                'Look if boundaryBox fits
                If iTop >= lCoordinates.Top And iBottom <= lCoordinates.Bottom And iLeft >= lCoordinates.Left And iRight <= lCoordinates.Right Then
                    ' Get element 
                    lRdbElement = CType(Elements.Item(lElid), IRD_Element)
                    ' A Guid with coordinates but no entry in Elements is skipped.
                    If Not lRdbElement Is Nothing Then
                        lHashTable.Add(lRdbElement.Guid, lRdbElement)
                    End If
                End If
            Next
        Catch ex As System.Exception
            ' An exception stops the scan; the elements found up to then are still returned.
            Log.Trace.Exception(ex, Nothing)
        End Try


        ' The result is keyed by element Guid and is empty when nothing matches.
        Return lHashTable
    End Function

    Public Shared Sub Clear()
        ' Drops coordinates for every element at once.
        pCoords.Clear()
    End Sub
End Class
