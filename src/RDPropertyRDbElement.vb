' Shows an element's general properties in a panel: its name, its position in its collection, its
' data provider and a rendered preview of its format. Initialize wraps InitializeBase in the
' initializing flag, so that filling the position spinner from the element does not count as a
' user move. InitializeBase fills the controls and then calls UpdateFormatView. Edits to the name
' and position are written back into pRDbElement and announced through
' RDReportCommon.OnElementChanged or ChangeCollectionIndex. PropertiesToXML reads the current
' control texts back out.
Imports com.sap.bi.et.common.appl
Imports com.sap.bi.et.common
Imports Syncfusion.Windows.Forms.Tools
Imports Syncfusion.Windows.Forms

Public Class RDPropertyRDbElement

  Private WithEvents treeNode As Syncfusion.Windows.Forms.Tools.TreeViewAdv

  ''' <summary>
  ''' The element on display. It is set only when InitializeBase gets a non-null argument, so a null
  ''' argument hides the panel but keeps the previous element here.
  ''' </summary>
  Friend pRDbElement As IRD_Element
  ''' <summary>
  ''' Starts True, so ValueChanged events raised while the designer code sets up the controls are
  ''' ignored until Initialize finishes.
  ''' </summary>
  Private pInInitialize As Boolean = True
  Private pToolTip As New System.Windows.Forms.ToolTip

  Sub New()
    MyBase.New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()
    'Add any initialization after the InitializeComponent() call.
    InitDlg()
  End Sub

  Protected Property InitializingJustNow() As Boolean
    Get
      Return pInInitialize
    End Get
    Set(ByVal Value As Boolean)
      pInInitialize = Value
    End Set
  End Property


  Private Sub InitDlg()
    ' set texts of labels corresponding to text resources 
    Me.lblName.Text = RDCommon.GetTextFromBW("401", "Name", "", "", "", "")
    Me.lblPosit.Text = RDCommon.GetTextFromBW("402", "Position", "", "", "", "")
    Me.lblFormat.Text = RDCommon.GetTextFromBW("413", "Format", "", "", "", "")
    Me.grpPropertiesGeneral.Text = RDCommon.GetTextFromBW("077", "General", "", "", "", "")

    ' The delay is in milliseconds, so the data-provider tooltip stays up long enough to read long
    ' query texts that do not fit the box.
    Me.pToolTip.AutoPopDelay = 1000000

  End Sub

