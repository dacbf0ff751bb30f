' Defines the contract shared by report elements and their collections. An element exposes its
' layout (rows, columns, coordinates, size), several views of its format, its place in a parent
' hierarchy and tree node, and capability flags. It also has members for applying borders, XML
' serialization, clipboard operations and cloning. IRD_Elements is the companion collection: an
' ICollection with positional insertion, a GUID-to-key lookup, XML appending and an event for
' added items. Elements reach their children through GetChildCollection and their owner through
' Parent, so the two interfaces nest into a tree.
Imports Microsoft.VisualBasic
Imports System
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports System.Xml
Imports System.IO

Public Interface IRD_Element

    ''' <summary>
    ''' Handler signature for deletion notices; the removed element is identified only by its
    ''' position index, not by reference.
    ''' </summary>
    Delegate Sub DeleteElementEventHandler(ByVal iPosition As Integer)

    Event ElementChanged()

    ReadOnly Property getDetailType() As String

    Property Level() As Integer

    ReadOnly Property GetRows() As com.sap.bi.et.ReportDesigner.RDRows

    ReadOnly Property GetColumns() As com.sap.bi.et.ReportDesigner.RDColumns

    Property Format() As com.sap.bi.et.ReportDesigner.RDFormat

    ReadOnly Property FormatForToolbarCommands() As RDFormat
    ''' <summary>
    ''' iWithEventing is optional and is True whenever a caller omits it.
    ''' </summary>
    ReadOnly Property ToolbarFormat(Optional ByVal iWithEventing As Boolean = True) As RDFormat
    ReadOnly Property GetTypeofMe() As System.Type
    ReadOnly Property MasterFormat() As RDFormat
    ReadOnly Property MergedFormat() As RDFormat
    ReadOnly Property VisibleFormat() As RDFormat
    ReadOnly Property DoesNotHaveCellFormat() As Boolean

    Property OwnFormat() As RDFormat
    ReadOnly Property getContextMenu() As PopupMenu
    Property PositionInCollection() As Integer
    Property Name() As String
    ''' <summary>
    ''' Parent is typed as the interface itself, so any element kind can own any other, while
    ''' GetChildCollection walks the opposite direction.
    ''' </summary>
    Property Parent() As IRD_Element
    ReadOnly Property Guid() As String
    ReadOnly Property GetCoordinates() As RDCommon.GridCordinates
    ReadOnly Property GetTreenode() As TreeNodeAdv

    ReadOnly Property GetSerializedNode() As XmlElement

    ReadOnly Property SectionType() As String

    Property DisplayString() As String

    ReadOnly Property GetCorrespondingBlock() As RDBlock
    ReadOnly Property GetChildCollection() As IRD_Elements

    'Graphical functions    
    ReadOnly Property Maximum() As Integer
    ReadOnly Property Minimum() As Integer

    'Functions which define if properties can be changed

    ReadOnly Property ChangePosition() As Boolean
    ''' <summary>
    ''' Read-only capability flags; each implementer reports per instance whether the operation of
    ''' that name is allowed.
    ''' </summary>
    ReadOnly Property CanFormat() As Boolean
    ReadOnly Property CanBorder() As Boolean
    ReadOnly Property CanCopy() As Boolean
    ReadOnly Property CanDelete() As Boolean
    ''' <summary>
    ''' Unlike the other flags, this one is judged against a specific element passed in rather than
    ''' for the element alone.
    ''' </summary>
    ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean
    ReadOnly Property CanInsert() As Boolean
    ReadOnly Property DataProviderId() As Integer

    Property Height() As Integer
    Property Width() As Integer

    ReadOnly Property HasHorizontalInternalBorders() As Boolean
    ReadOnly Property HasVerticalInternalBorders() As Boolean

    ReadOnly Property HasComponents() As Boolean
    ReadOnly Property HasMergedCells() As Boolean

    ''' <summary>
    ''' Outer and internal border application share one parameter list; the four trailing flags
    ''' default to True, so style, width, color and padding all count as user-defined unless a
    ''' caller passes False.
    ''' </summary>
    Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
    Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As Color, ByVal lPadding As Integer, Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)

    'functions for file handling
    Sub Append_XML(ByVal lVersion As com.sap.bi.et.ReportDesigner.RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement)
    ''' <summary>
    ''' The node is passed ByRef, so an implementer may replace the caller's reference with a
    ''' different XmlElement.
    ''' </summary>
    Sub Serialize(ByRef iNode As XmlElement)

    Sub setCoordinates(ByVal top As Integer, ByVal left As Integer)
    ''' <summary>
    ''' iClone and iParent let the same reader build either a fresh copy or the original element
    ''' under a given parent.
    ''' </summary>
    Sub Deserialize(ByVal iNode As XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement)

    Sub SetPositionInCollection(ByVal iPosition As Integer)

    Sub Copy(ByVal icutMode As Boolean)
    Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean)
    Sub DeleteContent()

    ''' <summary>
    ''' When called without an argument, sub-objects are not copied.
    ''' </summary>
    Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element

    ''' <summary>
    ''' Both arguments are child positions within this element's child collection.
    ''' </summary>
    Sub MoveChild(ByVal iFrom As Integer, ByVal iTo As Integer)
End Interface

''' <summary>
''' Collection contract for elements; Count and enumeration come from ICollection.
''' </summary>
Public Interface IRD_Elements
    Inherits System.Collections.ICollection


    Sub Add(ByVal iElement As IRD_Element)
    ''' <summary>
    ''' Overload that adds every element of another collection in one call.
    ''' </summary>
    Sub Add(ByVal iElements As IRD_Elements)
    Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As XmlElement)
    Sub InsertAt(ByVal iElement As IRD_Element, ByVal iPosition As Integer)
    ''' <summary>
    ''' Items are read by integer position, but Remove takes an Object key; GetKeyByGuid turns an
    ''' element GUID into that key.
    ''' </summary>
    Function Item(ByVal iCount As Integer) As IRD_Element

    Sub Remove(ByVal iKey As Object)
    Sub Clear()
    Function GetKeyByGuid(ByVal iGuid As String) As Object

    Event Item_added(ByVal iItem As IRD_Element)
End Interface
