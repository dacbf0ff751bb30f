' Stand-in for the Syncfusion grid's cell styles (Syncfusion.Windows.Forms.Grid.GridStyleInfo and its parts, base styles).

Namespace Syncfusion.Windows.Forms.Grid

    ''' <summary>
    ''' The look and content of one cell (or of a base style). Unset values come from the base styles.
    ''' Changes are reported to the grid that owns the cell.
    ''' </summary>
    Public Class GridStyleInfo
        Inherits Syncfusion.Styles.StyleInfoBase

#Region "Fields"
        Private mOwner As GridModel
        Private mBackColor As Color = Color.Empty
        Private mTextColor As Color = Color.Empty
        Private mTag As Object
        Private mText As String = ""
        Private mCellType As String
        Private mControl As Control
        Private mFont As GridFontInfo
        Private mInterior As Syncfusion.Drawing.BrushInfo
        Private mBorders As GridBordersInfo
        Private mVerticalAlignment As GridVerticalAlignment?
        Private mHorizontalAlignment As GridHorizontalAlignment?
        Private mReadOnly As Boolean
        Private mBaseStyle As String
        Private mImageList As ImageList
        Private mBorderMargins As GridMarginsInfo
        Private mDescription As String = ""
        Private mEnabled As Boolean = True
        Private mUpdateCount As Integer
        Private mRow, mCol As Integer
#End Region

        ''' <summary>A style that belongs to no grid.</summary>
        Public Sub New()
        End Sub

        ''' <summary>The grid model this cell style reports its changes to.</summary>
        Friend Property Owner() As GridModel
            Get
                Return mOwner
            End Get
            Set(ByVal value As GridModel)
                mOwner = value
            End Set
        End Property

        ''' <summary>Row and column of this cell in its grid.</summary>
        Friend Sub SetPosition(ByVal iRow As Integer, ByVal iCol As Integer)
            mRow = iRow
            mCol = iCol
        End Sub

        Friend ReadOnly Property RowIndex() As Integer
            Get
                Return mRow
            End Get
        End Property

        Friend ReadOnly Property ColIndex() As Integer
            Get
                Return mCol
            End Get
        End Property

        ''' <summary>Tells the owning grid that the cell changed (iLayout: hosted controls must be placed again).</summary>
        Friend Sub Changed(ByVal iLayout As Boolean)
            If mOwner IsNot Nothing AndAlso mUpdateCount = 0 Then mOwner.OnStyleChanged(Me, iLayout)
        End Sub

