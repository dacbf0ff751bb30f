' Combines an optional cell style and an optional text style into one format object for report
' elements and the format dialog, and fans edits out to related styles and elements. Every part
' assigned through CellStyle or TextStyle records its guid in a per-part Hashtable, and the
' elements that use the format are tracked by guid in a third table. The dialog-facing properties
' write a value to the own part first. They then write it to the registry entries in
' RDReportCommon.RDFormats for the recorded guids, and last to the Format of each RDbElement found
' in RDReportCommon.Elements. Owner handling, theme switching and context menu building delegate
' to whichever parts are present, checking HasCellStyle or HasTextStyle first.
Imports com.sap.bi.et.common.appl

#Region "Format object"
''' <summary>
''' Reads on a dialog property return the value of the owning part, and writes cascade as described
''' above. A format with neither part is valid. IsEmpty reports it, Text and Description return an
''' empty string, and the dialog getters log and then return their type's default.
''' </summary>
Public Class RDFormat
    Inherits RDbFormat
    ' attributes
    Private mCellStyle As RDCellStyle
    ''' <summary>
    ''' Either part may be Nothing. Every member that dereferences a part checks HasCellStyle or
    ''' HasTextStyle first, except CheckIfAllowedAndInform, which uses TextStyle directly and so
    ''' needs a text style to be present.
    ''' </summary>
    Private mTextStyle As RDTextStyle
    ''' <summary>
    ''' Set by callers through isCellStyleFromCell; the constructors and Clone leave it False.
    ''' </summary>
    Private pCellStyleFromCell As Boolean = False
    Private pTextStyleFromComponent As Boolean = False
    ''' <summary>
    ''' Exposed through IsTemporary; a new instance, including one made by Clone, starts with False.
    ''' </summary>
    Private mIsTemporary As Boolean = False
    ''' <summary>
    ''' When True, the text-style setters (TextColor, TextBackgroundColor, FontStyle, FontWeight,
    ''' TextWrapping, FontFamily, FontSize) skip linked elements that are RDCell, so only non-cell
    ''' elements get the text change. The cell-style setters ignore this flag.
    ''' </summary>
    Private mCellFormatIsArtificiallyAttached As Boolean = False

    ' guid sublists
    Private mCellGuids As New Hashtable   ' add only unique guids to the list.
    ''' <summary>
    ''' Keys are 1, 2, 3 and so on, assigned as Count + 1 at insertion, and the values are the guid
    ''' strings. Uniqueness is checked on the values, so adding a guid that is already there changes
    ''' nothing. The keys stay a dense 1..n only while entries arrive through AddCellGuid or
    ''' AddTextGuid.
    ''' </summary>
    Private mTextGuids As New Hashtable   ' add only unique guids to the list.
    ''' <summary>
    ''' Uses the same key scheme as the style tables, filled by AddElementGuid or replaced wholesale
    ''' through ElementGuids. Every dialog setter, DefineBorder, SetBorder and SwitchTheme walk it
    ''' to forward a change to each listed element's Format.
    ''' </summary>
    Private mElementGuids As New Hashtable   ' list of elemnets using this format


    ' contextual menu
    Private pContextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = Nothing

    ' indicates if a formatting house must be created when Deserialisation
    Private mOwnerElementCreatedManually As Boolean = False


    ' can edit in RD style editor TextStyle
    '  This entry indicates that the TextStyle cannot be edited in RD
    '  In this case the UI functionality must be disabled
    '  E.g. for element Text case
    Private mCanEditTextStyle As Boolean = True

#Region "Lifetime"
    ''' <summary>Constructor</summary>
    Public Sub New(ByVal iCellStyle As RDCellStyle, ByVal iTextStyle As RDTextStyle)
        ' Both parts go through the property setters rather than the fields, so a non-Nothing
        ' style has its guid recorded in the matching table at once. Passing Nothing for either
        ' leaves that part absent and its table empty.
        MyBase.New(False, RDbFormat.eStyleContext.Head, "")

        CellStyle = iCellStyle
        TextStyle = iTextStyle
    End Sub


    ''' <summary>Constructor</summary>
    Public Sub New()
        ' Setting the parts to Nothing records no guid, so a format built here starts with both
        ' tables empty. Clone relies on this and assigns the cloned parts afterwards.
        MyBase.New(False, RDbFormat.eStyleContext.Head, "")

        CellStyle = Nothing
        TextStyle = Nothing
    End Sub

    ''' <summary>Constructor</summary>
    Public Sub New(ByVal iFormat As IRD_Format)
        MyBase.New(False, RDbFormat.eStyleContext.Head, "")

        ' init
        CellStyle = Nothing
        TextStyle = Nothing

        ' nothing, nothing to copy
        If iFormat Is Nothing Then
            ' A Nothing source yields the same empty format as the parameterless constructor.
            Exit Sub
        End If

        ' determine incoming class and take over
        If TypeOf iFormat Is RDCellStyle Then
            ' Each branch assigns the result of the part's Clone method rather than the source
            ' object itself, and the setter records the guid that the result reports.
            CellStyle = cRDCellStyle(iFormat).Clone(False)
        ElseIf TypeOf iFormat Is RDTextStyle Then
            TextStyle = cRDTextStyle(iFormat).Clone
        ElseIf TypeOf iFormat Is RDFormat Then
            ' From an RDFormat source only its two parts are taken. Its guid tables, element guids
            ' and flags are not merged here; AddFormat is the member that merges guid tables.
            If cRDFormat(iFormat).HasCellStyle Then CellStyle = cRDFormat(iFormat).CellStyle.Clone(False)
            If cRDFormat(iFormat).HasTextStyle Then TextStyle = cRDFormat(iFormat).TextStyle.Clone
        Else
            ' Any other IRD_Format implementation is logged and leaves the instance empty.
            Log.Trace.Fail("not allowed object of IRD_Format")
        End If
    End Sub

    ''' <summary>Constructor</summary>
    Public Sub New(ByVal iCellStyleGuid As String, ByVal iTextStyleGuid As String)
        MyBase.New(False, RDbFormat.eStyleContext.Head, "")

        ' create cell style
        If Not iCellStyleGuid Is Nothing AndAlso iCellStyleGuid <> String.Empty Then
            ' Each guid is optional, and Nothing or an empty string skips that part. A guid found
            ' in RDReportCommon.RDFormats is assigned through the setter without a Clone call,
            ' unlike in the IRD_Format constructor. An unknown guid is logged and leaves the part
            ' Nothing.
            If RDReportCommon.RDFormats.containsKey(iCellStyleGuid) Then
                ' just init from list
                CellStyle = cRDCellStyle(RDReportCommon.RDFormats(iCellStyleGuid))
            Else
                Log.Debug.Fail("Cell Style Guid not in list!: " & iCellStyleGuid)
            End If
        End If

        ' create text style
        If Not iTextStyleGuid Is Nothing AndAlso iTextStyleGuid <> String.Empty Then
            If RDReportCommon.RDFormats.containsKey(iTextStyleGuid) Then
                TextStyle = cRDTextStyle(RDReportCommon.RDFormats(iTextStyleGuid))
            Else
                Log.Debug.Fail("Text Style Guid not in list!: " & iTextStyleGuid)
            End If
        End If
    End Sub
#End Region

    ''' <summary>Owner Element</summary>
    Public Property OwnerElement() As IRD_Element
        Get
            Return mOwnerElement
        End Get
        Set(ByVal Value As IRD_Element)
            ' The owner is pushed down to both present parts so that the assertions in
            ' EditWithEditor on CellStyle.OwnerElement and TextStyle.OwnerElement hold. A part
            ' assigned after this setter runs does not get the owner until the setter is called
            ' again.
            mOwnerElement = Value
            If Me.HasCellStyle Then Me.CellStyle.OwnerElement = Value
            If Me.HasTextStyle Then Me.TextStyle.OwnerElement = Value
        End Set
    End Property

    ''' <summary>
    ''' Getter and setter are not symmetric. Setting True on a format with one part marks only that
    ''' part, yet the getter still returns False because the other part is absent.
    ''' </summary>
    Overrides Property isDefaultFormat() As Boolean
        Get
            ' An absent part counts as not default, so the result is True only when both parts
            ' exist and both report default. Example: with a default cell style and no text style,
            ' lCellDefault is True and lTextDefault stays False, so the getter returns False.
            Dim lCellDefault As Boolean = False
            Dim lTextDefault As Boolean = False
            If Me.HasCellStyle Then lCellDefault = CellStyle.isDefaultFormat
            If Me.HasTextStyle Then lTextDefault = TextStyle.isDefaultFormat

            If lCellDefault = False OrElse lTextDefault = False Then Return False
            Return True
        End Get
        Set(ByVal Value As Boolean)
            ' set default flag
            If Me.HasCellStyle Then Me.CellStyle.isDefaultFormat = Value
            If Me.HasTextStyle Then Me.TextStyle.isDefaultFormat = Value
        End Set
    End Property

    ''' <summary>Is Master?</summary>
    ReadOnly Property IsMaster() As Boolean
        Get
            ' Returns False unconditionally; the dialog setters consult it before writing.
            Return False
        End Get
    End Property

#Region "Cell"
    ''' <summary>Has I a cell style?</summary>
    Public ReadOnly Property HasCellStyle() As Boolean
        Get
            If mCellStyle Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>Was the format created from a cell?</summary>
    Public Property isCellStyleFromCell() As Boolean
        Get
            isCellStyleFromCell = pCellStyleFromCell
        End Get
        Set(ByVal Value As Boolean)
            pCellStyleFromCell = Value
        End Set
    End Property
#End Region

#Region "Text"
    ''' <summary>Has I a text style?</summary>
    Public ReadOnly Property HasTextStyle() As Boolean
        Get
            If mTextStyle Is Nothing Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    ''' <summary>Was the format created from a cell?</summary>
    Public Property isTextStyleFromComponent() As Boolean
        Get
            isTextStyleFromComponent = pTextStyleFromComponent
        End Get
        Set(ByVal Value As Boolean)
            pTextStyleFromComponent = Value
        End Set
    End Property
#End Region

#Region "Common"
    ''' <summary>Cell Part of the style</summary>
    Public Property CellStyle() As RDCellStyle
        Get
            Return mCellStyle
        End Get
        Set(ByVal Value As RDCellStyle)
            mCellStyle = Value
            ' Only the new style's guid is added, and the previous style's guid stays in
            ' mCellGuids. After assigning style A and then style B, both guids remain, and later
            ' dialog edits reach the registry entries for both. ClearGuids resets the table to the
            ' current part. Assigning Nothing leaves the table untouched.
            If mCellStyle IsNot Nothing Then AddCellGuid(mCellStyle.Guid)
        End Set
    End Property

    ''' <summary>Text Part of the style</summary>
    Public Property TextStyle() As RDTextStyle
        Get
            Return mTextStyle
        End Get
        Set(ByVal Value As RDTextStyle)
            mTextStyle = Value
            ' Same rule as for CellStyle: the new text style's guid is appended to mTextGuids if
            ' it is absent, earlier guids remain, and Nothing adds no guid.
            If mTextStyle IsNot Nothing Then AddTextGuid(mTextStyle.Guid)
        End Set
    End Property

    ''' <summary>Is empty check</summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            ' True only when neither part is set. And evaluates both comparisons, which does no
            ' harm here because both are plain Nothing checks.
            If mCellStyle Is Nothing And mTextStyle Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>Format will be deleted</summary>
    Public Property IsTemporary() As Boolean
        Get
            Return mIsTemporary
        End Get
        Set(ByVal Value As Boolean)
            mIsTemporary = Value
        End Set
    End Property

    ''' <summary>True if Cell Format is added Artificially as a master</summary>
    Public Property CellFormatIsArtificiallyAttached() As Boolean
        Get
            Return mCellFormatIsArtificiallyAttached
        End Get
        Set(ByVal Value As Boolean)
            mCellFormatIsArtificiallyAttached = Value
        End Set
    End Property

    ''' <summary>check if text is allowed to generate</summary>
    Sub CheckIfAllowedAndInform()
        ' CanGenerateFont reports a problem by returning an Exception rather than throwing it. A
        ' Nothing result means the current font settings can be generated, and the method then
        ' does nothing.
        Dim fMes As Exception = TextStyle.CanGenerateFont
        If Not fMes Is Nothing Then
            Dim fStyles As String = TextStyle.GetSupportedStyles
            ' Each of the four texts is fetched by key through GetTextFromBW with an English
            ' fallback. They are joined with line breaks into one informational message: the
            ' problem, the exception message, the supported styles, then the adjustment notice.
            Dim fKeys4 As String = RDCommon.GetTextFromBW("760", "Font Definition not correct")
            Dim fKeys1 As String = RDCommon.GetTextFromBW("761", "This font does not support some styles.")
            Dim fKeys2 As String = RDCommon.GetTextFromBW("762", "Use one of the supported styles: ")
            Dim fKeys3 As String = RDCommon.GetTextFromBW("919", "Font Stlye will be adjusted to next possible stlye.")
            Message.Info(fKeys4, fKeys1 & vbCrLf & fMes.Message & vbCrLf & fKeys2 & fStyles & vbCrLf & fKeys3)

            ' These start at the enum value 0. The code reads them back after
            ' GenerateRestrictedFont as the adjusted style and weight.
            Dim fFontStyle As RDTextStyle.eFontStyle = Nothing
            Dim fFontWeight As RDTextStyle.eFontWeight = Nothing
            TextStyle.GenerateRestrictedFont(-1, True, fFontStyle, fFontWeight)
            ' The assignment goes through this format's FontStyle and FontWeight setters rather
            ' than the TextStyle itself. The adjusted values therefore also cascade to the
            ' registry styles in mTextGuids and to the linked elements.
            Me.FontStyle = fFontStyle
            Me.FontWeight = fFontWeight
        End If
    End Sub

#Region "Guid lists handling"

    ''' <summary>Add guid to the guids list</summary>
    Public Sub AddCellGuid(ByVal lGuid As String)
        ' Guids are expected to be 25 characters long, and a Nothing guid fails at lGuid.Length.
        ' ContainsValue scans all values, so the duplicate check is linear in the table size. With
        ' keys 1..n, Count + 1 is always the next free key.
        Log.Trace.Assert(lGuid.Length = 25)
        If Not mCellGuids.ContainsValue(lGuid) Then mCellGuids.Add(mCellGuids.Count + 1, lGuid)
    End Sub

    ''' <summary>Styles Guids in the current list</summary>
    Public Property CellGuids() As Hashtable
        Get
            Return mCellGuids
        End Get
        Set(ByVal Value As Hashtable)
            ' The caller's Hashtable becomes this format's table as it is. AddCellGuid keys new
            ' entries as Count + 1, so the replacement must use the same 1..n keys; otherwise
            ' Hashtable.Add throws on a key that is already taken.
            mCellGuids = Value
        End Set
    End Property

    ''' <summary>Add guid to the guids list</summary>
    Public Sub AddTextGuid(ByVal lGuid As String)
        ' Same checks and key scheme as AddCellGuid, applied to mTextGuids.
        Log.Trace.Assert(lGuid.Length = 25)
        If Not mTextGuids.ContainsValue(lGuid) Then mTextGuids.Add(mTextGuids.Count + 1, lGuid)
    End Sub

    ''' <summary>Styles Guids in the current list</summary>
    Public Property TextGuids() As Hashtable
        Get
            Return mTextGuids
        End Get
        Set(ByVal Value As Hashtable)
            ' Same precondition as the CellGuids setter: the replacement must keep the 1..n key
            ' scheme for AddTextGuid to keep working.
            mTextGuids = Value
        End Set
    End Property

    ''' <summary>Add Format</summary>
    Public Sub AddFormat(ByVal iFormat As RDFormat)
        ' add guid of the format
        For Each fCell As DictionaryEntry In iFormat.CellGuids
            ' Merges the other format's guids value by value, so duplicates are dropped and each
            ' new guid gets this table's next key. Example: {1:A} merged with {1:A, 2:B} becomes
            ' {1:A, 2:B}. The other format's parts and element guids are not taken over.
            Me.AddCellGuid(fCell.Value)
        Next
        For Each fText As DictionaryEntry In iFormat.TextGuids
            Me.AddTextGuid(fText.Value)
        Next
    End Sub

    ''' <summary>clear guids</summary>
    Public Sub ClearGuids()
        'guids are cleare but not first item in guids sublist not added
        mCellGuids = New Hashtable
        mTextGuids = New Hashtable
        ' The current parts' guids are re-added, so each table holds at most one entry, keyed 1.
        ' Guids from earlier assignments or AddFormat are gone, and later dialog edits reach only
        ' the registry entries of the current parts.
        If Me.HasCellStyle Then Me.AddCellGuid(CellStyle.Guid)
        If Me.HasTextStyle Then Me.AddTextGuid(TextStyle.Guid)
    End Sub

    ''' <summary>if no styles initialise first styles from guids and resources</summary>
    Public Sub InitStylesFromChildren()
        ' Fills only parts that are still Nothing. The first entry the Hashtable enumerates is
        ' looked up in RDReportCommon.RDFormats and assigned through the setter, and the loop
        ' stops after that entry. Hashtable enumeration order does not follow the numeric keys, so
        ' with several guids the chosen one need not be key 1.
        If Not Me.HasCellStyle Then
            ' ask format from it is in the list
            If mCellGuids.Count > 0 Then
                ' run through the value list and try if something there fits
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    CellStyle = cRDCellStyle(RDReportCommon.RDFormats(fDictionary.Value))
                    Exit For
                Next
            Else
                ' An empty table only logs and leaves the cell part Nothing.
                Log.Debug.Fail("no guids in the list")
            End If
        End If
        ' Same selection for the text part, taken from mTextGuids.
        If Not Me.HasTextStyle Then
            ' ask format from it is in the list
            If mTextGuids.Count > 0 Then
                ' run through the value list and try if something there fits
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    TextStyle = cRDTextStyle(RDReportCommon.RDFormats(fDictionary.Value))
                    Exit For
                Next
            Else
                Log.Debug.Fail("no guids in the list")
            End If
        End If
    End Sub

    ''' <summary>clear user changes</summary>
    Public Sub ClearUserChanges()
        ' clear set formating flags.
        If Me.HasCellStyle Then CellStyle.ClearUserChanges()
        ' Delegates to each present part; an absent part is skipped without logging.
        If Me.HasTextStyle Then TextStyle.ClearUserChanges()
    End Sub

#End Region

#Region "Format list handling"

    ''' <summary>Registers the object to the centra lformating list</summary>
    Public Sub RegisterToTheList()
        ' Adds this whole format, not its parts, to RDReportCommon.RDFormats; RemoveFromTheList
        ' undoes it.
        RDReportCommon.RDFormats.AddFormat(Me)
    End Sub
    ''' <summary>Removes the object from the list</summary>
    Public Sub RemoveFromTheList()
        RDReportCommon.RDFormats.RemoveFormat(Me)
    End Sub

#End Region

#Region "Element handling"

    ''' <summary>Add elemnt guid to the  list</summary>
    Public Sub AddElementGuid(ByVal iElementGuid As String)
        ' Unlike the style tables, where a duplicate is ignored silently, a duplicate element guid
        ' is reported through Log.Debug.Fail. The table stays unchanged either way.
        Log.Trace.Assert(iElementGuid.Length = 25)
        If Not mElementGuids.ContainsValue(iElementGuid) Then
            mElementGuids.Add(mElementGuids.Count + 1, iElementGuid)
        Else
            Log.Debug.Fail("Element already there!")
        End If
    End Sub

    ''' <summary>Element Guids in the current list</summary>
    Public Property ElementGuids() As Hashtable
        Get
            Return mElementGuids
        End Get
        Set(ByVal Value As Hashtable)
            mElementGuids = Value
        End Set
    End Property

#End Region

#End Region

#Region "Presentation"
    ''' <summary>Text for the format</summary>
    Overrides Function ToString() As String
        ' The separator is always appended. A format with no parts renders as " / ", and one with
        ' only a text style starts with " / ".
        Dim fText As String = ""
        If Not mCellStyle Is Nothing Then fText &= mCellStyle.ToString
        fText &= " / "
        If Not mTextStyle Is Nothing Then fText &= mTextStyle.ToString
        Return fText
    End Function

    ''' <summary>Texts of the format</summary>
    ReadOnly Property Text() As String
        Get
            ' Text part first and cell part second, with "; " only when both exist. Example: a
            ' text part "Arial" and a cell part "Grey" give "Arial; Grey", and the cell part alone
            ' gives "Grey". ToString uses the opposite order.
            Dim fText As String = ""
            If HasTextStyle Then fText &= mTextStyle.Text
            If HasCellStyle Then
                If HasTextStyle Then fText &= "; "
                fText &= mCellStyle.Text
            End If
            Return fText
        End Get
    End Property

    ''' <summary>Describes the format</summary>
    ReadOnly Property Description() As String
        Get
            ' Same ordering and separator rule as Text, built from each part's Description.
            Dim fRetVal As String = ""
            If HasTextStyle Then fRetVal &= mTextStyle.Description
            If HasCellStyle Then
                If HasTextStyle Then fRetVal &= "; "
                fRetVal &= mCellStyle.Description
            End If
            Return fRetVal
        End Get
    End Property

    ''' <summary>Copies stlye to the new one</summary>
    Public Function Clone() As RDFormat
        ' The copy starts empty with no guids and then takes the Clone results of the present
        ' parts, and the setters record the guids those results report. Guid tables, element guids
        ' and flags such as IsTemporary and CellFormatIsArtificiallyAttached are not copied.
        Dim fRetVal As New RDFormat
        If Me.HasCellStyle Then fRetVal.CellStyle = Me.CellStyle.Clone(False)
        If Me.HasTextStyle Then fRetVal.TextStyle = Me.TextStyle.Clone()
        ' The OwnerElement setter pushes Nothing down to the cloned parts too, clearing any owner
        ' they carried.
        fRetVal.OwnerElement = Nothing   ' reset it, as the connection to the object is moved here
        Return fRetVal
    End Function

    ''' <summary>iXMLNode should be modified to contain the serialized bits of information for this</summary>
    Public Overrides Function Serialize() As System.Xml.XmlElement
        Log.Trace.Fail("NIY")
        Return Nothing
    End Function

    ''' <summary>iXMLNode should contain the serialized information for this</summary>
    Public Overrides Sub Deserialize(ByVal iNode As System.Xml.XmlNode)
        Log.Trace.Fail("NIY")
    End Sub
#End Region

    ''' <summary>Replace colors in the format</summary>
    Public Overrides Sub SwitchTheme(ByVal iOldStyle As Common.BExSemanticStyle, ByVal iNewStyle As Common.BExSemanticStyle)
        ' Cells Part first
        If Me.HasCellStyle Then
            ' Theme switching runs in three stages: the cell part with its registry styles, the
            ' text part with its registry styles, then the linked elements. An absent part is
            ' logged, and the method goes on to the next stage instead of stopping.
            Me.CellStyle.SwitchTheme(iOldStyle, iNewStyle)

            ' use format stile list to check the color
            For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                ' UseMergedFormating selects the lookup. When it is False, only guids that
                ' containsKey confirms are looked up, and absent ones are skipped without logging.
                ' When it is True, the registry is indexed directly without that check. In both
                ' modes a Nothing entry is logged and skipped.
                If Not RDReportCommon.UseMergedFormating Then
                    ' check if exists
                    If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                        ' replace color
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).SwitchTheme(iOldStyle, iNewStyle)
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Else
                    ' replace color
                    Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                    If Not fFormat Is Nothing Then
                        cRDCellStyle(fFormat).SwitchTheme(iOldStyle, iNewStyle)
                    Else
                        Log.Debug.Fail("good format, but not listed. who want it?")
                    End If
                End If
            Next
        Else
            Log.Debug.Fail("no cell style!")
        End If

        ' Text Style Part
        If Me.HasTextStyle Then
            ' Same pattern for the text part over mTextGuids, including the two lookup modes.
            Me.TextStyle.SwitchTheme(iOldStyle, iNewStyle)

            ' use format stile list to check the color
            For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                If Not RDReportCommon.UseMergedFormating Then
                    ' check if exists
                    If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                        ' replace color
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).SwitchTheme(iOldStyle, iNewStyle)
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Else
                    ' replace color
                    Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                    If Not fFormat Is Nothing Then
                        cRDTextStyle(fFormat).SwitchTheme(iOldStyle, iNewStyle)
                    Else
                        Log.Debug.Fail("good format, but not listed. who want it?")
                    End If
                End If
            Next
        Else
            Log.Debug.Fail("no text style!")
        End If

        ' Element Part
        For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
            ' Each element guid is resolved through RDReportCommon.Elements, and only RDbElement
            ' instances are forwarded to. An unknown guid or an entry of another type is logged
            ' and skipped, so one such entry does not stop the remaining elements.
            If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                ' found the element
                Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                If TypeOf fElement Is RDbElement Then
                    CType(fElement, RDbElement).Format.SwitchTheme(iOldStyle, iNewStyle)
                Else
                    Log.Debug.Fail("Cast not proper!")
                End If
            Else
                Log.Debug.Fail("Element not in the list!")
            End If
        Next
    End Sub

#Region "Context Menu handling"

    ''' <summary>Returns a reference to the stored context menu</summary>
    Default ReadOnly Property getContextMenuRestricted(ByVal iCellFormatAllowed As Boolean, ByVal iTextFormatAllowed As Boolean, ByVal iClearingAllowed As Boolean) As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Get
            ' Every read builds a new PopupMenu and overwrites pContextMenu, so a menu returned
            ' earlier is not refreshed. Being a Default property with parameters, it can be read
            ' as format(cellAllowed, textAllowed, clearingAllowed).
            pContextMenu = New Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
            pContextMenu.ParentBarItem = New Syncfusion.Windows.Forms.Tools.XPMenus.ParentBarItem("")

            If Me.HasCellStyle Then
                ' When the cell section is allowed, the BarItem objects from the part's menu are
                ' added to this menu as they are, and Nothing entries are skipped.
                Dim fCellMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = mCellStyle.getContextMenu
                If iCellFormatAllowed Then
                    For Each fItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem In fCellMenu.ParentBarItem.Items
                        If Not fItem Is Nothing Then pContextMenu.ParentBarItem.Items.Add(fItem)
                    Next
                End If
            End If

            If Me.HasTextStyle Then
                ' Same handling for the text part's menu items, governed by iTextFormatAllowed.
                Dim fTextMenu As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu = mTextStyle.getContextMenu
                If iTextFormatAllowed Then
                    For Each fItem As Syncfusion.Windows.Forms.Tools.XPMenus.BarItem In fTextMenu.ParentBarItem.Items
                        If Not fItem Is Nothing Then pContextMenu.ParentBarItem.Items.Add(fItem)
                    Next
                End If
            End If

            ' add the edit entry
            If (Me.HasTextStyle AndAlso iTextFormatAllowed) OrElse _
                (Me.HasCellStyle AndAlso iCellFormatAllowed) Then
                ' The separator appears only when at least one allowed section belongs to a part
                ' that exists, so a menu holding only the format entries does not start with a
                ' separator. Example: a text style present with iTextFormatAllowed False and no
                ' cell style gives no separator.
                pContextMenu.ParentBarItem.Items.Add(New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem("-"))
            End If

            'add the edit format entry
            Dim fCManuEntryEditFormat As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
            ' Edit Format is added whatever the three flags say. Its Click runs
            ' ContextMenuEditFormat, which opens the dialog through EditWithEditor.
            fCManuEntryEditFormat.Text = RDCommon.GetTextFromBW("027", "Edit Format...")
            fCManuEntryEditFormat.ImageList = RDCommon.GlobalImageList
            fCManuEntryEditFormat.ImageIndex = RDCommon.ImageIndex.EditFormat
            AddHandler fCManuEntryEditFormat.Click, AddressOf ContextMenuEditFormat
            pContextMenu.ParentBarItem.Items.Add(fCManuEntryEditFormat)

            'add the remove format entry
            If iClearingAllowed Then
                ' Reset Format appears only when iClearingAllowed is True, and its handler asks
                ' for confirmation before acting.
                Dim fCManuEntryRemoveFormat As New Syncfusion.Windows.Forms.Tools.XPMenus.BarItem
                fCManuEntryRemoveFormat.Text = RDCommon.GetTextFromBW("458", "Reset Format") & "..."
                fCManuEntryRemoveFormat.ImageList = RDCommon.GlobalImageList
                AddHandler fCManuEntryRemoveFormat.Click, AddressOf ContextMenuRemoveFormat
                pContextMenu.ParentBarItem.Items.Add(fCManuEntryRemoveFormat)
            End If

            Return pContextMenu
        End Get
    End Property

    Public Overrides ReadOnly Property getContextMenu() As Syncfusion.Windows.Forms.Tools.XPMenus.PopupMenu
        Get
            ' The unrestricted variant, with both style sections and the reset entry included.
            Return getContextMenuRestricted(True, True, True)
        End Get
    End Property

    ''' <summary>
    ''' The Boolean result of EditWithEditor is not used here.
    ''' </summary>
    Protected Sub ContextMenuEditFormat(ByVal sender As Object, ByVal e As System.EventArgs)
        ' run the format dialogue
        EditWithEditor()
    End Sub

    ''' <summary>removes the formats </summary>
    Protected Sub ContextMenuRemoveFormat(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without an owner element only a trace is logged and nothing changes.
        If Not OwnerElement Is Nothing Then
            Dim fText As String = RDCommon.GetTextFromBW("459", "Do you really want reset the formats from this selection?")
            Dim fResult As MsgBoxResult = MsgBoxResult.No
            fResult = Message.QuestionYesNo(RDCommon.GetTextFromBW("458", "Reset Format"), fText)
            If fResult = MsgBoxResult.Yes Then
                ' The reset sets the owner's Format to Nothing rather than clearing this object's
                ' parts. The change is then announced through RDReportCommon.OnElementChanged with
                ' RedrawMode.OnlyArea.
                OwnerElement.Format = Nothing
                RDReportCommon.OnElementChanged(RDCommon.RedrawMode.OnlyArea, OwnerElement, Nothing)
            End If
        Else
            Log.Trace.Fail("Owner Element is Nothing")
        End If
    End Sub

    ''' <summary>Runs the space properties editor</summary>
    Public Function EditWithEditor() As Boolean
        ' Needs an owner element. The part assertions hold only if OwnerElement was assigned after
        ' the parts were set, because only the OwnerElement setter pushes the owner down. Returns
        ' True when Run reports acceptance and ApplyChanges has run. A cancelled dialog or an
        ' absent owner falls through to the function's implicit False.
        If OwnerElement Is Nothing = False Then
            Log.Trace.Assert(OwnerElement Is Nothing = False)
            If HasCellStyle Then Log.Trace.Assert(Me.CellStyle.OwnerElement Is Nothing = False)
            If HasTextStyle Then Log.Trace.Assert(Me.TextStyle.OwnerElement Is Nothing = False)

            ' Cell style space properties
            Dim fEditor As New RDbFormatDialogForm
            ' The dialog receives this object itself, not a clone.
            fEditor.Format = Me
            If fEditor.Run Then
                fEditor.ApplyChanges()
                Return True
            End If
        Else
            Log.Debug.Fail("Nothing")
        End If
    End Function

#End Region

    ''' <summary>
    ''' Serialization of CellState: indicates if a formatting house must be created when Deserialisation
    ''' </summary>
    Public Property OwnerElementCreatedManually() As Boolean
        Get
            Return mOwnerElementCreatedManually
        End Get
        Set(ByVal Value As Boolean)
            mOwnerElementCreatedManually = Value
            ' Pushed down to both present parts, as OwnerElement is; a part assigned later keeps
            ' its own value.
            If HasCellStyle Then CellStyle.OwnerElementCreatedManually = Value
            If HasTextStyle Then TextStyle.OwnerElementCreatedManually = Value
        End Set
    End Property


    ''' <summary>
    ''' indicates whether the Text Style can be edited in UI (e.g. Context Menu)
    ''' </summary>
    Public Property CanEditTextStyle() As Boolean
        Get
            Return mCanEditTextStyle
        End Get
        Set(ByVal Value As Boolean)
            mCanEditTextStyle = Value
        End Set
    End Property


#Region "Needed for Format dialog"

#Region "Cell Style"
    '/// <summary>
    '/// Background color used for the drawing of this shape.
    '/// </summary>
    Property BackgroundColor() As System.Drawing.Color
        Get
            ' Without a cell style the getter logs and ends without a Return, so the caller gets
            ' Color.Empty. The other dialog getters follow the same shape with their type's
            ' default: 0, False, Nothing or the enum value 0.
            If HasCellStyle Then
                Return CellStyle.BackgroundColor
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Each dialog setter runs in the same order: the master check, the write to the own
            ' part, the write to each registry style listed in the part's guid table, then the
            ' forward to each linked element's Format. The stages are independent, so an absent
            ' part still lets the element stage run.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                CellStyle.BackgroundColor = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            ' mCellGuids also holds the current CellStyle's guid, added by the
                            ' CellStyle setter, so the registry entry under that guid is written
                            ' in this loop as well.
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).BackgroundColor = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        ' With UseMergedFormating True the guid is indexed without the containsKey
                        ' check, as in SwitchTheme.
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).BackgroundColor = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Cell-style changes reach every listed RDbElement;
                        ' CellFormatIsArtificiallyAttached filters only the text-style setters.
                        CType(fElement, RDbElement).Format.BackgroundColor = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Horizontal alignment of the child shape.
    '/// </summary> 
    Public Property HorizontalAlign() As RDCellStyle.eHAlignVal
        Get
            If HasCellStyle Then
                Return CellStyle.HorizontalAlign
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As RDCellStyle.eHAlignVal)
            ' Same cascade as BackgroundColor, carrying the horizontal alignment value.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                CellStyle.HorizontalAlign = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).HorizontalAlign = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).HorizontalAlign = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Each linked element's Format receives the same alignment value.
                        CType(fElement, RDbElement).Format.HorizontalAlign = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Vertical alignment of the child shape.
    '/// </summary>
    Public Property VerticalAlign() As RDCellStyle.eVAlignVal
        Get
            If HasCellStyle Then
                Return CellStyle.VerticalAlign
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As RDCellStyle.eVAlignVal)
            ' Same cascade again, carrying the vertical alignment value.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                CellStyle.VerticalAlign = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).VerticalAlign = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).VerticalAlign = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        CType(fElement, RDbElement).Format.VerticalAlign = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Add an border to cellspace 
    '/// </summary>
    Public Sub DefineBorder(ByVal iBorderType As RDReportCommon.eBorderOrientation, ByVal lStyle As RDCellStyle.eBorderStyle, ByVal lWidth As Integer, ByVal lColor As System.Drawing.Color, ByVal lPadding As Integer, _
                            Optional ByVal lUserDefinedBorderStyle As Boolean = True, Optional ByVal lUserDefinedBorderWidth As Boolean = True, _
                            Optional ByVal lUserDefinedBorderColor As Boolean = True, Optional ByVal lUserDefinedPadding As Boolean = True)
        ' DefineBorder has no IsMaster check, unlike the property setters. Its nine arguments go
        ' unchanged to the own cell style, to each registry cell style in mCellGuids and to each
        ' linked element's Format. Omitting the four optional flags passes True for all of them.
        If HasCellStyle Then
            ' first change the style
            CellStyle.DefineBorder(iBorderType, lStyle, lWidth, lColor, lPadding, _
                                    lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)

            ' use format style list to check the border
            For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                ' replace color
                If Not RDReportCommon.UseMergedFormating Then
                    ' check if exists
                    If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).DefineBorder(iBorderType, lStyle, lWidth, lColor, lPadding, _
                                                                lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Else
                    ' With UseMergedFormating True the registry is indexed without the containsKey
                    ' check, as in the other cell-style fan-outs.
                    Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                    If Not fFormat Is Nothing Then
                        cRDCellStyle(fFormat).DefineBorder(iBorderType, lStyle, lWidth, lColor, lPadding, _
                                                                lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                    Else
                        Log.Debug.Fail("good format, but not listed. who want it?")
                    End If
                End If
            Next
        Else
            Log.Debug.Fail("no cell style!")
        End If

        ' now give the change to all on the element list
        For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
            If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                ' found the element
                Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                If TypeOf fElement Is RDbElement Then
                    ' All nine arguments, including the optional flags as received, are forwarded
                    ' to the element's Format.
                    CType(fElement, RDbElement).Format.DefineBorder(iBorderType, lStyle, lWidth, lColor, lPadding, _
                                                                    lUserDefinedBorderStyle, lUserDefinedBorderWidth, lUserDefinedBorderColor, lUserDefinedPadding)
                Else
                    Log.Debug.Fail("Cast not proper!")
                End If
            Else
                Log.Debug.Fail("Element not in the list!")
            End If
        Next

    End Sub

    '/// <summary>
    '/// Add an border to cellspace 
    '/// </summary>
    Public Sub SetBorder(ByVal iBorderType As RDReportCommon.eBorderOrientation, Optional ByVal iRemove As Boolean = False)
        ' Same three-stage fan-out as DefineBorder, with only the orientation and iRemove, which
        ' defaults to False. There is no IsMaster check here either.
        If HasCellStyle Then
            ' first change the style
            CellStyle.SetBorder(iBorderType, iRemove)

            ' use format style list to check the border
            For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                ' replace color
                If Not RDReportCommon.UseMergedFormating Then
                    ' check if exists
                    If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).SetBorder(iBorderType, iRemove)
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Else
                    Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                    If Not fFormat Is Nothing Then
                        cRDCellStyle(fFormat).SetBorder(iBorderType, iRemove)
                    Else
                        Log.Debug.Fail("good format, but not listed. who want it?")
                    End If
                End If
            Next
        Else
            Log.Debug.Fail("no cell style!")
        End If

        ' now give the change to all on the element list
        For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
            If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                ' found the element
                Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                If TypeOf fElement Is RDbElement Then
                    ' The element's Format receives the same orientation and iRemove flag.
                    CType(fElement, RDbElement).Format.SetBorder(iBorderType, iRemove)
                Else
                    Log.Debug.Fail("Cast not proper!")
                End If
            Else
                Log.Debug.Fail("Element not in the list!")
            End If
        Next
    End Sub

    '/// <summary>
    '/// Padding at the top of the cell's content (in new twips)
    '/// </summary>
    Property PaddingTop() As Integer
        Get
            ' Returns 0 after logging when there is no cell style.
            If HasCellStyle Then
                Return cellstyle.PaddingTop
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Same cascade as the other cell-style setters. The value is passed on unchanged, with
            ' no range check in this class.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                cellstyle.PaddingTop = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).PaddingTop = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).PaddingTop = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        CType(fElement, RDbElement).Format.PaddingTop = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Padding at the bottom of the cell's content (in new twips)
    '/// </summary>
    Property PaddingBottom() As Integer
        Get
            If HasCellStyle Then
                Return cellstyle.PaddingBottom
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Same cascade as PaddingTop, for the bottom padding.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                cellstyle.PaddingBottom = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).PaddingBottom = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).PaddingBottom = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        CType(fElement, RDbElement).Format.PaddingBottom = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    ' <summary>
    '/// Padding at the leading edge of the cell's content (in new twips)
    '/// </summary>
    Property PaddingLead() As Integer
        Get
            If HasCellStyle Then
                Return cellstyle.PaddingLead
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Same cascade for the leading-edge padding.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                cellstyle.PaddingLead = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).PaddingLead = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).PaddingLead = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        CType(fElement, RDbElement).Format.PaddingLead = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Padding at the trailing edge of the cell's content (in new twips)
    '/// </summary>
    Property PaddingTrail() As Integer
        Get
            If HasCellStyle Then
                Return cellstyle.PaddingTrail
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Same cascade for the trailing-edge padding, the last of the four padding setters.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasCellStyle Then
                ' first change the style
                cellstyle.PaddingTrail = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).PaddingTrail = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).PaddingTrail = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        CType(fElement, RDbElement).Format.PaddingTrail = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Wrapping property of the Cell Space
    '/// -1
    '/// </summary>
    Property CellWrapping() As Boolean
        Get
            ' CellWrapping maps to the cell style's Wrapping and TextWrapping to the text style's
            ' Wrapping, so the two are independent flags.
            If HasCellStyle Then
                Return cellstyle.Wrapping
            Else
                Log.Debug.Fail("no cell style!")
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            ' Same cascade as the other cell-style setters; the element stage is not filtered by
            ' CellFormatIsArtificiallyAttached.
            If HasCellStyle Then
                ' first change the style
                cellstyle.Wrapping = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mCellGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDCellStyle(fFormat).Wrapping = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDCellStyle(fFormat).Wrapping = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no cell style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Forwarded under the name CellWrapping, so a linked element's Format
                        ' keeps the cell and text wrapping flags apart.
                        CType(fElement, RDbElement).Format.CellWrapping = Value
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

#End Region

#Region "Text Style"
    '/// <summary>Text color</summary>
    Property TextColor() As System.Drawing.Color
        Get
            ' The text getters return a default when there is no text style: Color.Empty here, 0
            ' for FontSize, Nothing for FontFamily.
            If HasTextStyle Then
                Return TextStyle.TextColor
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' The text-style setters fan out over mTextGuids instead of mCellGuids. Their element
            ' stage differs from the cell setters only by the CellFormatIsArtificiallyAttached
            ' filter below.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.TextColor = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).TextColor = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).TextColor = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Example: with CellFormatIsArtificiallyAttached True and element guids
                        ' for one RDCell and one other RDbElement, only the second element's
                        ' Format gets the new color; with the flag False, both do. The own text
                        ' style and the registry styles are written in either case.
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.TextColor = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.TextColor = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property
    '/// <summary>Text background color</summary>
    Property TextBackgroundColor() As System.Drawing.Color
        Get
            If HasTextStyle Then
                ' Maps to the text style's BackgroundColor, separate from the cell style's color
                ' exposed as BackgroundColor.
                Return TextStyle.BackgroundColor
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.BackgroundColor = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).BackgroundColor = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).BackgroundColor = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Same RDCell filter as TextColor.
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.TextBackgroundColor = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.TextBackgroundColor = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Font Style of the Text
    ''' </summary>
    Property FontStyle() As RDTextStyle.eFontStyle
        Get
            If HasTextStyle Then
                Return TextStyle.FontStyle
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As RDTextStyle.eFontStyle)
            ' CheckIfAllowedAndInform also calls this setter with the adjusted style, so that
            ' adjustment reaches each linked style and element.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.FontStyle = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).FontStyle = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).FontStyle = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        ' Same RDCell filter as the other text-style setters.
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.FontStyle = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.FontStyle = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// Font Weight of the Text
    '/// -1
    '/// </summary>
    Property FontWeight() As RDTextStyle.eFontWeight
        Get
            If HasTextStyle Then
                Return TextStyle.FontWeight
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As RDTextStyle.eFontWeight)
            ' Like FontStyle, this is written by CheckIfAllowedAndInform after the font is
            ' restricted.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.FontWeight = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).FontWeight = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).FontWeight = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        If Not CellFormatIsArtificiallyAttached Then
                            ' The weight is forwarded to the element's Format only when the RDCell
                            ' filter allows it.
                            CType(fElement, RDbElement).Format.FontWeight = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.FontWeight = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>Text wrapping</summary>
    Property TextWrapping() As Boolean
        Get
            If HasTextStyle Then
                Return TextStyle.Wrapping
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            ' Same text cascade for the text style's Wrapping, independent of CellWrapping.
            If HasTextStyle Then
                ' first change the style
                TextStyle.Wrapping = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).Wrapping = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).Wrapping = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.TextWrapping = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.TextWrapping = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// FontFamily of the Text
    '/// -1
    '/// </summary>
    Property FontFamily() As String
        Get
            If HasTextStyle Then
                ' Returns Nothing after logging when there is no text style.
                Return TextStyle.FontFamily
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As String)
            ' The family name is written as given. CheckIfAllowedAndInform is the member of this
            ' class that checks, through CanGenerateFont, whether the font can be generated.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.FontFamily = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).FontFamily = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).FontFamily = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.FontFamily = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                CType(fElement, RDbElement).Format.FontFamily = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

    '/// <summary>
    '/// FontSize of the Text
    '/// -1
    '/// </summary>
    Property FontSize() As Short
        Get
            ' A Short value, 0 when there is no text style.
            If HasTextStyle Then
                Return TextStyle.FontSize
            Else
                Log.Debug.Fail("no text style!")
            End If
        End Get
        Set(ByVal Value As Short)
            ' Passed on unchanged to the text style, the registry styles and the elements that
            ' pass the RDCell filter.
            If Me.IsMaster Then Log.Debug.Fail("This is a master format! Clone before changing")
            If HasTextStyle Then
                ' first change the style
                TextStyle.FontSize = Value

                ' use format style list to check the color
                For Each fDictionary As System.Collections.DictionaryEntry In mTextGuids
                    ' replace color
                    If Not RDReportCommon.UseMergedFormating Then
                        ' check if exists
                        If RDReportCommon.RDFormats.containsKey(fDictionary.Value) Then
                            Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                            If Not fFormat Is Nothing Then
                                cRDTextStyle(fFormat).FontSize = Value
                            Else
                                Log.Debug.Fail("good format, but not listed. who want it?")
                            End If
                        End If
                    Else
                        Dim fFormat As IRD_Format = RDReportCommon.RDFormats(fDictionary.Value)
                        If Not fFormat Is Nothing Then
                            cRDTextStyle(fFormat).FontSize = Value
                        Else
                            Log.Debug.Fail("good format, but not listed. who want it?")
                        End If
                    End If
                Next
            Else
                Log.Debug.Fail("no text style!")
            End If

            ' now give the change to all on the element list
            For Each fDictionary As System.Collections.DictionaryEntry In mElementGuids
                If RDReportCommon.Elements.containsKey(fDictionary.Value) Then
                    ' found the element
                    Dim fElement As Object = RDReportCommon.Elements(fDictionary.Value)
                    If TypeOf fElement Is RDbElement Then
                        If Not CellFormatIsArtificiallyAttached Then
                            CType(fElement, RDbElement).Format.FontSize = Value
                        Else
                            ' only change format for non RDCell elements (e.g. RDArea)
                            If Not TypeOf fElement Is RDCell Then
                                ' Non-cell elements still get the size when
                                ' CellFormatIsArtificiallyAttached is True.
                                CType(fElement, RDbElement).Format.FontSize = Value
                            End If
                        End If
                    Else
                        Log.Debug.Fail("Cast not proper!")
                    End If
                Else
                    Log.Debug.Fail("Element not in the list!")
                End If
            Next
        End Set
    End Property

#End Region
#End Region

End Class
#End Region
