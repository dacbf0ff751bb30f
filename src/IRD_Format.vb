' Defines the contract for report formats: identity by GUID and name, a context menu, a default
' flag and style, an undo label, XML round-tripping, and switching between two semantic styles.
Imports Microsoft.VisualBasic
Imports System
Imports System.Xml
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Public Interface IRD_Format

    ReadOnly Property Guid() As String
    Property Name() As String
    ReadOnly Property getContextMenu() As PopupMenu
    Property isDefaultFormat() As Boolean
    Property DefaultStyle() As String
    Property UndoString() As String

    ''' <summary>
    ''' Serialize returns a new element, whereas Deserialize accepts any XmlNode.
    ''' </summary>
    Function Serialize() As XmlElement
    Overloads Function ToString() As String
    Sub Deserialize(ByVal iNode As XmlNode)

    Sub SwitchTheme(ByVal iOldStyle As com.sap.bi.et.common.BExSemanticStyle, ByVal iNewStyle As com.sap.bi.et.common.BExSemanticStyle)

End Interface
