' Abstract base for the nodes of a report layout tree (blocks, sections, row patterns, groups,
' rows, columns, cells and cell components). Each instance registers under a generated id in the
' shared RDReportCommon.Elements registry. Formats are resolved by walking the Parent chain:
' MasterFormat and MergedFormat inherit from ancestors, ToolbarFormat also pulls styles up from
' children, and VisibleFormat picks one of the first two by the global UseMergedFormating flag.
' OwnFormat keeps the stored format registered in the shared RDFormats list. Common XML fields and
' context-menu items are built here. Style-change events raised by handed-out format copies are
' routed to handlers that edit a format and request a redraw through
' RDReportCommon.OnElementChanged.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.appl
Imports Syncfusion.Windows.Forms.Tools
Imports System.Drawing

''' <summary>
''' Subclasses supply the child collection, tree node, context menu, XML output and size and border
''' behaviour. This class supplies identity, format resolution, serialization of the shared fields
''' and the toolbar event wiring.
''' </summary>
Public MustInherit Class RDbElement
	Implements IRD_Element, IRD_DragableObject

#Region "Properties"

	Friend WithEvents pTreeNode As New TreeNodeAdv

	''' <summary>
	''' Identity key of the element in RDReportCommon.Elements and in the serialized "Guid" and
	''' "Parent" nodes. The constructor generates it; DeserializeBase replaces it and re-registers
	''' the element under the new key.
	''' </summary>
	Friend pGuid As String
	''' <summary>
	''' Filled by the subclass's CreateContextMenu, which getContextMenu calls on every request.
	''' AddCopyPasteMenu appends to its ParentBarItem, so it must already exist when that helper
	''' runs.
	''' </summary>
	Friend pContextMenu As XPMenus.PopupMenu
	''' <summary>
	''' Level, start column and end column are written and read by SerializeBase/DeserializeBase;
	''' StartCol and EndCol can be set only from XML in this class.
	''' </summary>
	Private pLevel As Integer
	Private pStartCol As Integer
	Private pEndCol As Integer

	''' <summary>
	''' Every instance, including one about to be deserialized, is registered immediately under a
	''' fresh id. DeserializeBase later removes that entry and re-adds the element under its stored
	''' or newly generated id.
	''' </summary>
	Public Sub New()
		pGuid = BExGUID.GetGuid25
		pImageList = RDCommon.GlobalImageList
		RDReportCommon.Elements_Add(pGuid, Me)
	End Sub

	Public ReadOnly Property StartCol() As Integer
		Get
			Return pStartCol
		End Get
	End Property

	Public ReadOnly Property EndCol() As Integer
		Get
			Return pEndCol
		End Get
	End Property

	Friend pRDbElementXML As Xml.XmlElement
	''' <summary>
	''' The element's own stored format. Nothing means every style is inherited from the parent
	''' chain. Read it through OwnFormat, which also detaches this element's event handlers from it.
	''' </summary>
	Private pFormat As RDFormat
	''' <summary>
	''' 1-based position among the siblings: the position menus run from 1 to Count, and MoveChild
	''' asserts a target of at least 1.
	''' </summary>
	Friend pPositionInCollection As Integer

	''' <summary>
	''' With merged formatting on, parent attributes not marked user-defined are overlaid onto the
	''' element's styles. Otherwise the master format is used, where a style is inherited only when
	''' the element has none of its own.
	''' </summary>
	Public ReadOnly Property VisibleFormat() As RDFormat Implements IRD_Element.VisibleFormat
		Get
			If RDReportCommon.UseMergedFormating Then
				Return MergedFormat
			Else
				Return MasterFormat
			End If
		End Get
	End Property

	''' <summary>
	''' Drag-and-drop consumers get the element itself, and isFormat below reports False so they
	''' treat it as an element rather than a format.
	''' </summary>
	Public ReadOnly Property GetObject() As Object Implements IRD_DragableObject.GetObject
		Get
			Return Me
		End Get
	End Property

	''' <summary>
	''' The type the element answers as: here the base type; the elements that override it
	''' (RDCell, RDColumn and others) answer with their own.
	''' </summary>
	Public Overridable ReadOnly Property GettypeofMe() As System.Type Implements IRD_Element.GetTypeofMe
		Get
			Return GetType(RDbElement)
		End Get
	End Property

	Public ReadOnly Property isFormat() As Boolean Implements IRD_DragableObject.isFormat
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Recurses up through Parent until some element's override answers. An element with no parent
	''' yields Nothing, so callers such as Delete_Children and ChangeCollectionIndex depend on the
	''' chain reaching a block.
	''' </summary>
	Public Overridable ReadOnly Property GetCorrespondingBlock() As RDBlock Implements IRD_Element.GetCorrespondingBlock
		Get
			If Parent Is Nothing Then Return Nothing
			Return Parent.GetCorrespondingBlock
		End Get
	End Property

	Public Overridable Property Level() As Integer Implements IRD_Element.Level
		Get
			Return pLevel
		End Get
		Set(ByVal Value As Integer)
			pLevel = Value
		End Set
	End Property

	'-------------------------------------------------------------
	Friend pName As String
	Public Overridable Property Name() As String Implements IRD_Element.Name
		Get
			Return pName
		End Get
		Set(ByVal Value As String)
			pName = Value
		End Set
	End Property

	''' <summary>
	''' DeserializeBase assigns this field directly, so restoring a parent from XML does not run an
	''' overriding Parent setter.
	''' </summary>
	Friend pParent As IRD_Element
	Public Overridable Property Parent() As IRD_Element Implements IRD_Element.Parent
		Get
			Return pParent
		End Get
		Set(ByVal Value As IRD_Element)
			pParent = Value
		End Set
	End Property
	'-------------------------------------------------------------
	Friend pImageList As System.Windows.Forms.ImageList
	'-------------------------------------------------------------

	Public Overridable ReadOnly Property Guid() As String Implements IRD_Element.Guid
		Get
			Return pGuid
		End Get
	End Property

	''' <summary>
	''' Format shown and edited by the toolbar. In merged mode it is simply VisibleFormat. Otherwise
	''' there are three cases: no own format with children, where styles are gathered from the
	''' children; no own format and no children, where MasterFormat or the default detail styles are
	''' used; and an own format, which is cloned and then overlaid with styles from the children.
	''' With iWithEventing the result gets this element's style-change handlers attached.
	''' </summary>
	Public Overridable ReadOnly Property ToolbarFormat(Optional ByVal iWithEventing As Boolean = True) As RDFormat Implements IRD_Element.ToolbarFormat

		Get
			If RDReportCommon.UseMergedFormating Then
				Return Me.VisibleFormat
			End If

			Dim ReturnFormat As New RDFormat
			Dim CellStyleFound As Boolean = False
			Dim TextStyleFound As Boolean = False

			' An empty own format counts the same as none, matching the OwnFormat setter, which
			' stores an empty format as Nothing.
			If Me.OwnFormat Is Nothing OrElse _
				Me.OwnFormat.IsEmpty Then
				'get whole from child
				If Me.GetChildCollection IsNot Nothing AndAlso _
				   Me.GetChildCollection.Count > 0 Then
					'get child
					Dim lEntry As DictionaryEntry
					Dim lChild As RDbElement
					Dim lChildFormat As RDFormat
					' Each child is asked recursively with the default iWithEventing = True, so
					' the child's own handlers are attached to the format it returns, in addition
					' to this element's handlers on the aggregate.
					For Each lEntry In Me.GetChildCollection
						lChild = CType(lEntry.Value, RDbElement)
						lChildFormat = lChild.ToolbarFormat

						If lChildFormat IsNot Nothing Then
							'search from the child to the parent for a format which is defined
							'the color is returned from the nearest point to this object
							If lChildFormat.HasCellStyle AndAlso lChildFormat.isCellStyleFromCell Then
								If Not ReturnFormat.HasCellStyle OrElse _
								   (ReturnFormat.HasCellStyle AndAlso Not ReturnFormat.isCellStyleFromCell) Then
									ReturnFormat.CellStyle = lChildFormat.CellStyle.Clone(False)
									ReturnFormat.isCellStyleFromCell = True
									CellStyleFound = True
								End If
							End If

							If lChildFormat.HasTextStyle AndAlso lChildFormat.isTextStyleFromComponent Then
								If Not ReturnFormat.HasTextStyle OrElse _
								   (ReturnFormat.HasTextStyle AndAlso Not ReturnFormat.isTextStyleFromComponent) Then
									ReturnFormat.TextStyle = lChildFormat.TextStyle.Clone()
									ReturnFormat.isTextStyleFromComponent = True
									TextStyleFound = True
								End If
							End If
						End If

						' Scanning stops as soon as a flagged cell style and a flagged text style
						' have both been found; they may come from different children.
						If CellStyleFound AndAlso _
						   TextStyleFound Then
							Exit For
						End If
					Next

					' Any style no child supplied comes from MasterFormat. When that is Nothing
					' (no own format and no ancestor with one), the shared default detail styles
					' are cloned instead.
					Dim lMasterFormat As RDFormat = Me.MasterFormat
					If Not ReturnFormat.HasCellStyle Then
						If lMasterFormat Is Nothing Then
							ReturnFormat.CellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
						Else
							ReturnFormat.CellStyle = Me.MasterFormat.CellStyle.Clone(False)
						End If
					End If
					If Not ReturnFormat.HasTextStyle Then
						If lMasterFormat Is Nothing Then
							ReturnFormat.TextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
						Else
							ReturnFormat.TextStyle = Me.MasterFormat.TextStyle.Clone
						End If
					End If
					ReturnFormat.OwnerElement = Me

					If iWithEventing Then
						Me.AddEventsToFormat(ReturnFormat)
					End If

					Return ReturnFormat
				Else
					'get format from parent
					Dim lFormat As RDFormat = Me.MasterFormat
					' Same fallback as above for an element that has neither children nor a format
					' anywhere up its parent chain.
					If lFormat Is Nothing Then
						lFormat = New RDFormat
						lFormat.CellStyle = RDReportCommon.DefaultDetailCellStyle.Clone(False)
						lFormat.TextStyle = RDReportCommon.DefaultDetailTextStyle.Clone
						lFormat.OwnerElement = Me
					End If
					' These flags let a parent scanning its children with the loop above recognise
					' this format as coming from a cell or from a component.
					If TypeOf Me Is RDCell Then
						lFormat.isCellStyleFromCell = True
					End If
					If TypeOf Me Is RDCellComponent Then
						lFormat.isTextStyleFromComponent = True
					End If
					If iWithEventing Then
						Me.AddEventsToFormat(lFormat)
					End If
					Return lFormat
				End If
			Else

				' Clone so that overlaying child styles below never changes the stored format.
				ReturnFormat = Me.OwnFormat.Clone

				If TypeOf Me Is RDCellComponent Then
					'take the format from the parent
					If Me.Parent IsNot Nothing Then
						' A component's cell style always follows its parent. It is assigned by
						' reference from the parent's master format, so the component's own cell
						' style is ignored here.
						ReturnFormat.CellStyle = Me.Parent.MasterFormat.CellStyle
					Else
						Log.Debug.Fail("must have parent!")
					End If
				Else
					If Me.GetChildCollection IsNot Nothing AndAlso _
					   Me.GetChildCollection.Count > 0 Then
						'get child
						Dim lEntry As DictionaryEntry
						' Unlike the no-own-format branch, every flagged child overwrites the
						' previous one until both kinds have been found. With children A (flagged
						' cell) and B (flagged cell and text), the result takes B's cell style and
						' B's text style, and the loop then stops.
						For Each lEntry In Me.GetChildCollection
							Dim lChild As RDbElement
							lChild = CType(lEntry.Value, RDbElement)
							Dim lChildFormat As RDFormat
							lChildFormat = lChild.ToolbarFormat
							If lChildFormat IsNot Nothing Then
								'search from the child to the parent for a format which is defined
								'the color is returned from the nearest point to this object
								If lChildFormat.HasCellStyle AndAlso lChildFormat.isCellStyleFromCell Then
									ReturnFormat.CellStyle = lChildFormat.CellStyle.Clone(False)
									ReturnFormat.isCellStyleFromCell = True
									CellStyleFound = True
								End If
								If lChildFormat.HasTextStyle AndAlso lChildFormat.isTextStyleFromComponent Then
									ReturnFormat.TextStyle = lChildFormat.TextStyle.Clone
									ReturnFormat.isTextStyleFromComponent = True
									TextStyleFound = True
								End If
							End If

							If CellStyleFound AndAlso _
							   TextStyleFound Then
								Exit For
							End If
						Next
					Else
						' With no children, the text style is replaced by the master format's text
						' style, which already prefers this element's own text style when it has
						' one.
						ReturnFormat.TextStyle = Me.MasterFormat.TextStyle
					End If
				End If

				' Any style still missing is taken from VisibleFormat, so the asserts below expect
				' both styles to be present.
				If Not ReturnFormat.HasTextStyle OrElse _
				   Not ReturnFormat.HasCellStyle Then

					Dim lMasterFormat As RDFormat = Me.VisibleFormat
					If Not ReturnFormat.HasCellStyle Then
						ReturnFormat.CellStyle = lMasterFormat.CellStyle
					End If
					If Not ReturnFormat.HasTextStyle Then
						ReturnFormat.TextStyle = lMasterFormat.TextStyle
					End If
				End If

				'--------------------------------------------------------------------------------------------------
				'check the styles depending of the type
				If TypeOf Me Is RDCell Then
					ReturnFormat.isCellStyleFromCell = True
				End If
				If TypeOf Me Is RDCellComponent Then
					ReturnFormat.isTextStyleFromComponent = True
				End If
				'--------------------------------------------------------------------------------------------------

				Log.Debug.Assert(ReturnFormat.HasCellStyle, "Must have cell style", "")
				Log.Debug.Assert(ReturnFormat.HasTextStyle, "Must have text style", "")

				ReturnFormat.OwnerElement = Me
				If iWithEventing Then
					Me.AddEventsToFormat(ReturnFormat)
				End If

				Return ReturnFormat
			End If
		End Get
	End Property

	''' <summary>
	''' Inherited format without the merge overlay. With no usable own format it clones the parent's
	''' MasterFormat, recursing until an ancestor has one; a root without a format gives Nothing.
	''' With an own format, its clone is completed with clones of the parent's styles. Example: a
	''' cell that owns only a text style under a row with a full format gets its own text style plus
	''' a copy of the row's cell style.
	''' </summary>
	Public Overridable ReadOnly Property MasterFormat() As RDFormat Implements IRD_Element.MasterFormat
		Get
			If Me.OwnFormat Is Nothing OrElse _
			   Me.OwnFormat.IsEmpty Then
				'get format from parent
				If Me.Parent IsNot Nothing Then
					Dim lFormat As RDFormat = Me.Parent.MasterFormat
					If lFormat IsNot Nothing Then
						lFormat = lFormat.Clone
						If Not lFormat.HasCellStyle Then
							Log.Debug.Fail("not allowed. the format has to be full", "")
						End If
						If Not lFormat.HasTextStyle Then
							Log.Debug.Fail("not allowed. the format has to be full", "")
						End If
						lFormat.OwnerElement = Me
						Return lFormat
					Else
						Return Nothing
					End If
				Else
					Return Nothing
				End If

			Else
				' Each read of OwnFormat also strips this element's handlers from the stored
				' format and clears its OwnerElement; see the getter.
				Dim ReturnFormat As RDFormat = Me.OwnFormat.Clone

				If Not ReturnFormat.HasCellStyle Then
					If Me.Parent IsNot Nothing Then
						ReturnFormat.CellStyle = Me.Parent.MasterFormat.CellStyle.Clone(False)
					End If
				End If
				If Not ReturnFormat.HasTextStyle Then
					If Me.Parent IsNot Nothing Then
						ReturnFormat.TextStyle = Me.Parent.MasterFormat.TextStyle.Clone()
					End If
				End If

				'------------------------------------------------------------------------------
				ReturnFormat.OwnerElement = Me
				Return ReturnFormat
			End If
		End Get
	End Property

	''' <summary>
	''' The getter returns the stored instance, not a copy, so callers that change it change the
	''' element's format. Setting Nothing or an empty format unregisters the old format from
	''' RDFormats and leaves the element inheriting everything.
	''' </summary>
	Public Overridable Property OwnFormat() As RDFormat Implements IRD_Element.OwnFormat
		Get
			Dim lFormat As RDFormat = Me.pFormat
			If lFormat IsNot Nothing Then
				If Me.pFormat IsNot Nothing AndAlso _
				   Me.pFormat.HasCellStyle AndAlso _
				   Not Me.pFormat.IsTemporary Then
					' Stored non-temporary styles are expected to be present in the shared
					' RDFormats list under their own Guid; these are trace checks only.
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.CellStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.CellStyle.Guid)
				End If
				If Me.pFormat IsNot Nothing AndAlso _
				   Me.pFormat.HasTextStyle AndAlso _
				   Not Me.pFormat.IsTemporary Then
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.TextStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.TextStyle.Guid)
				End If

				' Every read detaches this element's toolbar handlers from the stored format and
				' clears its owner. Handlers therefore live only on the copies that ToolbarFormat
				' and MergedFormat hand out, never on the stored format.
				Me.RemoveEventsFromFormat(lFormat)
				lFormat.OwnerElement = Nothing
			End If
			Return lFormat
		End Get
		Set(ByVal Value As RDFormat)

			' Normalising empty to Nothing lets the rest of the class test for "no own format"
			' with a single null check.
			If Value Is Nothing OrElse _
			   Value.IsEmpty Then
				Value = Nothing
			End If

			If Me.pFormat IsNot Nothing Then

				If Me.pFormat.HasCellStyle Then
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.CellStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.CellStyle.Guid)
				End If
				If Me.pFormat.HasTextStyle Then
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.TextStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.TextStyle.Guid)
				End If

				' The old format leaves the shared list before the new one is registered. Because
				' pFormat is cleared here, the missing-style fallbacks below resolve through
				' MasterFormat, that is, through the parent.
				Me.pFormat.RemoveFromTheList()
				Me.pFormat = Nothing
			End If

			If Value IsNot Nothing Then
				'fill the new format with the missing infos from the parent

				If Not Value.HasCellStyle Then
					If Me.pFormat IsNot Nothing AndAlso _
					   Me.pFormat.HasCellStyle Then
						Value.CellStyle = Me.pFormat.CellStyle
					Else
						Value.CellStyle = Me.MasterFormat.CellStyle
					End If
				End If
				If Not Value.HasTextStyle Then
					If Me.pFormat IsNot Nothing AndAlso _
					   Me.pFormat.HasTextStyle Then
						Value.TextStyle = Me.pFormat.TextStyle
					Else
						Value.TextStyle = Me.MasterFormat.TextStyle
					End If
				End If
				'-----------------------------------------------------------------
				Me.RemoveEventsFromFormat(Me.pFormat)

				' The new format is stored without an owner and registered in the shared list
				' unless it is marked temporary; the asserts then confirm both of its styles are
				' listed.
				Me.pFormat = Value
				Me.pFormat.OwnerElement = Nothing
				If Not Me.pFormat.IsTemporary Then
					Me.pFormat.RegisterToTheList()
				End If

				If Me.pFormat.HasCellStyle AndAlso _
				   Not Me.pFormat.IsTemporary Then
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.CellStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.CellStyle.Guid)
				End If
				If Me.pFormat.HasTextStyle AndAlso _
				   Not Me.pFormat.IsTemporary Then
					Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.TextStyle.Guid), _
									 "Requested Format not in the list!: " & Me.pFormat.TextStyle.Guid)
				End If
			Else
				' Clearing: handlers are detached and the element falls back to inheriting from
				' its parent.
				Me.RemoveEventsFromFormat(Me.pFormat)
				Me.pFormat = Nothing
			End If

		End Set
	End Property

	''' <summary>
	''' Format used when merged formatting is on. With no own format it clones the parent's merged
	''' format and attaches this element's handlers. With an own format, each cell and text
	''' attribute not flagged as user-defined is replaced by the parent's merged value. Example: an
	''' own cell style with a user-defined red background and non-user-defined borders, under a
	''' parent with a blue background and thin borders, yields a red background with thin borders.
	''' </summary>
	Public Overridable ReadOnly Property MergedFormat() As RDFormat Implements IRD_Element.MergedFormat
		'formats are from the cell format and text format
		Get
			If Me.OwnFormat Is Nothing OrElse _
			   Me.OwnFormat.IsEmpty Then
				'get format from parent
				If Me.Parent IsNot Nothing Then
					Dim lFormat As RDFormat = Me.Parent.MergedFormat
					If lFormat IsNot Nothing Then
						lFormat = lFormat.Clone
						If Not lFormat.HasCellStyle Then
							Log.Debug.Fail("not allowed. the format has to be full", "")
						End If
						If Not lFormat.HasTextStyle Then
							Log.Debug.Fail("not allowed. the format has to be full", "")
						End If
						lFormat.OwnerElement = Me
						Me.AddEventsToFormat(lFormat)
						Return lFormat
					Else
						' Reaching here means the parent chain produced no format although a
						' parent exists; only the root may end with Nothing.
						Log.Debug.Fail("not possible. someone has to have the format", "")
						Return Nothing
					End If
				Else
					Return Nothing
				End If

			Else

				Dim ReturnFormat As RDFormat = Me.OwnFormat.Clone
				ReturnFormat.OwnerElement = Me

				If Not ReturnFormat.HasCellStyle Then
					If Me.Parent IsNot Nothing Then
						ReturnFormat.CellStyle = Me.Parent.MergedFormat.CellStyle.Clone(False)
					End If
				End If
				If Not ReturnFormat.HasTextStyle Then
					If Me.Parent IsNot Nothing Then
						ReturnFormat.TextStyle = Me.Parent.MergedFormat.TextStyle.Clone()
					End If
				End If
				'------------------------------
				If Me.Parent IsNot Nothing Then
					Dim lParentFormat As RDFormat = Me.Parent.MergedFormat
					If lParentFormat IsNot Nothing Then
						' Parent values are copied with user-change tracking switched off and
						' switched back on afterwards, so these copies are applied outside that
						' tracking.
						ReturnFormat.UserChangesActive = False
						If ReturnFormat.HasCellStyle Then
							If Not ReturnFormat.CellStyle.UserDefinedBackgroundColor Then ReturnFormat.CellStyle.BackgroundColor = lParentFormat.CellStyle.BackgroundColor
							If Not ReturnFormat.CellStyle.UserDefinedBorderColorBottom Then ReturnFormat.CellStyle.BorderColorBottom = lParentFormat.CellStyle.BorderColorBottom
							If Not ReturnFormat.CellStyle.UserDefinedBorderColorLead Then ReturnFormat.CellStyle.BorderColorLead = lParentFormat.CellStyle.BorderColorLead
							If Not ReturnFormat.CellStyle.UserDefinedBorderColorTop Then ReturnFormat.CellStyle.BorderColorTop = lParentFormat.CellStyle.BorderColorTop
							If Not ReturnFormat.CellStyle.UserDefinedBorderColorTrail Then ReturnFormat.CellStyle.BorderColorTrail = lParentFormat.CellStyle.BorderColorTrail
							If Not ReturnFormat.CellStyle.UserDefinedBorderStyleBottom Then ReturnFormat.CellStyle.BorderStyleBottom = lParentFormat.CellStyle.BorderStyleBottom
							If Not ReturnFormat.CellStyle.UserDefinedBorderStyleLead Then ReturnFormat.CellStyle.BorderStyleLead = lParentFormat.CellStyle.BorderStyleLead
							If Not ReturnFormat.CellStyle.UserDefinedBorderStyleTop Then ReturnFormat.CellStyle.BorderStyleTop = lParentFormat.CellStyle.BorderStyleTop
							If Not ReturnFormat.CellStyle.UserDefinedBorderStyleTrail Then ReturnFormat.CellStyle.BorderStyleTrail = lParentFormat.CellStyle.BorderStyleTrail
							If Not ReturnFormat.CellStyle.UserDefinedBorderWidthBottom Then ReturnFormat.CellStyle.BorderWidthBottom = lParentFormat.CellStyle.BorderWidthBottom
							If Not ReturnFormat.CellStyle.UserDefinedBorderWidthLead Then ReturnFormat.CellStyle.BorderWidthLead = lParentFormat.CellStyle.BorderWidthLead
							If Not ReturnFormat.CellStyle.UserDefinedBorderWidthTop Then ReturnFormat.CellStyle.BorderWidthTop = lParentFormat.CellStyle.BorderWidthTop
							If Not ReturnFormat.CellStyle.UserDefinedBorderWidthTrail Then ReturnFormat.CellStyle.BorderWidthTrail = lParentFormat.CellStyle.BorderWidthTrail
							If Not ReturnFormat.CellStyle.UserDefinedHorizontalAlign Then ReturnFormat.CellStyle.HorizontalAlign = lParentFormat.CellStyle.HorizontalAlign
							If Not ReturnFormat.CellStyle.UserDefinedPaddingBottom Then ReturnFormat.CellStyle.PaddingBottom = lParentFormat.CellStyle.PaddingBottom
							If Not ReturnFormat.CellStyle.UserDefinedPaddingLead Then ReturnFormat.CellStyle.PaddingLead = lParentFormat.CellStyle.PaddingLead
							If Not ReturnFormat.CellStyle.UserDefinedPaddingTop Then ReturnFormat.CellStyle.PaddingTop = lParentFormat.CellStyle.PaddingTop
							If Not ReturnFormat.CellStyle.UserDefinedPaddingTrail Then ReturnFormat.CellStyle.PaddingTrail = lParentFormat.CellStyle.PaddingTrail
							If Not ReturnFormat.CellStyle.UserDefinedVerticalAlign Then ReturnFormat.CellStyle.VerticalAlign = lParentFormat.CellStyle.VerticalAlign
							If Not ReturnFormat.CellStyle.UserDefinedWrapping Then ReturnFormat.CellStyle.Wrapping = lParentFormat.CellStyle.Wrapping
						End If
						If ReturnFormat.HasTextStyle Then
							If Not ReturnFormat.TextStyle.UserDefinedBackgroundColor Then ReturnFormat.TextStyle.BackgroundColor = lParentFormat.TextStyle.BackgroundColor
							If Not ReturnFormat.TextStyle.UserDefinedFontFamily Then ReturnFormat.TextStyle.FontFamily = lParentFormat.TextStyle.FontFamily
							If Not ReturnFormat.TextStyle.UserDefinedFontSize Then ReturnFormat.TextStyle.FontSize = lParentFormat.TextStyle.FontSize
							If Not ReturnFormat.TextStyle.UserDefinedFontStyle Then ReturnFormat.TextStyle.FontStyle = lParentFormat.TextStyle.FontStyle
							If Not ReturnFormat.TextStyle.UserDefinedFontWeight Then ReturnFormat.TextStyle.FontWeight = lParentFormat.TextStyle.FontWeight
							If Not ReturnFormat.TextStyle.UserDefinedTextColor Then ReturnFormat.TextStyle.TextColor = lParentFormat.TextStyle.TextColor
							If Not ReturnFormat.TextStyle.UserDefinedWrapping Then ReturnFormat.TextStyle.Wrapping = lParentFormat.TextStyle.Wrapping
						End If
						'------------------------------
						ReturnFormat.UserChangesActive = True
					End If
				End If
				Return ReturnFormat
			End If
		End Get
	End Property

	''' <summary>
	''' Grid rectangle of the element (Top, Left, Right, Bottom). DeserializeBase replaces it and
	''' registers it with RDGridRepository.
	''' </summary>
	Friend pCoordinates As New RDCommon.GridCordinates

	Public Overridable ReadOnly Property GetCoordinates() As RDCommon.GridCordinates Implements IRD_Element.GetCoordinates
		Get
			Return pCoordinates
		End Get
	End Property

	Friend pDisplaystring As String
	Public Overridable Property DisplayString() As String Implements IRD_Element.DisplayString
		Get
			Return pDisplaystring
		End Get
		Set(ByVal Value As String)
			pDisplaystring = Value
		End Set
	End Property

	Public Overridable ReadOnly Property CanBorder() As Boolean Implements IRD_Element.CanBorder
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property GetRows() As RDRows Implements IRD_Element.GetRows
		Get
			Return Nothing
		End Get
	End Property

	Public Overridable ReadOnly Property GetColumns() As RDColumns Implements IRD_Element.GetColumns
		Get
			Return Nothing
		End Get
	End Property

	Friend pExspandState As Boolean = True

	''' <summary>
	''' The menu is rebuilt on every request, so enabled states such as paste availability reflect
	''' the clipboard at the moment the menu opens.
	''' </summary>
	Public Overridable ReadOnly Property getContextMenu() As XPMenus.PopupMenu Implements IRD_Element.getContextMenu
		Get
			CreateContextMenu()
			Return pContextMenu
		End Get
	End Property

	''' <summary>
	''' Upper bound for the element's position: the number of siblings, or 1 for an element without
	''' a parent. With Minimum it gives the range 1..Count, for example 1..4 under a parent with
	''' four children.
	''' </summary>
	Public Overridable ReadOnly Property Maximum() As Integer Implements IRD_Element.Maximum
		Get
			If Me.Parent Is Nothing Then Return 1
			Return Parent.GetChildCollection.Count
		End Get
	End Property

	Public Overridable ReadOnly Property Minimum() As Integer Implements IRD_Element.Minimum
		Get
			Return 1
		End Get
	End Property

	Public Overridable ReadOnly Property ChangePosition() As Boolean Implements IRD_Element.ChangePosition
		Get
			Return True
		End Get
	End Property

	Public Overridable ReadOnly Property CanCopy() As Boolean Implements IRD_Element.CanCopy
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property CanDelete() As Boolean Implements IRD_Element.CanDelete
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property CanPasteInto(ByVal iElement As IRD_Element) As Boolean Implements IRD_Element.CanPasteInto
		Get
			Return False
		End Get
	End Property

	Public Overridable ReadOnly Property CanInsert() As Boolean Implements IRD_Element.CanInsert
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' The base returns -1; overrides supply their own value.
	''' </summary>
	Public Overridable ReadOnly Property DataProviderId() As Integer Implements IRD_Element.DataProviderId
		Get
			Return -1
		End Get
	End Property

	''' <summary>
	''' True only for cell components. For any other type the getter ends without a Return, so
	''' Visual Basic returns the Boolean default False.
	''' </summary>
	Public Overridable ReadOnly Property DoesNotHaveCellFormat() As Boolean Implements IRD_Element.DoesNotHaveCellFormat
		Get
			If TypeOf Me Is RDCellComponent Then Return True
		End Get
	End Property

	''' <summary>
	''' Width and height in grid cells, with Left and Top clamped to at least 1. Example: Left 0,
	''' Right 3 gives 3 - 1 + 1 = 3; Left 2, Right 5 gives 4.
	''' </summary>
	Public ReadOnly Property Size() As Size
		Get
			Dim lCoord As RDCommon.GridCordinates = Me.GetCoordinates
			Dim lSize As Size = New Size( _
			  lCoord.Right - Math.Max(Me.GetCoordinates.Left, 1) + 1, _
			  Me.GetCoordinates.Bottom - Math.Max(Me.GetCoordinates.Top, 1) + 1)
			Log.Trace.Assert(lSize.Width >= 0, "No information provided")
			Log.Trace.Assert(lSize.Height >= 0, "No information provided")
			Return lSize
		End Get
	End Property