#Region "Initialize "

  ''' <summary>
  ''' initializes the element; which means initializing it's properties
  ''' more specific: call of InitializeBase ()
  ''' the derived classes should overwrite it and call InitializeBase and 
  ''' initialize own properties
  ''' </summary>
  ''' <param name="iRDbElement"></param>
  ''' <remarks></remarks>
  Public Overridable Sub Initialize(ByVal iRDbElement As IRD_Element)
    ' If InitializeBase throws, the flag stays True and later position edits are ignored.
    InitializingJustNow = True
    Me.InitializeBase(iRDbElement)
    InitializingJustNow = False
  End Sub

  ''' <summary>
  ''' initializes the element; which means initializing it's properties
  ''' more specific: set position/DataProvider
  ''' </summary>
  ''' <param name="iRDbElement"></param>
  ''' <remarks></remarks>
  Public Sub InitializeBase(ByVal iRDbElement As IRD_Element)
    ' Null hides the whole panel and leaves the controls and pRDbElement as they were.
    If iRDbElement Is Nothing Then
      Me.pnlMainPropertiesGeneral.Visible = False
      Exit Sub
    End If

    Me.pnlMainPropertiesGeneral.Visible = True
    Me.pRDbElement = iRDbElement

    ' Columns get a generated, read-only name made of the translated word plus the position, e.g.
    ' position 3 gives "Column 3".
    If TypeOf iRDbElement Is RDColumn Then
      Me.txtName.Text = RDCommon.GetTextFromBW("016", "Column", "", "", "", "") _
                        & " " & iRDbElement.PositionInCollection.ToString
      Me.txtName.ReadOnly = True
    Else
      Me.txtName.Text = iRDbElement.Name
      Me.txtName.ReadOnly = True
    End If

    ' The range is set before Value is assigned, because NumericUpDown rejects values outside
    ' Minimum..Maximum. For fixed elements, 1000 only widens the range so that the current
    ' position can still be displayed.
    If iRDbElement.ChangePosition Then
      Me.numPosition.Maximum = iRDbElement.Maximum
      Me.numPosition.Minimum = iRDbElement.Minimum
    Else
      Me.numPosition.Enabled = False
      Me.numPosition.Maximum = 1000
    End If
    Log.Debug.Assert((iRDbElement.PositionInCollection > 0), _
    "WOW! Found position in Collection = 0", "")
    If (Not iRDbElement.Parent Is Nothing) Then
      Log.Debug.Assert((iRDbElement.PositionInCollection <= iRDbElement.Maximum), _
  "WOW! Found position in Collection greater than the Maximum!", "")
    End If
    ' Catches a position that falls outside the spinner range. A position of 0 or less leaves the
    ' spinner at its old value.
    Try
      If iRDbElement.PositionInCollection > 0 Then
        Me.numPosition.Value = iRDbElement.PositionInCollection
      End If
    Catch ex As Exception
      Log.Debug.Exception(ex, Nothing)
    End Try
    Dim dataProviderID As Integer = iRDbElement.DataProviderId

    ' An id of 0 or less means the element has no data provider, so both the label and the box are
    ' hidden.
    If dataProviderID > 0 Then
      Dim RDQuery As RDQuery
      RDQuery = RDReportCommon.getFromQueryCollection(dataProviderID)
      If Not RDQuery Is Nothing Then
        ' The text has the form "{id} text [name]", e.g. id 5, text Sales, name Q1 gives "{5}
        ' Sales [Q1]".
        Me.txtDataProvider.Text = "{" & RDQuery.QueryID & "} " & RDQuery.QueryText & " [" & RDQuery.QueryName & "]"
        Me.pToolTip.SetToolTip(Me.txtDataProvider, Me.txtDataProvider.Text)
        Me.txtDataProvider.Enabled = True
      Else
        Log.Debug.Fail("DP is not in the list!", "")
        Me.txtDataProvider.Text = "<missing>"
      End If
      Me.txtDataProvider.Visible = True
      Me.lblDataProvider.Visible = True
    Else
      Me.txtDataProvider.Text = ""
      Me.txtDataProvider.Visible = False
      Me.lblDataProvider.Visible = False
    End If

    ' also update the format-view
    Me.UpdateFormatView()

  End Sub

  ''' <summary>
  ''' updates the visualization of the format -> is calld if format-change occured
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub UpdateFormatView()

    ' Does nothing before the first non-null InitializeBase.
    If Me.pRDbElement Is Nothing Then
      Exit Sub
    End If

    If Me.pRDbElement.CanFormat = True Then
      ' show format in format-area 
      Dim formatCatalogCell As RDFormatCatalogCell = New RDFormatCatalogCell
      ' Format of RDbElement

      If TypeOf pRDbElement Is RDCellComponent Then

        ' Text for cells defines only text format.
        ' Therefore, we create a temp. format.
        Dim tmpFormat As RDFormat = New RDFormat

        ' Get the cell style from the component's parent (row or column)
        tmpFormat.CellStyle = Me.pRDbElement.Parent.ToolbarFormat(False).CellStyle
        ' A cell component's preview combines two styles: the cell style comes from its parent row
        ' or column, and the text style comes from the component. Both owners and both guids are
        ' recorded. The parent's cell-style events and the component's text-style events are
        ' hooked onto this temporary format.
        tmpFormat.TextStyle = Me.pRDbElement.ToolbarFormat(False).TextStyle
        tmpFormat.OwnerElement = Me.pRDbElement
        tmpFormat.CellStyle.OwnerElement = Me.pRDbElement.Parent
        tmpFormat.TextStyle.OwnerElement = Me.pRDbElement
        tmpFormat.AddElementGuid(Me.pRDbElement.Guid)
        tmpFormat.AddElementGuid(Me.pRDbElement.Parent.Guid)
        tmpFormat.OwnerElementCreatedManually = True
        tmpFormat.IsTemporary = True
        CType(Me.pRDbElement.Parent, RDbElement).AddEventsToCellStyle(tmpFormat)
        CType(Me.pRDbElement, RDbElement).AddEventsToTextStyle(tmpFormat)
        tmpFormat.CellFormatIsArtificiallyAttached = True

        formatCatalogCell.Format = tmpFormat
      Else
        formatCatalogCell.Format = Me.pRDbElement.ToolbarFormat(True)
      End If
      formatCatalogCell.ShowFormatTypeArea = False
      formatCatalogCell.Left = 0
      formatCatalogCell.Top = 0
      ' The width follows the panel. pnlFormatContent_SizeChanged keeps it in step later.
      formatCatalogCell.Width = Me.pnlFormatContent.Width
      formatCatalogCell.Height = 32
      formatCatalogCell.HighlightBreakLine = False
      formatCatalogCell.FillImages()
      If TypeOf pRDbElement Is RDCellComponent Then
        formatCatalogCell.DisplayString = Me.pRDbElement.DisplayString
      Else
        formatCatalogCell.DisplayString = ""
      End If
      formatCatalogCell.RestrictBordersAndPadding = True
      formatCatalogCell.RenderContent()
      If TypeOf pRDbElement Is RDCellComponent Then
        formatCatalogCell.setContextMenu(False)
      Else
        formatCatalogCell.setContextMenu(False)
      End If

      ' Disposing a WinForms control removes it from its parent's Controls, so this loop ends with
      ' the panel empty. The old preview is freed rather than just detached.
      Do While Me.pnlFormatContent.Controls.Count > 0
        Me.pnlFormatContent.Controls(0).Dispose()
      Loop
      Me.pnlFormatContent.Controls.Clear()
      Me.pnlFormatContent.Controls.Add(formatCatalogCell)
    Else
      Do While Me.pnlFormatContent.Controls.Count > 0
        Me.pnlFormatContent.Controls(0).Dispose()
      Loop
      Me.pnlFormatContent.Controls.Clear()
      ' Elements that cannot be formatted show only a translated "Not Defined" label.
      Dim tmpLabel As System.Windows.Forms.Label = New System.Windows.Forms.Label
      tmpLabel.Text = RDCommon.GetTextFromBW("912", "Not Defined", "", "", "", "")
      tmpLabel.Left = 0
      tmpLabel.Top = 0
      Me.pnlFormatContent.Controls.Add(tmpLabel)
    End If

  End Sub