#Region "Properties"
        ''' <summary>Back colour (Empty: from the base style).</summary>
        Public Property BackColor() As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal value As Color)
                mBackColor = value
                Changed(False)
            End Set
        End Property

        ''' <summary>Text colour (Empty: default).</summary>
        Public Property TextColor() As Color
            Get
                Return mTextColor
            End Get
            Set(ByVal value As Color)
                mTextColor = value
                Changed(False)
            End Set
        End Property

        ''' <summary>Any object the program stores with the cell.</summary>
        Public Property Tag() As Object
            Get
                Return mTag
            End Get
            Set(ByVal value As Object)
                mTag = value
            End Set
        End Property

        ''' <summary>Text shown in the cell.</summary>
        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = If(value, "")
                Changed(False)
            End Set
        End Property

        ''' <summary>Kind of cell: "Static", "Control", "PushButton", "Header", ... (Nothing: from the base style).</summary>
        Public Property CellType() As String
            Get
                Return mCellType
            End Get
            Set(ByVal value As String)
                mCellType = value
                Changed(True)
            End Set
        End Property

        ''' <summary>The control shown in the cell when CellType is "Control".</summary>
        Public Property Control() As Control
            Get
                Return mControl
            End Get
            Set(ByVal value As Control)
                mControl = value
                If mOwner IsNot Nothing Then mOwner.OnControlAssigned(Me, value)
                Changed(True)
            End Set
        End Property

        ''' <summary>Font of the text; its parts can be set one by one.</summary>
        Public ReadOnly Property Font() As GridFontInfo
            Get
                If mFont Is Nothing Then mFont = New GridFontInfo(Me)
                Return mFont
            End Get
        End Property

        ''' <summary>Background brush (Nothing: from the base style).</summary>
        Public Property Interior() As Syncfusion.Drawing.BrushInfo
            Get
                Return mInterior
            End Get
            Set(ByVal value As Syncfusion.Drawing.BrushInfo)
                mInterior = value
                Changed(False)
            End Set
        End Property

        ''' <summary>The four borders of the cell.</summary>
        Public ReadOnly Property Borders() As GridBordersInfo
            Get
                If mBorders Is Nothing Then mBorders = New GridBordersInfo(Me)
                Return mBorders
            End Get
        End Property

        Public Property VerticalAlignment() As GridVerticalAlignment
            Get
                Return mVerticalAlignment.GetValueOrDefault(GridVerticalAlignment.Top)
            End Get
            Set(ByVal value As GridVerticalAlignment)
                mVerticalAlignment = value
                Changed(False)
            End Set
        End Property

        Public Property HorizontalAlignment() As GridHorizontalAlignment
            Get
                Return mHorizontalAlignment.GetValueOrDefault(GridHorizontalAlignment.Left)
            End Get
            Set(ByVal value As GridHorizontalAlignment)
                mHorizontalAlignment = value
                Changed(False)
            End Set
        End Property

        ''' <summary>Whether the cell can be edited (the grid edits nothing).</summary>
        Public Property [ReadOnly]() As Boolean
            Get
                Return mReadOnly
            End Get
            Set(ByVal value As Boolean)
                mReadOnly = value
            End Set
        End Property

        ''' <summary>Name of the base style this style falls back on.</summary>
        Public Property BaseStyle() As String
            Get
                Return mBaseStyle
            End Get
            Set(ByVal value As String)
                mBaseStyle = value
            End Set
        End Property

        ''' <summary>Images for the cell.</summary>
        Public Property ImageList() As ImageList
            Get
                Return mImageList
            End Get
            Set(ByVal value As ImageList)
                mImageList = value
            End Set
        End Property

        ''' <summary>Inset of a cell button from the cell's edges.</summary>
        Public ReadOnly Property BorderMargins() As GridMarginsInfo
            Get
                If mBorderMargins Is Nothing Then mBorderMargins = New GridMarginsInfo(Me)
                Return mBorderMargins
            End Get
        End Property

        ''' <summary>Caption of a PushButton cell.</summary>
        Public Property Description() As String
            Get
                Return mDescription
            End Get
            Set(ByVal value As String)
                mDescription = If(value, "")
                Changed(False)
            End Set
        End Property

        ''' <summary>False: the cell cannot be clicked, selected or activated.</summary>
        Public Property Enabled() As Boolean
            Get
                Return mEnabled
            End Get
            Set(ByVal value As Boolean)
                mEnabled = value
            End Set
        End Property
#End Region

#Region "Update"
        ''' <summary>Holds change reports until EndUpdate.</summary>
        Public Sub BeginUpdate()
            mUpdateCount += 1
        End Sub

        ''' <summary>Ends BeginUpdate and reports the cell as changed.</summary>
        Public Sub EndUpdate()
            If mUpdateCount > 0 Then mUpdateCount -= 1
            Changed(True)
        End Sub
#End Region

#Region "Effective values (this style, then its base styles)"
        ''' <summary>Raw values for the painting of the grid.</summary>
        Friend ReadOnly Property HasFont() As Boolean
            Get
                Return mFont IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property HasBorders() As Boolean
            Get
                Return mBorders IsNot Nothing
            End Get
        End Property

        Friend ReadOnly Property RawVerticalAlignment() As GridVerticalAlignment?
            Get
                Return mVerticalAlignment
            End Get
        End Property

        Friend ReadOnly Property RawHorizontalAlignment() As GridHorizontalAlignment?
            Get
                Return mHorizontalAlignment
            End Get
        End Property

        Friend ReadOnly Property RawMargins() As GridMarginsInfo
            Get
                Return mBorderMargins
            End Get
        End Property