#End Region

#Region "Events"

	Public Event ElementChanged As IRD_Element.ElementChangedEventHandler Implements IRD_Element.ElementChanged

	Friend Event DeleteElement As IRD_Element.DeleteElementEventHandler

#End Region

#Region "Context Menu"

	''' <summary>
	''' Must assign and fill pContextMenu; getContextMenu calls it before returning the menu.
	''' </summary>
	Friend MustOverride Sub CreateContextMenu()

#End Region


#Region "XML"

	Public MustOverride Sub Append_XML(ByVal lVersion As RDReportCommon.RIVersion, ByVal iParentNode As System.Xml.XmlElement) Implements IRD_Element.Append_XML

#End Region


#Region "Methods"

	Public MustOverride ReadOnly Property getDetailType() As String Implements IRD_Element.getDetailType
	Public MustOverride Function Clone(Optional ByVal iWithSubObjects As Boolean = False) As IRD_Element Implements IRD_Element.Clone
	Public MustOverride Sub setCoordinates(ByVal Top As Integer, ByVal left As Integer) Implements IRD_Element.setCoordinates
	Public MustOverride ReadOnly Property CanFormat() As Boolean Implements IRD_Element.CanFormat
	Public MustOverride ReadOnly Property GetSerializedNode() As System.Xml.XmlElement Implements IRD_Element.GetSerializedNode
	Public MustOverride Sub Deserialize(ByVal iNode As System.Xml.XmlElement, ByVal iClone As Boolean, ByVal iParent As RDbElement) Implements IRD_Element.Deserialize
	Public MustOverride ReadOnly Property SectionType() As String Implements IRD_Element.SectionType
	''' <summary>
	''' Enumerating it yields DictionaryEntry pairs whose Value is the child element. ToolbarFormat
	''' tolerates Nothing; Delete_Children, DeleteContent, Maximum and MoveChild use it directly.
	''' </summary>
	Public MustOverride ReadOnly Property GetChildCollection() As IRD_Elements Implements IRD_Element.GetChildCollection
	Public MustOverride Property Format() As RDFormat Implements IRD_Element.Format
	''' <summary>
	''' GuardEventingOrGetVisibleFormat edits this format for elements whose own format was not
	''' created manually.
	''' </summary>
	Public MustOverride ReadOnly Property FormatForToolbarCommands() As RDFormat Implements IRD_Element.FormatForToolbarCommands
	Public MustOverride Property Height() As Integer Implements IRD_Element.Height
	Public MustOverride Property Width() As Integer Implements IRD_Element.Width
	Public MustOverride ReadOnly Property HasHorizontalInternalBorders() As Boolean Implements IRD_Element.HasHorizontalInternalBorders
	Public MustOverride ReadOnly Property HasVerticalInternalBorders() As Boolean Implements IRD_Element.HasVerticalInternalBorders
	Public MustOverride ReadOnly Property HasComponents() As Boolean Implements IRD_Element.HasComponents
	Public MustOverride ReadOnly Property HasMergedCells() As Boolean Implements IRD_Element.HasMergedCells
	Public MustOverride Sub ApplyOuterBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
											  ByVal lStyle As RDCellStyle.eBorderStyle, _
											  ByVal lWidth As Integer, _
											  ByVal lColor As Color, _
											  ByVal lPadding As Integer, _
											  Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
											  Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
											  Optional ByVal lUserDefinedBorderColor As Boolean = True, _
											  Optional ByVal lUserDefinedPadding As Boolean = True) Implements IRD_Element.ApplyOuterBorders
	Public MustOverride Sub ApplyInternalBorders(ByVal iBorderType As RDReportCommon.eBorderOrientation, _
												 ByVal lStyle As RDCellStyle.eBorderStyle, _
												 ByVal lWidth As Integer, _
												 ByVal lColor As Color, _
												 ByVal lPadding As Integer, _
												 Optional ByVal lUserDefinedBorderStyle As Boolean = True, _
												 Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
												 Optional ByVal lUserDefinedBorderColor As Boolean = True, _
												 Optional ByVal lUserDefinedPadding As Boolean = True) Implements IRD_Element.ApplyInternalBorders
	Public MustOverride ReadOnly Property GetTreenode() As TreeNodeAdv Implements IRD_Element.GetTreenode


	''' <summary>
	''' Gives the element a concrete own format, copied from the parent's visible format with user
	''' changes cleared. Any style still missing is then filled by reference from the parent's
	''' visible format, and that style is added to RDFormats. Without a parent only a debug failure
	''' is logged.
	''' </summary>
	Protected Sub InitializeFormatIfNotYetDone()
		If Me.OwnFormat Is Nothing OrElse _
		   Me.OwnFormat.IsEmpty Then
			'get format from parent
			If Me.Parent IsNot Nothing Then
				' The setter registers the clone. The two following calls act on that stored
				' instance because the OwnFormat getter returns pFormat itself rather than a copy.
				Me.OwnFormat = Me.Parent.VisibleFormat.Clone
				Me.OwnFormat.ClearUserChanges()
				Me.OwnFormat.OwnerElement = Nothing
			Else
				Log.Debug.Fail("Parent is nothing", "")
			End If
		End If

		If Not Me.OwnFormat.HasCellStyle OrElse _
		   Not Me.OwnFormat.HasTextStyle Then
			If Me.Parent IsNot Nothing Then
				Dim lFormat As RDFormat = Me.Parent.VisibleFormat
				If Not Me.OwnFormat.HasCellStyle Then
					RDReportCommon.RDFormats.AddFormat(lFormat.CellStyle)
					Me.OwnFormat.CellStyle = lFormat.CellStyle
				End If
				If Not Me.OwnFormat.HasTextStyle Then
					RDReportCommon.RDFormats.AddFormat(lFormat.TextStyle)
					Me.OwnFormat.TextStyle = lFormat.TextStyle
				End If
			Else
				Log.Debug.Fail("Parent is nothing", "")
			End If
		End If

	End Sub

	''' <summary>
	''' The setter goes through the overridable SetPositionInCollection so a subclass can react to
	''' repositioning; ChangeCollectionIndex relies on this path.
	''' </summary>
	Public Overridable Property PositionInCollection() As Integer Implements IRD_Element.PositionInCollection
		Get
			Return pPositionInCollection
		End Get
		Set(ByVal Value As Integer)
			Me.SetPositionInCollection(Value)
		End Set
	End Property

	Public Overridable Sub SetPositionInCollection(ByVal iPosition As Integer) Implements IRD_Element.SetPositionInCollection
		pPositionInCollection = iPosition
	End Sub

	Public Overridable Sub DeleteChild(ByVal iElement As IRD_Element)

	End Sub

	''' <summary>
	''' Removes the whole subtree depth-first. Grandchildren go first, then each child is dropped
	''' from the block's group or row-pattern registry by Guid, has its own format unregistered
	''' through the OwnFormat setter, and leaves the element registry. The collection is cleared
	''' once, after the loop, rather than item by item while it is being enumerated.
	''' </summary>
	Public Overridable Sub Delete_Children()
		Dim lCollection As IRD_Elements = Me.GetChildCollection
		Dim lBlock As RDBlock = Me.GetCorrespondingBlock
		Dim lEntry As DictionaryEntry
		Dim lElement As RDbElement
		For Each lEntry In lCollection
			lElement = CType(lEntry.Value, RDbElement)
			lElement.Delete_Children()
			If TypeOf lElement Is RDGroup Then
				lBlock.Groups.Remove(lElement.Guid)
			ElseIf TypeOf lElement Is RDRowpattern Then
				lBlock.RowPatterns.Remove(lElement.Guid)
			End If
			lElement.OwnFormat = Nothing
			RDReportCommon.Elements_Remove(lElement.Guid)
		Next
		lCollection.Clear()
	End Sub

	''' <summary>
	''' The base only logs a trace failure. CanCopy and CanPasteInto default to False, so the menu
	''' items that lead here stay disabled unless an override enables them.
	''' </summary>
	Public Overridable Sub Copy(ByVal iCutMode As Boolean) Implements IRD_Element.Copy
		Log.Trace.Fail("NI")
	End Sub

	Public Overridable Sub Paste(ByVal iElement As RDSelection, ByVal iCut As Boolean, ByVal iOnlyContents As Boolean) Implements IRD_Element.Paste
		Log.Trace.Fail("NI")
	End Sub

	''' <summary>
	''' Empties content but keeps structure. A cell drops all its children, a component does
	''' nothing, a group delegates to its rows, and every other element recurses into its children,
	''' so every cell in the subtree ends up without components.
	''' </summary>
	Public Sub DeleteContent() Implements IRD_Element.DeleteContent
		If TypeOf Me Is RDCell Then
			Me.Delete_Children()
		ElseIf TypeOf Me Is RDCellComponent Then
		ElseIf TypeOf Me Is RDGroup Then
			RDReportCommon.cRDGroup(Me).GetRows.DeleteContent()
		Else
			Dim lEntry As DictionaryEntry
			For Each lEntry In Me.GetChildCollection
				Dim lElement As IRD_Element
				lElement = CType(lEntry.Value, IRD_Element)
				lElement.DeleteContent()
			Next
		End If
	End Sub

	''' <summary>
	''' The element is removed before it is inserted, so iTo is applied to the shortened collection.
	''' Only the moved element's stored position is updated here; the siblings keep their old
	''' values.
	''' </summary>
	Public Sub MoveChild(ByVal iFrom As Integer, ByVal iTo As Integer) Implements IRD_Element.MoveChild
		Dim lCollection As IRD_Elements = Me.GetChildCollection

		Log.Trace.Assert(iFrom <> iTo, "No information provided")
		Log.Trace.Assert(iTo <= lCollection.Count, "No information provided")
		Log.Trace.Assert(iTo >= 1, "No information provided")

		Dim lElement As RDbElement
		lElement = CType(lCollection.Item(iFrom), RDbElement)
		lCollection.Remove(iFrom)
		lCollection.InsertAt(lElement, iTo)
		lElement.SetPositionInCollection(iTo)
	End Sub

	''' <summary>
	''' Writes the fields shared by all elements into iNode: Guid, Name and PositionInCollection for
	''' every element, and for non-blocks also Level, column range, parent Guid (empty when there is
	''' no parent) and Coordinates. A Format node comes last; its text and attributes hold style
	''' Guids, and serialized style nodes are appended before it as siblings.
	''' </summary>
	Protected Sub SerializeBase(ByRef iNode As System.Xml.XmlElement)
		Dim lTempNode As Xml.XmlElement

		lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Guid")
		lTempNode.InnerText = Me.pGuid
		iNode.AppendChild(lTempNode)

		lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Name")
		lTempNode.InnerText = Me.pName
		iNode.AppendChild(lTempNode)

		lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("PositionInCollection")
		' Integer values are assigned to InnerText through implicit conversion, which requires
		' Option Strict Off.
		lTempNode.InnerText = Me.pPositionInCollection
		iNode.AppendChild(lTempNode)

		If Not TypeOf Me Is RDBlock Then
			lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Level")
			lTempNode.InnerText = Me.pLevel
			iNode.AppendChild(lTempNode)

			lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("StartCol")
			lTempNode.InnerText = Me.pStartCol
			iNode.AppendChild(lTempNode)

			lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("EndCol")
			lTempNode.InnerText = Me.pEndCol
			iNode.AppendChild(lTempNode)

			lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Parent")
			If Me.pParent IsNot Nothing Then
				lTempNode.InnerText = Me.pParent.Guid
			End If
			iNode.AppendChild(lTempNode)

			lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Coordinates")
			Dim lTempNode2 As System.Xml.XmlElement
			lTempNode2 = RDReportCommon.SerializeXMLDocument.CreateElement("Top")
			lTempNode2.InnerText = Me.pCoordinates.Top
			lTempNode.AppendChild(lTempNode2)
			lTempNode2 = RDReportCommon.SerializeXMLDocument.CreateElement("Left")
			lTempNode2.InnerText = Me.pCoordinates.Left
			lTempNode.AppendChild(lTempNode2)
			lTempNode2 = RDReportCommon.SerializeXMLDocument.CreateElement("Right")
			lTempNode2.InnerText = Me.pCoordinates.Right
			lTempNode.AppendChild(lTempNode2)
			lTempNode2 = RDReportCommon.SerializeXMLDocument.CreateElement("Bottom")
			lTempNode2.InnerText = Me.pCoordinates.Bottom
			lTempNode.AppendChild(lTempNode2)
			iNode.AppendChild(lTempNode)
		End If

		' Sections, row patterns and blocks write only a reference to one of the three default
		' cell styles, falling back to the detail default, and no CellStyle node. Other
		' non-components write their own cell style Guid plus the serialized style. Components
		' write no cell style at all.
		lTempNode = RDReportCommon.SerializeXMLDocument.CreateElement("Format")
		If Me.pFormat IsNot Nothing AndAlso _
		   Me.pFormat.HasCellStyle Then 'cell format
			Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.CellStyle.Guid), _
							 "Requested Format not in the list!: " & Me.pFormat.CellStyle.Guid)

			If TypeOf Me Is RDSection Or _
			   TypeOf Me Is RDRowpattern Or _
			   TypeOf Me Is RDBlock Then
				Log.Debug.Assert(Me.pFormat.CellStyle.DefaultStyle <> String.Empty, "No information provided", "")
				'reference
				Dim lDefaultFormat As Object = RDReportCommon.RDFormats(Me.pFormat.CellStyle.DefaultStyle)
				If lDefaultFormat IsNot Nothing AndAlso _
				  TypeOf lDefaultFormat Is RDCellStyle Then
					Dim lDefaultStyle As RDCellStyle = _
							RDReportCommon.cRDCellStyle(lDefaultFormat)
					If Me.pFormat.CellStyle.DefaultStyle = RDReportCommon.DefaultDetailCellStyle.Guid OrElse _
					   Me.pFormat.CellStyle.DefaultStyle = RDReportCommon.DefaultHeadCellStyle.Guid OrElse _
					   Me.pFormat.CellStyle.DefaultStyle = RDReportCommon.DefaultFootCellStyle.Guid Then
						lTempNode.InnerText = Me.pFormat.CellStyle.DefaultStyle
					Else
						Log.Debug.Fail("This report has probalby wrong styles -> only internal posible. Default GUIDs does not exist.")
						lTempNode.InnerText = RDReportCommon.DefaultDetailCellStyle.Guid
					End If
				Else
					Log.Debug.Fail("default is nothing? : " & Me.pFormat.CellStyle.DefaultStyle)
					lTempNode.InnerText = RDReportCommon.DefaultDetailCellStyle.Guid
				End If
			ElseIf Not TypeOf Me Is RDCellComponent Then
				'INTERNAL
				lTempNode.InnerText = Me.pFormat.CellStyle.Guid
				Dim newNode As System.Xml.XmlNode
				newNode = Me.pFormat.CellStyle.Serialize
				iNode.AppendChild(newNode)
			End If
		End If

		If Me.pFormat IsNot Nothing AndAlso _
			Me.pFormat.HasTextStyle Then 'text format
			Log.Trace.Assert(RDReportCommon.RDFormats.ContainsKey(Me.pFormat.TextStyle.Guid), _
			 "Requested Format not in the list!: " & Me.pFormat.TextStyle.Guid)

			' Components store their text style Guid as the Format text. In merged mode, other
			' elements store it in a TextStyle attribute so that the Format text can keep the cell
			' style Guid. In both cases the text style itself is serialized alongside.
			If TypeOf Me Is RDCellComponent Then
				'INTERNAL
				lTempNode.InnerText = Me.pFormat.TextStyle.Guid
			ElseIf RDReportCommon.UseMergedFormating Then
				'MERGED
				Dim newAttr As Xml.XmlAttribute
				newAttr = RDReportCommon.CreateXmlAttribute("TextStyle", "")
				newAttr.Value = Me.pFormat.TextStyle.Guid
				lTempNode.Attributes.Append(newAttr)
			End If

			If TypeOf Me Is RDCellComponent Then
				'INTERNAL
				Dim newNode As System.Xml.XmlNode
				newNode = Me.pFormat.TextStyle.Serialize()
				iNode.AppendChild(newNode)
			ElseIf RDReportCommon.UseMergedFormating Then
				'MERGED
				Dim newNode As System.Xml.XmlNode
				newNode = Me.pFormat.TextStyle.Serialize()
				iNode.AppendChild(newNode)
			End If
		End If

		iNode.AppendChild(lTempNode)
	End Sub
	''' <summary>
	''' Callers using IRD_Element.Serialize reach the shared part only; subclasses call
	''' SerializeBase from their own serialization.
	''' </summary>
	Private Sub Serialize(ByRef iNode As Xml.XmlElement) Implements IRD_Element.Serialize
		Me.SerializeBase(iNode)
	End Sub


	''' <summary>
	''' Reads the fields written by SerializeBase. The element is re-keyed in the registry: its
	''' constructor id is removed, then the stored id, or a new one when iClone is set, is added.
	''' When cloning, the parent is not restored and every style read is cloned. The Format node's
	''' text or attribute is rewritten in place with the clone's Guid, so iNode is changed by this
	''' call.
	''' </summary>
	Protected Sub DeserializeBase(ByRef iNode As System.Xml.XmlElement, ByVal iClone As Boolean)
		Dim lChildNode1, lChildNode2, lChildNode, lTempNode As System.Xml.XmlNode

		Try
			RDReportCommon.Elements_Remove(Me.pGuid)
		Catch ex As Exception
			Log.Debug.Exception(ex)
		End Try

		If Not iClone Then
			Me.pGuid = iNode.SelectSingleNode("Guid").InnerText
		Else
			Me.pGuid = BExGUID.GetGuid25
		End If
		Try
			RDReportCommon.Elements_Add(Me.pGuid, Me)
		Catch ex As Exception
			Log.Debug.Exception(ex)
		End Try

		Me.pName = iNode.SelectSingleNode("Name").InnerText
		' String-to-Integer conversion is implicit; non-numeric text raises InvalidCastException.
		Me.pPositionInCollection = iNode.SelectSingleNode("PositionInCollection").InnerText

		If Not TypeOf Me Is RDBlock Then

			' The parent is looked up by Guid in the element registry, so a parent must be
			' deserialized before its children. A missing parent is allowed silently only for
			' header or footer row patterns.
			If Not iClone AndAlso _
			   iNode.SelectSingleNode("Parent").InnerText <> String.Empty Then
				Me.pParent = RDReportCommon.Elements(iNode.SelectSingleNode("Parent").InnerText)
				If Me.pParent Is Nothing Then
					If TypeOf Me Is RDRowpattern Then
						If Not RDReportCommon.cRDRowPattern(Me).isHeaderOrFooter Then
							Log.Debug.Fail("my parent is not in the element list!. Per definition it is not allowed!")
						End If
					Else
						Log.Debug.Fail("my parent is not in the element list!. Per definition it is not allowed!")
					End If
				End If
			End If
			Me.pLevel = iNode.SelectSingleNode("Level").InnerText
			Me.pStartCol = iNode.SelectSingleNode("StartCol").InnerText
			Me.pEndCol = iNode.SelectSingleNode("EndCol").InnerText
			lChildNode = iNode.SelectSingleNode("Coordinates")
			pCoordinates = New RDCommon.GridCordinates
			Me.pCoordinates.Top = lChildNode.SelectSingleNode("Top").InnerText
			Me.pCoordinates.Left = lChildNode.SelectSingleNode("Left").InnerText
			Me.pCoordinates.Right = lChildNode.SelectSingleNode("Right").InnerText
			Me.pCoordinates.Bottom = lChildNode.SelectSingleNode("Bottom").InnerText

			RDGridRepository.addItem(Me, Me.pCoordinates)
		End If

		' lChildNode1 is the Format node. A serialized CellStyle is rebuilt and registered, and
		' its Guid is written into Format when cloning or when Format was empty. Components ignore
		' any CellStyle node.
		lChildNode1 = iNode.SelectSingleNode("Format") 'fomatGuid or internal: containingStylesGuid
		lChildNode = iNode.SelectSingleNode("CellStyle")
		If lChildNode IsNot Nothing AndAlso _
		   Not TypeOf Me Is RDCellComponent Then
			Dim lCellStyle As New RDCellStyle(False, RDbFormat.eStyleContext.Custom, "")
			lCellStyle.Deserialize(CType(lChildNode, System.Xml.XmlElement))

			If iClone Then
				'When a style is only used temporary. do a clone and work with the clone
				lCellStyle = lCellStyle.Clone(False)
				lChildNode1.InnerText = lCellStyle.Guid
			End If

			RDReportCommon.RDFormats.AddFormat(lCellStyle)

			If lChildNode1.InnerText = String.Empty Then
				lChildNode1.InnerText = lCellStyle.Guid
			End If
		End If

		' A TextStyle node is read for components, mirroring the cell style above, and in merged
		' mode, where the clone's Guid goes into the Format node's TextStyle attribute. In any
		' other case the node is ignored.
		lChildNode2 = iNode.SelectSingleNode("TextStyle")
		If lChildNode2 IsNot Nothing Then
			If TypeOf Me Is RDCellComponent Then
				Dim lTextStyle As New RDTextStyle(False, RDbFormat.eStyleContext.Head, "")
				lTextStyle.Deserialize(CType(lChildNode2, System.Xml.XmlElement))

				If iClone Then
					'When a style is only used temporary. do a clone and work with the clone
					lTextStyle = lTextStyle.Clone
					lChildNode1.InnerText = lTextStyle.Guid
				End If

				RDReportCommon.RDFormats.AddFormat(lTextStyle)

				If lChildNode1.InnerText = String.Empty Then
					lChildNode1.InnerText = lTextStyle.Guid
				End If
			ElseIf RDReportCommon.UseMergedFormating Then
				Dim lTextStyle As New RDTextStyle(False, RDbFormat.eStyleContext.Head, "")
				lTextStyle.Deserialize(CType(lChildNode2, System.Xml.XmlElement))

				If iClone Then
					'When a style is only used temporary. do a clone and work with the clone
					lTextStyle = lTextStyle.Clone
					Dim lTextStyleAttr As Xml.XmlNode = lChildNode1.Attributes.GetNamedItem("TextStyle")
					If lTextStyleAttr IsNot Nothing Then
						lTextStyleAttr.Value = lTextStyle.Guid
					End If
				End If

				RDReportCommon.RDFormats.AddFormat(lTextStyle)
			End If
		End If
		' Builds pFormat from the Guids in the Format node, assigning the field directly, so the
		' OwnFormat setter's unregister and register steps do not run. A style that resolves to a
		' shared default format is cloned, registered and written back into the node, so the
		' element never edits a default in place.
		If iNode.SelectSingleNode("Format") IsNot Nothing Then
			'the format node instead of the cellformat string; used by the combination of formats
			If TypeOf Me Is RDCellComponent Then
				If iNode.SelectSingleNode("Format").Attributes.GetNamedItem("CellStyle") IsNot Nothing Then
					Me.pFormat = New RDFormat(iNode.SelectSingleNode("Format").Attributes.GetNamedItem("CellStyle").Value, _
											  iNode.SelectSingleNode("Format").InnerText)
				Else
					If iNode.SelectSingleNode("Format").InnerText <> String.Empty Then
						Dim ltextstyle As RDTextStyle
						ltextstyle = RDReportCommon.cRDTextStyle(RDReportCommon.RDFormats(iNode.SelectSingleNode("Format").InnerText))
						If ltextstyle IsNot Nothing Then
							If ltextstyle.isDefaultFormat Then
								'When a style is only used temporary. do a clone and work with the clone
								ltextstyle = ltextstyle.Clone
								RDReportCommon.RDFormats.AddFormat(ltextstyle)
								iNode.SelectSingleNode("Format").InnerText = ltextstyle.Guid
							End If
						Else
							Log.Debug.Fail("format not in list")
						End If
					End If
					Me.pFormat = New RDFormat(Nothing, iNode.SelectSingleNode("Format").InnerText)
				End If

			Else

				If iNode.SelectSingleNode("Format").Attributes.GetNamedItem("TextStyle") IsNot Nothing Then
					Me.pFormat = New RDFormat(iNode.SelectSingleNode("Format").InnerText, _
											  iNode.SelectSingleNode("Format").Attributes.GetNamedItem("TextStyle").Value)
				Else
					If iNode.SelectSingleNode("Format").InnerText <> String.Empty Then
						Dim lcellstyle As RDCellStyle
						lcellstyle = RDReportCommon.cRDCellStyle(RDReportCommon.RDFormats(iNode.SelectSingleNode("Format").InnerText))
						If lcellstyle IsNot Nothing Then
							If lcellstyle.isDefaultFormat Then
								'When a style is only used temporary. do a clone and work with the clone
								lcellstyle = lcellstyle.Clone(False)
								RDReportCommon.RDFormats.AddFormat(lcellstyle)
								iNode.SelectSingleNode("Format").InnerText = lcellstyle.Guid
							End If
						Else
							Log.Debug.Fail("format not in list")
						End If
					End If
					Me.pFormat = New RDFormat(iNode.SelectSingleNode("Format").InnerText, Nothing)
				End If

			End If

		ElseIf iNode.SelectSingleNode("CellFormat") IsNot Nothing And iNode.SelectSingleNode("TextFormat") IsNot Nothing Then
			Log.Debug.Fail("Invalid XML")
		Else
			Log.Debug.Fail("Format could not be read")
		End If

	End Sub

	''' <summary>
	''' Builds a Properties submenu holding a Position submenu with one numbered item per slot and
	''' the current slot checked. The slot count comes from the report's blocks for a block, the
	''' block's columns for a column, and the siblings otherwise. If building fails, for example
	''' when there is no parent, the exception is logged and Properties is returned without
	''' Position.
	''' </summary>
	Protected Function GetElementPropertiesItem() As XPMenus.ParentBarItem

		Dim lElementPropertiesItem As New XPMenus.ParentBarItem
		lElementPropertiesItem.Text = RDCommon.GetTextFromBW("283", "Properties", "", "", "", "")

		Dim lBarItem As XPMenus.BarItem

		Try
			Dim lElementPositionParentItem As New XPMenus.ParentBarItem
			lElementPositionParentItem.Text = RDCommon.GetTextFromBW("402", "Position", "", "", "", "")

			lBarItem = Nothing

			If TypeOf Me Is RDBlock Then
				For i As Integer = 1 To RDReportCommon.Report.Blocks.Count
					lBarItem = New XPMenus.BarItem(CStr(i))
					AddHandler lBarItem.Click, AddressOf ContextMenuChangeCollectionIndex

					If i = Me.PositionInCollection Then
						lBarItem.Checked = True
					End If
					lElementPositionParentItem.Items.Add(lBarItem)
				Next
			ElseIf TypeOf Me Is RDColumn Then
				For i As Integer = 1 To Me.GetCorrespondingBlock.GetColumns.Count
					lBarItem = New XPMenus.BarItem(CStr(i))
					AddHandler lBarItem.Click, AddressOf ContextMenuChangeCollectionIndex

					If i = Me.PositionInCollection Then
						lBarItem.Checked = True
					End If
					lElementPositionParentItem.Items.Add(lBarItem)
				Next
			Else
				For i As Integer = 1 To Me.Parent.GetChildCollection.Count
					lBarItem = New XPMenus.BarItem(CStr(i))
					AddHandler lBarItem.Click, AddressOf ContextMenuChangeCollectionIndex

					If i = Me.PositionInCollection Then
						lBarItem.Checked = True
					End If
					lElementPositionParentItem.Items.Add(lBarItem)
				Next
			End If

			lElementPropertiesItem.Items.Add(lElementPositionParentItem)
		Catch ex As Exception
			Log.Trace.Exception(ex, Nothing)
		End Try

		Return lElementPropertiesItem
	End Function

	''' <summary>
	''' Appends Cut, Copy, Paste and Paste Contents, then a separator, to pContextMenu, which must
	''' already exist. Cut and Copy follow CanCopy; both paste items follow CanPasteInto for the
	''' stored clipboard selection.
	''' </summary>
	Protected Sub AddCopyPasteMenu()
		Dim lElementCanBeCopied As Boolean = Me.CanCopy
		Dim lElementCanBePastedInto As Boolean = Me.CanPasteInto(RDClipBoard.StoredSelection)

		Dim lContextMenuCut As New XPMenus.BarItem
		lContextMenuCut.Text = RDCommon.GetTextFromBW("223", "Cut", "", "", "", "")
		lContextMenuCut.ImageList = RDCommon.GlobalImageList
		lContextMenuCut.ImageIndex = 117
		lContextMenuCut.Enabled = lElementCanBeCopied
		AddHandler lContextMenuCut.Click, AddressOf ContextMenuCut
		pContextMenu.ParentBarItem.Items.Add(lContextMenuCut)

		Dim lContextMenuCopy As New XPMenus.BarItem
		lContextMenuCopy.Text = RDCommon.GetTextFromBW("224", "Copy", "", "", "", "")
		lContextMenuCopy.ImageList = RDCommon.GlobalImageList
		lContextMenuCopy.ImageIndex = 116
		lContextMenuCopy.Enabled = lElementCanBeCopied
		AddHandler lContextMenuCopy.Click, AddressOf ContextMenuCopy
		pContextMenu.ParentBarItem.Items.Add(lContextMenuCopy)

		Dim lContextMenuPasteAll As New XPMenus.BarItem
		lContextMenuPasteAll.Text = RDCommon.GetTextFromBW("225", "Paste", "", "", "", "")
		lContextMenuPasteAll.ImageList = RDCommon.GlobalImageList
		lContextMenuPasteAll.ImageIndex = 122
		lContextMenuPasteAll.Enabled = lElementCanBePastedInto
		AddHandler lContextMenuPasteAll.Click, AddressOf ContextMenuPasteAll
		pContextMenu.ParentBarItem.Items.Add(lContextMenuPasteAll)

		Dim lContextMenuPasteContent As New XPMenus.BarItem
		lContextMenuPasteContent.Text = RDCommon.GetTextFromBW("227", "Paste Contents", "", "", "", "")
		lContextMenuPasteContent.Enabled = lElementCanBePastedInto
		AddHandler lContextMenuPasteContent.Click, AddressOf ContextMenuPasteContents
		pContextMenu.ParentBarItem.Items.Add(lContextMenuPasteContent)

		pContextMenu.ParentBarItem.Items.Add(New XPMenus.BarItem("-"))

	End Sub

	''' <summary>
	''' The item text is the number written by GetElementPropertiesItem, so parsing it yields the
	''' target position.
	''' </summary>
	Private Sub ContextMenuChangeCollectionIndex(ByVal sender As Object, ByVal e As EventArgs)
		Dim lBarItem As XPMenus.BarItem = CType(sender, XPMenus.BarItem)
		Dim lNextIndex As Integer = Integer.Parse(lBarItem.Text)
		Me.ChangeCollectionIndex(lNextIndex)
	End Sub

	''' <summary>
	''' Moves the element to lNextIndex unless either the current slot or the target slot holds
	''' merged cells. For a column, each of its cells checks its row's children at both indexes;
	''' blocks skip the check. Returns True only when the position changed. Example: moving a column
	''' from 2 to 4 is refused if any row has merged cells at child 2 or child 4.
	''' </summary>
	Public Function ChangeCollectionIndex(lNextIndex As Integer, Optional ByVal iFromPropertiesGrid As Boolean = False) As Boolean
		Dim lCurrentIndex As Integer = Me.PositionInCollection
		If lCurrentIndex <> lNextIndex Then

			'check if one of the affected elements for movement have merged cells...
			Dim lElementsHaveMergedCells As Boolean = False
			If TypeOf Me Is RDColumn Then
				For Each lCell As RDCell In RDReportCommon.cRDColumn(Me).getCells.Values
					If CType(lCell.Parent.GetChildCollection.Item(lCurrentIndex), RDbElement).HasMergedCells _
							OrElse CType(lCell.Parent.GetChildCollection.Item(lNextIndex), RDbElement).HasMergedCells Then
						lElementsHaveMergedCells = True
						Exit For
					End If
				Next
			ElseIf TypeOf Me Is RDBlock Then
				'For Now we ignore blocks, and always allow movement...
			Else
				'Rows / RowPatterns / Groups
				If CType(Me.Parent.GetChildCollection.Item(lCurrentIndex), RDbElement).HasMergedCells _
						OrElse CType(Me.Parent.GetChildCollection.Item(lNextIndex), RDbElement).HasMergedCells Then
					lElementsHaveMergedCells = True
				End If
			End If

			'Something is found...
			If lElementsHaveMergedCells Then
				Dim lInfoText As String = RDCommon.GetTextFromBW("767", "Requested action cannot be executed.", "", "", "", "")
				lInfoText &= vbCrLf & RDCommon.GetTextFromBW("768", "Affected area contains merged cells.", "", "", "", "")
				Message.Info(RDCommon.GetTextFromBW("769", "Change Position", "", "", "", ""), lInfoText)
				Return False
			End If

			' Blocks redraw the report properties and grid with no element; other elements redraw
			' the grid for their block. Requests coming from the properties grid also redraw that
			' grid.
			Me.PositionInCollection = lNextIndex
			If TypeOf Me Is RDBlock Then
				If iFromPropertiesGrid Then
					RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ListReportProperties Or _
													 RDCommon.RedrawMode.PropertiesGrid Or _
													 RDCommon.RedrawMode.Grid, Nothing, Nothing)
				Else
					RDReportCommon.OnElementChanged(RDCommon.RedrawMode.ListReportProperties Or _
													 RDCommon.RedrawMode.Grid, Nothing, Nothing)
				End If
			Else
				If iFromPropertiesGrid Then
					RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or _
													RDCommon.RedrawMode.PropertiesGrid, Me.GetCorrespondingBlock, Nothing)
				Else
					RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid, Me.GetCorrespondingBlock, Nothing)
				End If
			End If
			Return True 'change was successful
		End If
		Return False 'no change happened...
	End Function


	''' <summary>
	''' After confirmation, events are suppressed during the deletion and the previous suppression
	''' value is restored rather than reset to False, so an outer suppression stays in force; a
	''' single redraw follows.
	''' </summary>
	Public Sub ContextMenuDeleteContent_Event(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim lSelection As MsgBoxResult = MsgBoxResult.No
		lSelection = Message.QuestionYesNo(RDCommon.GetMessageFromBW("456", "Delete Content"), _
										   RDCommon.GetMessageFromBW("457", "Do you want to remove all Fields from selected area?"))

		If lSelection = MsgBoxResult.Yes Then
			Dim lSuppressEvents As Boolean = RDCommon.SuppressEvents
			RDCommon.SuppressEvents = True
			Me.DeleteContent()
			RDCommon.SuppressEvents = lSuppressEvents

			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.TreeView Or _
											RDCommon.RedrawMode.Grid Or _
											RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	''' <summary>
	''' Clipboard failures are logged instead of being propagated out of the menu click.
	''' </summary>
	Private Sub ContextMenuCut(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Me.Copy(True)
		Catch ex As Exception
			Log.Trace.Exception(ex, "Cut Failed")
		End Try
	End Sub

	Private Sub ContextMenuCopy(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Me.Copy(False)
		Catch ex As Exception
			Log.Trace.Exception(ex, "Copy Failed")
		End Try
	End Sub

	Private Sub ContextMenuPasteAll(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Me.Paste(RDClipBoard.StoredSelection, RDClipBoard.IsCutMode, False)
		Catch ex As Exception
			Log.Trace.Exception(ex, "Paste Failed")
		End Try
	End Sub

	Private Sub ContextMenuPasteContents(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			Me.Paste(RDClipBoard.StoredSelection, RDClipBoard.IsCutMode, True)
		Catch ex As Exception
			Log.Trace.Exception(ex, "Paste Contents Failed")
		End Try
	End Sub

	''' <summary>
	''' Subscribes this element's handlers to the change events of the format's cell and text
	''' styles. AddHandler does not check for an existing subscription, so attaching twice to the
	''' same style object makes a handler run twice, and RemoveHandler removes one subscription per
	''' call.
	''' </summary>
	Friend Sub AddEventsToFormat(ByVal iFormat As RDFormat)
		If iFormat Is Nothing Then Exit Sub
		Me.AddEventsToCellStyle(iFormat)
		Me.AddEventsToTextStyle(iFormat)
	End Sub

	Public Sub AddEventsToCellStyle(ByVal iFormat As RDFormat)
		If iFormat.HasCellStyle Then
			AddHandler iFormat.CellStyle.CellStyle_SetBackgroundColor, AddressOf Me.Format_SetBackgroundColor
			AddHandler iFormat.CellStyle.CellStyle_SetHorizontalAlignment, AddressOf Me.Format_SetHorizontalAlignment
			AddHandler iFormat.CellStyle.CellStyle_SetVerticalAlignment, AddressOf Me.Format_SetVerticalAlignment
			AddHandler iFormat.CellStyle.CellStyle_SetWrappingCell, AddressOf Me.Format_SetWrappingCell
			AddHandler iFormat.CellStyle.CellStyle_SetBorder, AddressOf Me.Format_SetBorder
		End If
	End Sub

	Public Sub AddEventsToTextStyle(ByVal iFormat As RDFormat)
		If iFormat.HasTextStyle Then
			AddHandler iFormat.TextStyle.TextStyle_SetTextColor, AddressOf Me.Format_SetTextColor
			AddHandler iFormat.TextStyle.TextStyle_SetTextBackgroundColor, AddressOf Me.Format_SetTextBackgroundColor
			AddHandler iFormat.TextStyle.TextStyle_SetTextBoldProperty, AddressOf Me.Format_SetTextBoldProperty
			AddHandler iFormat.TextStyle.TextStyle_SetTextItalicProperty, AddressOf Me.Format_SetTextItalicProperty
			AddHandler iFormat.TextStyle.TextStyle_SetTextSize, AddressOf Me.Format_SetTextSize
			AddHandler iFormat.TextStyle.TextStyle_SetWrappingText, AddressOf Me.Format_SetWrappingText
		End If
	End Sub

	''' <summary>
	''' Safe to call with Nothing, which the OwnFormat setter does when the element had no stored
	''' format.
	''' </summary>
	Friend Sub RemoveEventsFromFormat(ByVal iFormat As RDFormat)
		If iFormat Is Nothing Then Exit Sub

		If iFormat.HasCellStyle Then
			RemoveHandler iFormat.CellStyle.CellStyle_SetBackgroundColor, AddressOf Me.Format_SetBackgroundColor
			RemoveHandler iFormat.CellStyle.CellStyle_SetHorizontalAlignment, AddressOf Me.Format_SetHorizontalAlignment
			RemoveHandler iFormat.CellStyle.CellStyle_SetVerticalAlignment, AddressOf Me.Format_SetVerticalAlignment
			RemoveHandler iFormat.CellStyle.CellStyle_SetWrappingCell, AddressOf Me.Format_SetWrappingCell
			RemoveHandler iFormat.CellStyle.CellStyle_SetBorder, AddressOf Me.Format_SetBorder
		End If

		If iFormat.HasTextStyle Then
			RemoveHandler iFormat.TextStyle.TextStyle_SetTextColor, AddressOf Me.Format_SetTextColor
			RemoveHandler iFormat.TextStyle.TextStyle_SetTextBackgroundColor, AddressOf Me.Format_SetTextBackgroundColor
			RemoveHandler iFormat.TextStyle.TextStyle_SetTextBoldProperty, AddressOf Me.Format_SetTextBoldProperty
			RemoveHandler iFormat.TextStyle.TextStyle_SetTextItalicProperty, AddressOf Me.Format_SetTextItalicProperty
			RemoveHandler iFormat.TextStyle.TextStyle_SetTextSize, AddressOf Me.Format_SetTextSize
			RemoveHandler iFormat.TextStyle.TextStyle_SetWrappingText, AddressOf Me.Format_SetWrappingText
		End If
	End Sub

	''' <summary>
	''' Each handler follows the same pattern: the guard supplies the format to edit, the change is
	''' applied, and the grid and toolbar are redrawn. When the format's owner was created manually
	''' no element is passed to the redraw; otherwise this element is passed. A cancelled colour
	''' dialog requests RedrawMode.None.
	''' </summary>
	Private Sub Format_SetBackgroundColor(ByVal lGuid As String,
										  ByVal iElement As IRD_Element)
		Dim lElementCell As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "cell")
		If lElementCell Is Nothing Then Exit Sub

		Dim lColor As Color = lElementCell.BackgroundColor
		If RDCommon.StartColorDialogCellBackground(lColor) Then
			lElementCell.BackgroundColor = lColor
			If lElementCell.OwnerElementCreatedManually Then
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
			Else
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
			End If
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetHorizontalAlignment(ByVal lGuid As String,
											  ByVal iElement As IRD_Element,
											  ByVal lAlignment As RDCellStyle.eHAlignVal)
		Dim lElementCell As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "cell")
		If lElementCell Is Nothing Then Exit Sub

		lElementCell.HorizontalAlign = lAlignment
		If lElementCell.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetVerticalAlignment(ByVal lGuid As String,
											ByVal iElement As IRD_Element,
											ByVal lAlignment As RDCellStyle.eVAlignVal)
		Dim lElementCell As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "cell")
		If lElementCell Is Nothing Then Exit Sub

		lElementCell.VerticalAlign = lAlignment
		If lElementCell.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetWrappingCell(ByVal lGuid As String,
									   ByVal iElement As IRD_Element)
		Dim lElementCell As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "cell")
		If lElementCell Is Nothing Then Exit Sub

		' The cell wrapping flag is toggled rather than set from the event.
		If lElementCell.CellWrapping Then
			lElementCell.CellWrapping = False
		Else
			lElementCell.CellWrapping = True
		End If
		If lElementCell.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	''' <summary>
	''' Applies outer borders to this element with width 1, black colour and padding 0, flagging
	''' only the border style as user-defined. For a manually created owner only a debug message is
	''' logged and no redraw is requested.
	''' </summary>
	Private Sub Format_SetBorder(ByVal iOrientation As RDReportCommon.eBorderOrientation,
								ByVal iStyle As RDCellStyle.eBorderStyle,
								ByVal iGuid As String, ByVal iElement As IRD_Element)
		Try
			Dim lElementCell As RDFormat = Me.GuardEventingOrGetVisibleFormat(iGuid, iElement, "cell")
			If lElementCell Is Nothing Then Exit Sub

			Me.ApplyOuterBorders(iOrientation, iStyle, 1, Color.Black, 0, True, False, False, False)
			If lElementCell.OwnerElementCreatedManually Then
				Log.Debug.Fail("NI")
			Else
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
			End If
		Catch ex As Exception
			Log.Trace.Exception(ex, Nothing)
		End Try
	End Sub

	'-------------------------------------------------------------------------------------------------------
	'-------------------------------------------------------------------------------------------------------
	Private Sub Format_SetTextColor(ByVal lGuid As String,
									 ByVal iElement As IRD_Element)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		Dim lColor As Color = lElementText.TextColor
		If RDCommon.StartColorDialogTextColor(lColor) Then
			lElementText.TextColor = lColor
			If lElementText.OwnerElementCreatedManually Then
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
			Else
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
			End If
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetTextBackgroundColor(ByVal lGuid As String,
											   ByVal iElement As IRD_Element)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		Dim lColor As Color = lElementText.TextBackgroundColor
		If RDCommon.StartColorDialogTextBackgroundColor(lColor) Then
			lElementText.TextBackgroundColor = lColor
			If lElementText.OwnerElementCreatedManually Then
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
			Else
				RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
			End If
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.None, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetTextBoldProperty(ByVal lGuid As String,
										   ByVal iElement As IRD_Element)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		' Bold and italic toggle between their value and Normal; CheckIfAllowedAndInform then runs
		' on the changed format.
		If lElementText.FontWeight = RDTextStyle.eFontWeight.Bold Then
			lElementText.FontWeight = RDTextStyle.eFontWeight.Normal
		Else
			lElementText.FontWeight = RDTextStyle.eFontWeight.Bold
		End If
		lElementText.CheckIfAllowedAndInform()
		If lElementText.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetTextItalicProperty(ByVal lGuid As String,
											   ByVal iElement As IRD_Element)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		If lElementText.FontStyle = RDTextStyle.eFontStyle.Italic Then
			lElementText.FontStyle = RDTextStyle.eFontStyle.Normal
		Else
			lElementText.FontStyle = RDTextStyle.eFontStyle.Italic
		End If
		lElementText.CheckIfAllowedAndInform()
		If lElementText.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetTextSize(ByVal iGuid As String,
									 ByVal iElement As IRD_Element,
									 ByVal iSize As Short)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(iGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		lElementText.FontSize = iSize
		If lElementText.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	Private Sub Format_SetWrappingText(ByVal lGuid As String,
									   ByVal iElement As IRD_Element)
		Dim lElementText As RDFormat = Me.GuardEventingOrGetVisibleFormat(lGuid, iElement, "text")
		If lElementText Is Nothing Then Exit Sub

		If lElementText.TextWrapping Then
			lElementText.TextWrapping = False
		Else
			lElementText.TextWrapping = True
		End If
		If lElementText.OwnerElementCreatedManually Then
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Nothing, Nothing)
		Else
			RDReportCommon.OnElementChanged(RDCommon.RedrawMode.Grid Or RDCommon.RedrawMode.Toolbar, Me, Nothing)
		End If
	End Sub

	''' <summary>
	''' Decides which format a toolbar event may edit. An event whose Guid belongs to a registered
	''' format is rejected unless this element's own format was created manually, since formats used
	''' for eventing are expected to be unlisted clones. For a manual owner the raising element's
	''' own format is edited; otherwise its FormatForToolbarCommands. The requested style kind must
	''' exist. An unknown kind is only logged and the format is still returned, and any exception
	''' yields Nothing so the handler exits.
	''' </summary>
	Private Function GuardEventingOrGetVisibleFormat(ByVal lGuid As String, _
													 ByVal iElement As IRD_Element, _
													 ByVal lStyleType As String) As RDFormat
		Try
			Dim lGuardActive As Boolean = False

			If RDReportCommon.RDFormats.ContainsKey(lGuid) Then
				If Me.OwnFormat IsNot Nothing AndAlso _
				   Me.OwnFormat.OwnerElementCreatedManually Then
					'format is OK
				Else
					'format should not be in the list!
					Log.Debug.Fail("format is in the list but should not be! all formats for eventing are cloned!")
					Return Nothing
				End If
			End If

			If iElement Is Nothing Then
				Log.Debug.Fail("not allowed! Check who is calling!")
				Return Nothing
			End If

			Dim VisibleFormat As RDFormat = Nothing
			If Me.OwnFormat IsNot Nothing AndAlso _
			   Me.OwnFormat.OwnerElementCreatedManually Then
				VisibleFormat = iElement.OwnFormat
			Else
				VisibleFormat = iElement.FormatForToolbarCommands
			End If

			'check the element
			If VisibleFormat Is Nothing Then
				Log.Debug.Fail("not allowed! Check who is calling!")
				Return Nothing
			Else
				Select Case lStyleType
					Case "cell"
						If Not VisibleFormat.HasCellStyle Then
							Log.Debug.Fail("This format is not correct. Parent elements are not clear specified")
							Return Nothing
						End If
					Case "text"
						If Not VisibleFormat.HasTextStyle Then
							Log.Debug.Fail("This format is not correct. Parent elements are not clear specified")
							Return Nothing
						End If
					Case Else
						Log.Debug.Fail("What do you want?")
				End Select
			End If

			Return VisibleFormat
		Catch ex As Exception
			Log.Trace.Exception(ex, Nothing)
			Return Nothing
		End Try


	End Function

#End Region

End Class