#End Region

#Region "general (change in Name and position)"

  Private Sub txtName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtName.KeyDown
    If e.KeyCode = Keys.Enter Then

      ' InitializeBase always sets ReadOnly, so the name becomes editable only after a position
      ' change on a non-column element.
      If Me.txtName.ReadOnly Then Exit Sub

      ' Unchanged text sends no change notification.
      If Me.txtName.Text = Me.pRDbElement.Name Then Exit Sub

      Me.pRDbElement.Name = Me.txtName.Text
      RDReportCommon.OnElementChanged(RDCommon.RedrawMode.InitProperties, Me.pRDbElement, Nothing)

    End If
  End Sub

  Private Sub txtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave

    ' Unlike the Enter path, leaving the box respects the global suppression flag.
    If RDCommon.SuppressEvents Then Exit Sub

    If Me.txtName.ReadOnly Then Exit Sub

    If Me.txtName.Text = Me.pRDbElement.Name Then Exit Sub

    Me.pRDbElement.Name = Me.txtName.Text
    RDReportCommon.OnElementChanged(RDCommon.RedrawMode.InitProperties, Me.pRDbElement, Nothing)
  End Sub

  Private Sub numPosition_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles numPosition.ValueChanged
    Dim hasChangedPosition As Boolean
    ' Ignores the value that InitializeBase assigns from the element itself.
    If Me.InitializingJustNow Then Exit Sub

    Try

      If pRDbElement IsNot Nothing Then
        ' Asks the element to move to the chosen index. The result tells whether the move
        ' happened.
        hasChangedPosition = RDReportCommon.cRDbElement(pRDbElement).ChangeCollectionIndex(Convert.ToInt32(numPosition.Value), True)

        If hasChangedPosition Then
          'DisplayColumnNameTextBox
          If TypeOf pRDbElement Is RDColumn Then
            ' A column's name depends on its position, so it is rebuilt, e.g. moving from 2 to 4
            ' gives "Column 4".
            Me.txtName.Text = RDCommon.GetTextFromBW("016", "Column", "", "", "", "") _
                              & " " & pRDbElement.PositionInCollection.ToString
            Me.txtName.ReadOnly = True
          Else
            Me.txtName.Text = pRDbElement.Name
            Me.txtName.ReadOnly = False
          End If

        Else
          ' If the move is refused, the spinner goes back to the element's real position. Setting
          ' Value raises ValueChanged again, this time with that same position.
          numPosition.Value = RDReportCommon.cRDbElement(pRDbElement).PositionInCollection

        End If

      Else
        Log.Debug.Fail("Element is nothing?", "")

      End If
    Catch ex As Exception
      Log.Debug.Exception(ex, Nothing)
    End Try
  End Sub

  Private Sub pnlFormatContent_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlFormatContent.SizeChanged
    ' While hidden, the preview keeps its old width until the next resize while visible or the
    ' next UpdateFormatView.
    If Me.Visible = False Then Exit Sub

    For Each tmpControl As Windows.Forms.Control In Me.pnlFormatContent.Controls
      If TypeOf tmpControl Is RDFormatCatalogCell Then
        Dim tmpCell As RDFormatCatalogCell = CType(tmpControl, RDFormatCatalogCell)
        tmpCell.Width = Me.pnlFormatContent.Width
        tmpCell.RenderContent()
      End If
    Next tmpControl
  End Sub
#End Region

#Region "xml"
  Public Function PropertiesToXML() As String
    Dim xmlstring As String

    xmlstring = "<PROP>"

    ' Without an element the output is "<PROP><OBJ>NOTHING</OBJ></PROP>".
    If pRDbElement Is Nothing Then
      xmlstring = xmlstring + "<OBJ>NOTHING</OBJ>"
    Else
      ' Values come from the controls, not the element, e.g. <PROP><OBJ type="RDColumn" pos="3"
      ' name="Column 3" dp="" /></PROP>.
      xmlstring = xmlstring + "<OBJ type=""" + CStr(pRDbElement.GetTypeofMe.Name) + """ pos=""" + CStr(Me.numPosition.Text) + """" + " name=""" + CStr(Me.txtName.Text) + """" + " dp=""" + CStr(Me.txtDataProvider.Text) + """ />"
    End If

    xmlstring = xmlstring + "</PROP>"

    PropertiesToXML = xmlstring

  End Function

#End Region

End Class
