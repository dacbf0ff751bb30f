' Sets up the main form's menus and toolbars: it picks the shared image list, decides which
' commands are shown from configuration, backend and server checks, then gives each menu, command
' and toolbar a caption from RDCommon.GetTextFromBW and, for many of them, an icon index. Along
' the way it fills the font and theme lists, and it may add keyboard mnemonics to the top-level
' menus. The last steps hand off to the embedded RDControl's own InitTextsAndIcons and then to
' AddControlsToStatusBar. FillThemes is public and can also be called on its own. It appends the
' available theme names and selects the default one, and it logs rather than throws if loading
' fails.
Imports SBWS = System.Globalization
Imports SD = System.Drawing
Imports SF = System.Windows.Forms
Imports SWFT = Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms.Tools.XPMenus
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.generated.common
Imports com.sap.bi.et.common

Partial Public Class RDfMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Order matters: the image list is assigned first so the ImageIndex numbers below resolve
    ''' against it. Visibility is settled before any caption is fetched, and the mnemonics and
    ''' RDControl setup run only after every caption on this form has been set.
    ''' </summary>
    Private Sub InitTextsAndIcons()

        'must be combined for every menu item because different icon sizes can be used (white/black)
        RDCommon.GlobalImageList = BExSharedImageList.SmallImageList
        ' Every ImageIndex number set later is a position in this shared list, so changing the
        ' list changes which picture each command shows.
        Me.ctlMainFrameBarManager.ImageList = RDCommon.GlobalImageList

        ' The text pool is set up before any caption is read, and only when the Language setting
        ' is exactly "EN". A missing setting compares as an empty string in VB, so it is skipped
        ' too.
        If (System.Configuration.ConfigurationSettings.AppSettings("Language") = "EN") Then
            Communication.BExTextPool.FileNameInit("EN")
        End If

        ' These clipboard and merge commands are forced visible here, whatever visibility the
        ' designer gave them.
        Me.cmdCut.Visible = True
        Me.cmdCopy.Visible = True
        Me.cmdPaste.Visible = True
        Me.cmdPasteContents.Visible = True
        Me.cmdMergeCells.Visible = True
        Me.cmdUnmergeCells.Visible = True

        ' Both commands are hidden, but they still get captions and icons further down, so showing
        ' them again only needs these two lines changed.
        Me.cmdFormatBrush.Visible = False
        Me.cmdUnderline.Visible = False

        Me.cmdInsertGrafic.Visible = True

        ' The chart command is shown only when the backend reports at least SP12; otherwise it is
        ' hidden explicitly.
        If com.sap.bi.et.ReportDesigner.Info.Backend.isMinimumSP12 = False Then
            Me.cmdInsertChart.Visible = False
        Else
            Me.cmdInsertChart.Visible = True
        End If

        Me.cmdShowOptions.Visible = False

        ' In offline mode no server is queried and the portal command keeps its designer
        ' visibility. Online, a server version below "70006" (for example "70005") hides it.
        If Not RDCommon.Offline Then
            If Communication.CommunicationFactory.SAPConnection.ServerVersion < "70006" Then
                Me.cmdPublishToPCD.Visible = False
            End If
        End If

        ' The window title comes from text key "001", with the English wording passed alongside.
        Me.Text = RDCommon.GetTextFromBW("001", "BEx Report Designer", "", "", "", "")

        'Menu ***********************************************************************************************
        Me.tlbMenu.BarName = RDCommon.GetTextFromBW("199", "Menu", "", "", "", "")
        Me.mnuReport.Text = RDCommon.GetTextFromBW("201", "Report", "", "", "", "")
        Me.cmdNew.Text = RDCommon.GetTextFromBW("202", "New", "", "", "", "")
        ' Icon positions are raw indexes into RDCommon.GlobalImageList, not named constants.
        Me.cmdNew.ImageIndex = 120

        Me.cmdOpen.Text = RDCommon.GetTextFromBW("203", "Open ...", "", "", "", "")
        Me.cmdOpen.ImageIndex = 121
        Me.cmdClose.Text = RDCommon.GetTextFromBW("204", "Close", "", "", "", "")
        Me.cmdSave.Text = RDCommon.GetTextFromBW("205", "Save", "", "", "", "")
        Me.cmdSave.ImageIndex = 124
        Me.cmdSaveAs.Text = RDCommon.GetTextFromBW("206", "Save as ...", "", "", "", "")
        Me.cmdDeleteReport.Text = RDCommon.GetTextFromBW("207", "Delete", "", "", "", "")
        Me.cmdDeleteReport.ImageIndex = 118
        Me.cmdPageSetup.Text = RDCommon.GetTextFromBW("440", "Page Setup", "", "", "", "")
        ' Text key "211" is fetched twice so that the menu text and the tooltip carry the same
        ' caption. The "..." is added in code rather than stored in the text.
        Me.cmdInsertSectionQuery.Text = RDCommon.GetTextFromBW("211", "Add data provider", "", "", "", "") + "..."
        Me.cmdInsertSectionQuery.Tooltip = RDCommon.GetTextFromBW("211", "Add data provider", "", "", "", "") + "..."
        Me.cmdInsertSectionQuery.ImageIndex = 212

        Me.cmdCheckDataprovider.Text = RDCommon.GetTextFromBW("900", "Check Dataprovider", "", "", "", "") + "..."

        Me.cmdExecute.Text = RDCommon.GetTextFromBW("209", "Execute", "", "", "", "")
        Me.cmdPrintPreview.Text = RDCommon.GetTextFromBW("210", "Print Version", "", "", "", "")
        Me.mnuPublish.Text = RDCommon.GetTextFromBW("212", "Publish", "", "", "", "")
        Me.cmdPublishToRole.Text = RDCommon.GetTextFromBW("213", "into Role ...", "", "", "", "")

        Me.cmdPublishToPCD.Text = RDCommon.GetTextFromBW("214", "into Portal ...", "", "", "", "")

        Me.cmdLaunchBroadcaster.Text = RDCommon.GetTextFromBW("215", "BEx Broadcaster ...", "", "", "", "")
        Me.cmdEditDescription.Text = RDCommon.GetTextFromBW("076", "Properties", "", "", "", "")
        Me.cmdExit.Text = RDCommon.GetTextFromBW("208", "Exit", "", "", "", "")
        Me.mnuEdit.Text = RDCommon.GetTextFromBW("220", "Edit", "", "", "", "")
        ' Undo and Redo are reached through a BarItem cast to set their caption and icon.
        CType(Me.cmdUndo, BarItem).Text = RDCommon.GetTextFromBW("221", "Undo", "", "", "", "")
        CType(Me.cmdUndo, BarItem).ImageIndex = 126
        CType(Me.cmdRedo, BarItem).Text = RDCommon.GetTextFromBW("222", "Redo", "", "", "", "")
        CType(Me.cmdRedo, BarItem).ImageIndex = 123
        Me.cmdCut.Text = RDCommon.GetTextFromBW("223", "Cut", "", "", "", "")
        Me.cmdCut.ImageIndex = 117
        Me.cmdCopy.Text = RDCommon.GetTextFromBW("224", "Copy", "", "", "", "")
        Me.cmdCopy.ImageIndex = 116
        Me.cmdPaste.Text = RDCommon.GetTextFromBW("225", "Paste", "", "", "", "")
        Me.cmdPaste.ImageIndex = 122
        ' This command uses the key "M10", which is not numeric like the others.
        Me.cmdPasteContents.Text = RDCommon.GetTextFromBW("M10", "Paste Contents", "", "", "", "")
        Me.cmdDelete.Text = RDCommon.GetTextFromBW("226", "Delete", "", "", "", "")
        Me.cmdDeleteSection.Text = RDCommon.GetTextFromBW("075", "Delete Section", "", "", "", "")
        Me.mnuView.Text = RDCommon.GetTextFromBW("240", "View", "", "", "", "")

        Me.cmdShowReportStructure.Text = RDCommon.GetTextFromBW("281", "Report Structure", "", "", "", "")
        Me.cmdShowFieldCatalog.Text = RDCommon.GetTextFromBW("282", "Field Catalog", "", "", "", "")
        Me.cmdShowPropertiesDlg.Text = RDCommon.GetTextFromBW("283", "Properties", "", "", "", "")
        Me.cmdShowFormatCatalog.Text = RDCommon.GetTextFromBW("284", "Format Catalog", "", "", "", "")
        Me.cmdShowGroupLevel.Text = RDCommon.GetTextFromBW("084", "Group Level", "", "", "", "")
        Me.cmdShowRuler.Text = RDCommon.GetTextFromBW("242", "Ruler", "", "", "", "")

        Me.cmdInsertReportHeader.Text = RDCommon.GetTextFromBW("054", "Report Header", "", "", "", "")
        Me.cmdInsertReportFooter.Text = RDCommon.GetTextFromBW("055", "Report Footer", "", "", "", "")
        Me.cmdInsertPageHeader.Text = RDCommon.GetTextFromBW("056", "Page Header", "", "", "", "")
        Me.cmdInsertPageHeader.ImageIndex = 435
        Me.cmdInsertPageFooter.Text = RDCommon.GetTextFromBW("057", "Page Footer", "", "", "", "")
        Me.cmdInsertPageFooter.ImageIndex = 434
        Me.cmdInsertSection.Text = RDCommon.GetTextFromBW("254", "Report Section", "", "", "", "")
        Me.cmdInsertSection.ImageIndex = 427
        Me.mnuInsert.Text = RDCommon.GetTextFromBW("250", "Insert", "", "", "", "")
        Me.cmdInsertGrafic.Text = RDCommon.GetTextFromBW("251", "Image", "", "", "", "")
        Me.cmdInsertGrafic.ImageIndex = 226
        Me.cmdInsertText.Text = RDCommon.GetTextFromBW("252", "Text", "", "", "", "")
        Me.cmdInsertText.ImageIndex = 429
        Me.cmdInsertChart.Text = RDCommon.GetTextFromBW("253", "Chart ...", "", "", "", "")
        Me.cmdInsertChart.ImageIndex = 440
        Me.mnuFormat.Text = RDCommon.GetTextFromBW("260", "Format", "", "", "", "")
        Me.cmdEditFormat.Text = RDCommon.GetTextFromBW("027", "Edit Format...", "", "", "", "")
        ' Edit Format gets its own reference to the shared list and a named index from
        ' RDCommon.ImageIndex instead of a literal number.
        Me.cmdEditFormat.ImageList = RDCommon.GlobalImageList
        Me.cmdEditFormat.ImageIndex = RDCommon.ImageIndex.EditFormat

        ' The font drop-down is rebuilt from the fonts installed on the machine. It lists one name
        ' per family, in the order SD.FontFamily.Families returns them.
        Dim families() As SD.FontFamily
        Me.cmdFont.ChoiceList.Clear()
        families = SD.FontFamily.Families
        Dim list As New SF.ListBox()
        Dim family As SD.FontFamily
        For Each family In families
            list.Items.Add(family.Name)
        Next family
        ' The filled ListBox replaces the command's list box; the ChoiceList cleared above is not
        ' filled again here.
        Me.cmdFont.ListBox = list

        Me.cmdThemes.Text = RDCommon.GetTextFromBW("265", "Theme", "", "", "", "")

        ' Themes are loaded right after the Theme command gets its caption. If that fails it is
        ' logged inside FillThemes, and the rest of this method still runs.
        Me.FillThemes()

        Me.mnuBorders.Text = RDCommon.GetTextFromBW("344", "Borders", "", "", "", "")
        ' The Borders menu shares icon 152 with "Borders outside" and the toolbar's Borders
        ' command.
        Me.mnuBorders.ImageIndex = 152
        Me.cmdBorderNone.Text = RDCommon.GetTextFromBW("345", "No Borders", "", "", "", "")
        Me.cmdBorderNone.ImageIndex = 151
        Me.cmdBorderAll.Text = RDCommon.GetTextFromBW("346", "Borders outside", "", "", "", "")
        Me.cmdBorderAll.ImageIndex = 152
        Me.cmdBorderRight.Text = RDCommon.GetTextFromBW("347", "Border Right", "", "", "", "")
        Me.cmdBorderRight.ImageIndex = 153
        Me.cmdBordersLeft.Text = RDCommon.GetTextFromBW("348", "Border Left", "", "", "", "")
        Me.cmdBordersLeft.ImageIndex = 150
        Me.cmdBordersBottom.Text = RDCommon.GetTextFromBW("351", "Border Bottom", "", "", "", "")
        Me.cmdBordersBottom.ImageIndex = 148
        Me.cmdBorderTop.Text = RDCommon.GetTextFromBW("350", "Borders Top", "", "", "", "")
        Me.cmdBorderTop.ImageIndex = 154

        Me.mnuAlignment.Text = RDCommon.GetTextFromBW("264", "Alignment", "", "", "", "")

        Me.cmdInsertRule.Text = RDCommon.GetTextFromBW("370", "Conditional Formatting...", "", "", "", "")
        Me.cmdInsertRule.ImageIndex = 441

        Me.mnuFormatHierarchy.Text = RDCommon.GetTextFromBW("293", "Hierarchy", "", "", "", "")
        Me.mnuFormatHierarchy.ImageIndex = 90
        ' Key "295" is read before "294", so the key numbers do not follow the menu order.
        Me.cmdAddHierLevels.Text = RDCommon.GetTextFromBW("295", "Insert Row Patterns for Hierarchy Levels", "", "", "", "")
        Me.cmdAddHierNodes.Text = RDCommon.GetTextFromBW("294", "Insert Row Patterns for Types of Hierarchy Node", "", "", "", "")

        'Menu 
        Me.mnuTools.Text = RDCommon.GetTextFromBW("270", "Tools", "", "", "", "")
        Me.cmdLaunchQueryDesigner.Text = RDCommon.GetTextFromBW("272", "BEx Query Designer ...", "", "", "", "")
        Me.cmdLaunchWebAnalyzer.Text = RDCommon.GetTextFromBW("273", "BEx Web Analyzer ...", "", "", "", "")
        Me.cmdShowOptions.Text = RDCommon.GetTextFromBW("271", "Options ...", "", "", "", "")
        Me.mnuHelp.Text = RDCommon.GetTextFromBW("290", "Help", "", "", "", "")
        Me.cmdShowDocumentation.Text = RDCommon.GetTextFromBW("291", "Online Help", "", "", "", "")
        Me.cmdShowAboutBox.Text = RDCommon.GetTextFromBW("292", "Info", "", "", "", "")

        'Standard *******************************************************************************************
        Me.tlbStandard.BarName = RDCommon.GetTextFromBW("310", "Standard", "", "", "", "")
        ' The Standard toolbar block sets icons again for Undo and Redo, using the same indexes
        ' 126 and 123 as the menu block.
        Me.cmdExecute.ImageIndex = 119
        CType(Me.cmdUndo, BarItem).ImageIndex = 126
        CType(Me.cmdRedo, BarItem).ImageIndex = 123
        Me.cmdPrintPreview.ImageIndex = 211
        Me.cmdFormatBrush.ImageIndex = 156
        Me.cmdFormatBrush.Text = RDCommon.GetTextFromBW("311", "Apply Format", "", "", "", "")

        'Format *********************************************************************************************
        Me.tlbFormat.BarName = RDCommon.GetTextFromBW("330", "Format", "", "", "", "")
        CType(Me.cmdFont, BarItem).Text = RDCommon.GetTextFromBW("331", "Font", "", "", "", "")
        ' The tooltip copies the translated caption that was just assigned, so both show the same
        ' language.
        CType(Me.cmdFont, BarItem).Tooltip = CType(Me.cmdFont, BarItem).Text
        CType(Me.cmdFontSize, BarItem).Text = RDCommon.GetTextFromBW("332", "Font Size", "", "", "", "")
        CType(Me.cmdFontSize, BarItem).Tooltip = CType(Me.cmdFontSize, BarItem).Text
        Me.cmdBold.ImageIndex = 137
        Me.cmdBold.Text = RDCommon.GetTextFromBW("333", "Bold", "", "", "", "")
        Me.cmdItalic.ImageIndex = 138
        Me.cmdItalic.Text = RDCommon.GetTextFromBW("334", "Italic", "", "", "", "")
        Me.cmdUnderline.ImageIndex = 139
        Me.cmdUnderline.Text = RDCommon.GetTextFromBW("335", "Underline", "", "", "", "")
        Me.cmdAlignLeft.ImageIndex = 140
        Me.cmdAlignLeft.Text = RDCommon.GetTextFromBW("336", "Align Left", "", "", "", "")
        Me.cmdAlignCenter.ImageIndex = 141
        Me.cmdAlignCenter.Text = RDCommon.GetTextFromBW("337", "Center", "", "", "", "")
        Me.cmdAlignRight.ImageIndex = 142
        Me.cmdAlignRight.Text = RDCommon.GetTextFromBW("338", "Align Right", "", "", "", "")
        Me.cmdAlignTop.ImageIndex = 146
        Me.cmdAlignTop.Text = RDCommon.GetTextFromBW("339", "Align Top", "", "", "", "")
        Me.cmdAlignMiddle.ImageIndex = 147
        Me.cmdAlignMiddle.Text = RDCommon.GetTextFromBW("340", "Align Middle", "", "", "", "")
        Me.cmdAlignBottom.ImageIndex = 145
        Me.cmdAlignBottom.Text = RDCommon.GetTextFromBW("341", "Align Bottom", "", "", "", "")
        Me.cmdMergeCells.ImageIndex = 155
        Me.cmdMergeCells.Text = RDCommon.GetTextFromBW("266", "Merge Cells", "", "", "", "")
        Me.cmdUnmergeCells.Text = RDCommon.GetTextFromBW("267", "Unmerge Cells", "", "", "", "")
        Me.cmdColumnAlign.ImageIndex = 208
        Me.cmdColumnAlign.Text = RDCommon.GetTextFromBW("363", "Align Columns", "", "", "", "")
        Me.cmdBorders.ImageIndex = 152
        ' The toolbar's Borders command reuses text key "344", the same key as the Borders menu.
        CType(Me.cmdBorders, BarItem).Text = RDCommon.GetTextFromBW("344", "Borders", "", "", "", "")
        Me.cmdFillColor.ImageIndex = 143
        Me.cmdFillColor.Text = RDCommon.GetTextFromBW("360", "Background Color", "", "", "", "")
        Me.cmdFontColor.ImageIndex = 144
        Me.cmdFontColor.Text = RDCommon.GetTextFromBW("362", "Font Color", "", "", "", "")

        'IDE2005-Test:
        If ((Not System.Configuration.ConfigurationSettings.AppSettings("IDE2005") Is Nothing) _
            AndAlso (CType(System.Configuration.ConfigurationSettings.AppSettings("IDE2005"), Boolean) = False)) Then
            ' Mnemonics are created only when the IDE2005 setting exists and converts to False. If
            ' the setting is missing, nothing happens; a value that cannot convert to Boolean
            ' throws from CType.
            Me.CreateMenuMnemonics()
        End If

        'Controls auf der Form initialisieren
        Me.RDControl.InitTextsAndIcons()

        ' The status bar controls are added last, once the embedded control's own texts and icons
        ' are set.
        Me.AddControlsToStatusBar()

    End Sub

    ''' <summary>
    ''' Mnemonics are applied to the bar manager and then to exactly seven top-level menus: Report,
    ''' Edit, View, Insert, Format, Tools and Help. This runs only after their captions are set, and
    ''' the Publish, Borders, Alignment and Hierarchy submenus are not passed in directly.
    ''' </summary>
    Private Sub CreateMenuMnemonics()
        BExMenuSupport.CreateMnemonic(Me.ctlMainFrameBarManager)

        BExMenuSupport.CreateMnemonic(Me.mnuReport)
        BExMenuSupport.CreateMnemonic(Me.mnuEdit)
        BExMenuSupport.CreateMnemonic(Me.mnuView)
        BExMenuSupport.CreateMnemonic(Me.mnuInsert)
        BExMenuSupport.CreateMnemonic(Me.mnuFormat)
        BExMenuSupport.CreateMnemonic(Me.mnuTools)
        BExMenuSupport.CreateMnemonic(Me.mnuHelp)


    End Sub

    ''' <summary>
    ''' When BExThemes.Themes is Nothing the method returns and leaves the choice list as it was.
    ''' The list is not cleared first, so each call appends every theme name again.
    ''' </summary>
    Public Sub FillThemes()
        Dim s As String
        Try
            If BExThemes.Themes Is Nothing Then
                Exit Sub
            End If
            For Each s In BExThemes.Themes
                Me.cmdThemes.ChoiceList.Add(s)
            Next s

            ' The default theme is written straight into the text box and is not checked against
            ' the names just added.
            Me.cmdThemes.TextBoxValue = BExThemes.DefaultTheme
        Catch e As Exception
            ' Any failure is logged and swallowed, and names added before the failure stay in the
            ' list.
            Log.Trace.Exception(e, "Loading of BEx Themes failed")
        End Try
    End Sub



End Class