#End Region

    End Class

    ''' <summary>
    ''' The font parts of a style; unset parts come from the base styles.
    ''' </summary>
    Public Class GridFontInfo
        Private mStyle As GridStyleInfo
        Private mFacename As String
        Private mSize As Single
        Private mFontStyle As FontStyle?

        Friend Sub New(ByVal iStyle As GridStyleInfo)
            mStyle = iStyle
        End Sub

        Public Property Bold() As Boolean
            Get
                Return (mFontStyle.GetValueOrDefault() And FontStyle.Bold) <> 0
            End Get
            Set(ByVal value As Boolean)
                Dim lStyle As FontStyle = mFontStyle.GetValueOrDefault() And Not FontStyle.Bold
                If value Then lStyle = lStyle Or FontStyle.Bold
                mFontStyle = lStyle
                mStyle.Changed(False)
            End Set
        End Property

        ''' <summary>Family name (Nothing: from the base style).</summary>
        Public Property Facename() As String
            Get
                Return mFacename
            End Get
            Set(ByVal value As String)
                mFacename = value
                mStyle.Changed(False)
            End Set
        End Property

        ''' <summary>Size in points (0: from the base style).</summary>
        Public Property Size() As Single
            Get
                Return mSize
            End Get
            Set(ByVal value As Single)
                mSize = value
                mStyle.Changed(False)
            End Set
        End Property

        Public Property FontStyle() As FontStyle
            Get
                Return mFontStyle.GetValueOrDefault()
            End Get
            Set(ByVal value As FontStyle)
                mFontStyle = value
                mStyle.Changed(False)
            End Set
        End Property

        Friend ReadOnly Property RawFontStyle() As FontStyle?
            Get
                Return mFontStyle
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One border line of a cell.
    ''' </summary>
    Public Class GridBorder
        Private mStyle As GridBorderStyle

        Public Sub New(ByVal iStyle As GridBorderStyle)
            mStyle = iStyle
        End Sub

        Public ReadOnly Property Style() As GridBorderStyle
            Get
                Return mStyle
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The four borders of a cell (Nothing: grid line or base style).
    ''' </summary>
    Public Class GridBordersInfo
        Friend Sub New(ByVal iStyle As GridStyleInfo)
        End Sub

        Public Property Top As GridBorder
        Public Property Bottom As GridBorder
        Public Property Left As GridBorder
        Public Property Right As GridBorder
    End Class

    ''' <summary>
    ''' Margins in pixels.
    ''' </summary>
    Public Class GridMarginsInfo
        Friend Sub New(ByVal iStyle As GridStyleInfo)
        End Sub

        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Left As Integer
        Public Property Right As Integer
    End Class

    ''' <summary>
    ''' A named style that cells fall back on ("Standard", "Header", "Row Header", "Column Header").
    ''' </summary>
    Public Class GridBaseStyle
        Private mName As String = ""
        Private mStyleInfo As New GridStyleInfo()

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Public ReadOnly Property StyleInfo() As GridStyleInfo
            Get
                Return mStyleInfo
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The grid's base styles by name.
    ''' </summary>
    Public Class GridBaseStylesMap
        Private mStyles As New Dictionary(Of String, GridBaseStyle)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>Adds or replaces the styles by their names.</summary>
        Public Sub AddRange(ByVal iStyles As GridBaseStyle())
            For Each lStyle As GridBaseStyle In iStyles
                mStyles(lStyle.Name) = lStyle
            Next
        End Sub

        ''' <summary>The style named iName, or Nothing.</summary>
        Friend Function Find(ByVal iName As String) As GridStyleInfo
            Dim lStyle As GridBaseStyle = Nothing
            If iName IsNot Nothing AndAlso mStyles.TryGetValue(iName, lStyle) Then Return lStyle.StyleInfo
            Return Nothing
        End Function
    End Class

End Namespace
