Imports System.ComponentModel

Partial Class RDbFormatDialog
    Inherits System.Windows.Forms.UserControl

    Private mFormat As RDFormat = Nothing
    Private mBorderCellStyle As RDCellStyle = Nothing
    Private mInitializing As Boolean = False
    Private mChangingPropertiesAll As Boolean = False
    Private mPnlBorderColorSelectBackColorEmpty As Boolean = False
    Private mSettingsAlreadyAppliedTop As Boolean = False
    Private mSettingsAlreadyAppliedBottom As Boolean = False
    Private mSettingsAlreadyAppliedRight As Boolean = False
    Private mSettingsAlreadyAppliedLeft As Boolean = False
    Private mSettingsAlreadyAppliedHorizontal As Boolean = False
    Private mSettingsAlreadyAppliedVertical As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tabCell As System.Windows.Forms.TabPage
    Friend WithEvents tabText As System.Windows.Forms.TabPage
    Friend WithEvents tabBorder As System.Windows.Forms.TabPage
    Friend WithEvents pnlPreview As RDFormatCatalogCell
    Friend WithEvents grpPreview As System.Windows.Forms.GroupBox
    Friend WithEvents tabPage As System.Windows.Forms.TabControl
    Friend WithEvents grpTextFont As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextFamily As System.Windows.Forms.TextBox
    Friend WithEvents chkTextWrapping As System.Windows.Forms.CheckBox
    Friend WithEvents btnTextBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblTextFamily As System.Windows.Forms.Label
    Friend WithEvents lstTextFamily As System.Windows.Forms.ListBox
    Friend WithEvents lblTextSize As System.Windows.Forms.Label
    Friend WithEvents lstTextSize As System.Windows.Forms.ListBox
    Friend WithEvents lblTextStyle As System.Windows.Forms.Label
    Friend WithEvents btnTextItalic As System.Windows.Forms.CheckBox
    Friend WithEvents btnTextUnderline As System.Windows.Forms.CheckBox
    Friend WithEvents txtTextSize As System.Windows.Forms.TextBox
    Friend WithEvents grpTextColor As System.Windows.Forms.GroupBox
    Friend WithEvents grpTextAdditional As System.Windows.Forms.GroupBox
    Friend WithEvents lstTextStyle As System.Windows.Forms.ListBox
    Friend WithEvents lblFontForeColor As System.Windows.Forms.Label
    Friend WithEvents btnFontForeColorSelect As System.Windows.Forms.Button
    Friend WithEvents grpAlignment As System.Windows.Forms.GroupBox
    Friend WithEvents lblHorizontalAlignment As System.Windows.Forms.Label
    Friend WithEvents cmbHorizontalAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents cmbVerticalAlignment As System.Windows.Forms.ComboBox
    Friend WithEvents grpCellColor As System.Windows.Forms.GroupBox
    Friend WithEvents pnlCellBackgroundColor As System.Windows.Forms.Panel
    Friend WithEvents btnCellBackgroundColorSelect As System.Windows.Forms.Button
    Friend WithEvents lblCellBackgroundColor As System.Windows.Forms.Label
    Friend WithEvents pnlBorderColorAll As System.Windows.Forms.Panel
    Friend WithEvents btnBorderColorSelectAll As System.Windows.Forms.Button
    Friend WithEvents pnlBorderColorTop As System.Windows.Forms.Panel
    Friend WithEvents btnBorderColorSelectTop As System.Windows.Forms.Button
    Friend WithEvents pnlBorderColorRight As System.Windows.Forms.Panel
    Friend WithEvents btnBorderColorSelectRight As System.Windows.Forms.Button
    Friend WithEvents pnlBorderColorBottom As System.Windows.Forms.Panel
    Friend WithEvents btnBorderColorSelectBottom As System.Windows.Forms.Button
    Friend WithEvents pnlBorderColorLeft As System.Windows.Forms.Panel
    Friend WithEvents btnBorderColorSelectLeft As System.Windows.Forms.Button
    Friend WithEvents cmbBorderStyleLeft As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderPaddingLeft As System.Windows.Forms.Label
    Friend WithEvents cmbBorderPaddingLeft As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderStyleLeft As System.Windows.Forms.Label
    Friend WithEvents lblBorderColorLeft As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthLeft As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderWidthLeft As System.Windows.Forms.Label
    Friend WithEvents cmbBorderStyleRight As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderPaddingRight As System.Windows.Forms.Label
    Friend WithEvents cmbBorderPaddingRight As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderStyleRight As System.Windows.Forms.Label
    Friend WithEvents lblBorderColorRight As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthRight As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderWidthRight As System.Windows.Forms.Label
    Friend WithEvents cmbBorderStyleBottom As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderPaddingBottom As System.Windows.Forms.Label
    Friend WithEvents cmbBorderPaddingBottom As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderStyleBottom As System.Windows.Forms.Label
    Friend WithEvents lblBorderColorBottom As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthBottom As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderWidthBottom As System.Windows.Forms.Label
    Friend WithEvents cmbBorderStyleAll As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderPaddingAll As System.Windows.Forms.Label
    Friend WithEvents cmbBorderPaddingAll As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderStyleAll As System.Windows.Forms.Label
    Friend WithEvents lblBorderColorAll As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthAll As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderWidthAll As System.Windows.Forms.Label
    Friend WithEvents lblBorderPaddingTop As System.Windows.Forms.Label
    Friend WithEvents cmbBorderPaddingTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderColorTop As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderWidthTop As System.Windows.Forms.Label
    Friend WithEvents cmbBorderStyleTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderStyleTop As System.Windows.Forms.Label
    Friend WithEvents chkCellWrapping As System.Windows.Forms.CheckBox
    Friend WithEvents grpCellAdditional As System.Windows.Forms.GroupBox
    Friend WithEvents txtTextStyle As System.Windows.Forms.TextBox
    Friend WithEvents grpBorderTop As System.Windows.Forms.GroupBox
    Friend WithEvents grpBorderAll As System.Windows.Forms.GroupBox
    Friend WithEvents grpBorderBottom As System.Windows.Forms.GroupBox
    Friend WithEvents grpBorderRight As System.Windows.Forms.GroupBox
    Friend WithEvents grpBorderLeft As System.Windows.Forms.GroupBox
    Friend WithEvents pnlFontForegroundColor As System.Windows.Forms.Panel
    Friend WithEvents btnFontForegroundColorSelect As System.Windows.Forms.Button
    Friend WithEvents lblFontForegroundColor As System.Windows.Forms.Label
    Friend WithEvents pnlFontBackgroundColor As System.Windows.Forms.Panel
    Friend WithEvents lblFontBackgroundColorSelect As System.Windows.Forms.Button
    Friend WithEvents lblFontBackgroundColor As System.Windows.Forms.Label
    Friend WithEvents lblFontForegroundColorName As System.Windows.Forms.TextBox
    Friend WithEvents lblFontBackgroundColorName As System.Windows.Forms.TextBox
    Friend WithEvents lblCellBackgroundColorName As System.Windows.Forms.TextBox
    Friend WithEvents lblPreviewWidth As System.Windows.Forms.Label
    Friend WithEvents lblPreviewHeight As System.Windows.Forms.Label
    Friend WithEvents cmbPreviewWidth As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPreviewHeight As System.Windows.Forms.ComboBox
    Friend WithEvents lblPreviewText As System.Windows.Forms.Label
    Friend WithEvents txtPreviewText As System.Windows.Forms.TextBox
    Friend WithEvents pnlPreviewOuter As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviewContent As System.Windows.Forms.Panel
    Friend WithEvents txtBorderColorBottomName As System.Windows.Forms.TextBox
    Friend WithEvents txtBorderColorLeftName As System.Windows.Forms.TextBox
    Friend WithEvents txtBorderColorTopName As System.Windows.Forms.TextBox
    Friend WithEvents txtBorderColorAllName As System.Windows.Forms.TextBox
    Friend WithEvents txtBorderColorRightName As System.Windows.Forms.TextBox
    Friend WithEvents tabBorderSelect As System.Windows.Forms.TabPage
    Friend WithEvents grpBorderSelect As System.Windows.Forms.GroupBox
    Friend WithEvents lblBorderWidthSelect As System.Windows.Forms.Label
    Friend WithEvents cmbBorderWidthSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblBorderColorSelect As System.Windows.Forms.Label
    Friend WithEvents lblBorderStyleSelect As System.Windows.Forms.Label
    Friend WithEvents cmbBorderStyleSelect As System.Windows.Forms.ComboBox
    Friend WithEvents btnBorderColorSelect As System.Windows.Forms.Button
    Friend WithEvents pnlBorderColorSelect As System.Windows.Forms.Panel
    Friend WithEvents txtBorderColorSelect As System.Windows.Forms.TextBox
    Friend WithEvents pnlBorderSelect As System.Windows.Forms.Panel
    Friend WithEvents grpPadding As System.Windows.Forms.GroupBox
    Friend WithEvents cmbPaddingSelectTop As System.Windows.Forms.ComboBox
    Friend WithEvents lblPaddingSelectTop As System.Windows.Forms.Label
    Friend WithEvents cmbPaddingSelectBottom As System.Windows.Forms.ComboBox
    Friend WithEvents lblPaddingSelectBottom As System.Windows.Forms.Label
    Friend WithEvents cmbPaddingSelectRight As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPaddingSelectLeft As System.Windows.Forms.ComboBox
    Friend WithEvents lblPaddingSelectLeft As System.Windows.Forms.Label
    Friend WithEvents pnlBorderApplyTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderApplyBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderApplyLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderApplyRight As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderVisualizationBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderVisualizationTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderVisualizationLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderVisualizationRight As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerRightTop As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerRightBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerLeftBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerLeftTop As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerBottomLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerBottomRight As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerTopLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerTopRight As System.Windows.Forms.Panel
    Friend WithEvents btnBorderVisibilityTop As System.Windows.Forms.CheckBox
    Friend WithEvents btnBorderVisibilityBottom As System.Windows.Forms.CheckBox
    Friend WithEvents btnBorderVisibilityLeft As System.Windows.Forms.CheckBox
    Friend WithEvents btnBorderVisibilityRight As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBorderApplyVertical As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderApplyHorizontal As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerVerTop As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerVerBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerHorLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlCornerHorRight As System.Windows.Forms.Panel
    Friend WithEvents btnBorderVisibilityVertical As System.Windows.Forms.CheckBox
    Friend WithEvents btnBorderVisibilityHorizontal As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBorderVisualizationVertical As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderVisualizationHorizontal As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderApplyCenter As System.Windows.Forms.Panel
    Friend WithEvents pnlTextNotEditable As System.Windows.Forms.Panel
    Friend WithEvents lblTextNotEditable As System.Windows.Forms.Label
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents lblVerticalAlignment As System.Windows.Forms.Label
    Friend WithEvents lblPaddingSelectRight As System.Windows.Forms.Label
End Class
