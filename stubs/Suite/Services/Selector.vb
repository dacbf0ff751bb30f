' Stand-in for the suite's member selector (selector.api and BExSelectorDialog): picks members of a characteristic from the local server's Members folder.
Namespace com.sap.bi.et.selector.api

    ''' <summary>The program that opens the selector.</summary>
    Public Enum SELTCaller
        eDESIFromQuery
    End Enum

    ''' <summary>What the selector lists.</summary>
    Public Enum SELTSelectorType
        eFlatMember
        eFlatHier
    End Enum

    ''' <summary>Which values the selector reads.</summary>
    Public Enum SELTReadMode
        eSelect
    End Enum

    ''' <summary>The selection a selector works on.</summary>
    Public Interface ISelSelectionObject
        Property ReadMode() As SELTReadMode
    End Interface

    ''' <summary>What a selector shows: the characteristic and how it is listed.</summary>
    Public Interface ISelContext
        Property SelectorType() As SELTSelectorType
        ReadOnly Property SelectionObject() As ISelSelectionObject
        ReadOnly Property InfoObject() As String
        ReadOnly Property HierarchyName() As String
    End Interface

    ''' <summary>A picked value: internal key, external key and text.</summary>
    Public Interface ISelFullSelectedValue
        ReadOnly Property ValueLowInt() As String
        ReadOnly Property ValueLowExt() As String
        ReadOnly Property ValueLowText() As String
    End Interface

    ''' <summary>Makes selector contexts.</summary>
    Public NotInheritable Class SELContextFactory

        ''' <summary>A context for the members of iInfoObject.</summary>
        Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iInfoObject As String, ByVal iInfoCube As String) As ISelContext
            Return New SelContext(iInfoObject, "")
        End Function

        ''' <summary>A context for the members of iInfoObject in the hierarchy iHierarchyName.</summary>
        Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iInfoObject As String, ByVal iInfoCube As String, ByVal iHierarchyName As String, ByVal iHierarchyVersion As String, ByVal iKeyDate As DateTime, ByVal iReserved1 As String, ByVal iReserved2 As String) As ISelContext
            Return New SelContext(iInfoObject, iHierarchyName)
        End Function

    End Class

    ''' <summary>A selector context that is its own selection object.</summary>
    Friend Class SelContext
        Implements ISelContext, ISelSelectionObject

        Private mInfoObject As String
        Private mHierarchyName As String
        Private mSelectorType As SELTSelectorType
        Private mReadMode As SELTReadMode

        Public Sub New(ByVal iInfoObject As String, ByVal iHierarchyName As String)
            mInfoObject = iInfoObject
            mHierarchyName = iHierarchyName
        End Sub

        Public Property SelectorType() As SELTSelectorType Implements ISelContext.SelectorType
            Get
                Return mSelectorType
            End Get
            Set(ByVal iValue As SELTSelectorType)
                mSelectorType = iValue
            End Set
        End Property

        Public ReadOnly Property SelectionObject() As ISelSelectionObject Implements ISelContext.SelectionObject
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property InfoObject() As String Implements ISelContext.InfoObject
            Get
                Return mInfoObject
            End Get
        End Property

        Public ReadOnly Property HierarchyName() As String Implements ISelContext.HierarchyName
            Get
                Return mHierarchyName
            End Get
        End Property

        Public Property ReadMode() As SELTReadMode Implements ISelSelectionObject.ReadMode
            Get
                Return mReadMode
            End Get
            Set(ByVal iValue As SELTReadMode)
                mReadMode = iValue
            End Set
        End Property

    End Class

    ''' <summary>A member of the members file: internal key, external key and text.</summary>
    Friend Class SelFullSelectedValue
        Implements ISelFullSelectedValue

        Private mInt As String
        Private mExt As String
        Private mText As String

        Public Sub New(ByVal iInt As String, ByVal iExt As String, ByVal iText As String)
            mInt = iInt
            mExt = iExt
            mText = iText
        End Sub

        Public ReadOnly Property ValueLowInt() As String Implements ISelFullSelectedValue.ValueLowInt
            Get
                Return mInt
            End Get
        End Property

        Public ReadOnly Property ValueLowExt() As String Implements ISelFullSelectedValue.ValueLowExt
            Get
                Return mExt
            End Get
        End Property

        Public ReadOnly Property ValueLowText() As String Implements ISelFullSelectedValue.ValueLowText
            Get
                Return mText
            End Get
        End Property

    End Class

End Namespace

Namespace com.sap.bi.et.selector.BExSelectorDialog

    ''' <summary>
    ''' The member selector: lists the members the server holds for the context's characteristic
    ''' (Members\&lt;InfoObject&gt;.tsv in the server folder, lines "internal TAB external TAB text").
    ''' </summary>
    Public Class SelUIDialog
        Inherits Form

#Region "Declarations"
        Private mContext As com.sap.bi.et.selector.api.ISelContext
        Private mSelections As List(Of com.sap.bi.et.selector.api.ISelFullSelectedValue)
        Private mList As New ListView
#End Region

#Region "Properties"
        ''' <summary>What the selector shows.</summary>
        Public Property SelectorContext() As com.sap.bi.et.selector.api.ISelContext
            Get
                Return mContext
            End Get
            Set(ByVal iValue As com.sap.bi.et.selector.api.ISelContext)
                mContext = iValue
            End Set
        End Property

        ''' <summary>The picked members after ShowSelector returned True, else Nothing.</summary>
        Public ReadOnly Property Selections() As List(Of com.sap.bi.et.selector.api.ISelFullSelectedValue)
            Get
                Return mSelections
            End Get
        End Property
#End Region

#Region "Dialog"
        Public Sub New()
            Dim lOK As New Button
            Dim lCancel As New Button
            Size = New Size(420, 400)
            StartPosition = FormStartPosition.CenterParent
            MinimizeBox = False
            MaximizeBox = False
            ShowInTaskbar = False
            mList.View = View.Details
            mList.FullRowSelect = True
            mList.HideSelection = False
            mList.Columns.Add("Key", 120)
            mList.Columns.Add("Text", 250)
            mList.SetBounds(8, 8, 396, 320)
            mList.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            lOK.Text = "OK"
            lOK.DialogResult = DialogResult.OK
            lOK.SetBounds(248, 336, 75, 24)
            lOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            lCancel.Text = "Cancel"
            lCancel.DialogResult = DialogResult.Cancel
            lCancel.SetBounds(329, 336, 75, 24)
            lCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            Controls.AddRange(New Control() {mList, lOK, lCancel})
            AcceptButton = lOK
            CancelButton = lCancel
            AddHandler mList.DoubleClick, AddressOf List_DoubleClick
        End Sub

        ''' <summary>Shows the members of the context's characteristic; True when the user picked at least one.</summary>
        Public Function ShowSelector() As Boolean
            Dim lFile As String = Path.Combine(Path.Combine(com.sap.bi.et.Communication.LocalServer.Folder, "Members"), mContext.InfoObject & ".tsv")
            mSelections = Nothing
            mList.Items.Clear()
            If mContext.SelectorType = com.sap.bi.et.selector.api.SELTSelectorType.eFlatHier Then
                Text = "Select Values for " & mContext.InfoObject & " (" & mContext.HierarchyName & ")"
            Else
                Text = "Select Values for " & mContext.InfoObject
            End If
            If File.Exists(lFile) Then
                For Each lLine As String In File.ReadAllLines(lFile)
                    Dim lParts() As String = lLine.Split(ControlChars.Tab)
                    If lParts.Length >= 3 Then
                        Dim lItem As ListViewItem = mList.Items.Add(lParts(1))
                        lItem.SubItems.Add(lParts(2))
                        lItem.Tag = New com.sap.bi.et.selector.api.SelFullSelectedValue(lParts(0), lParts(1), lParts(2))
                    End If
                Next
            End If
            If ShowDialog() <> DialogResult.OK OrElse mList.SelectedItems.Count = 0 Then Return False
            mSelections = New List(Of com.sap.bi.et.selector.api.ISelFullSelectedValue)
            For Each lItem As ListViewItem In mList.SelectedItems
                mSelections.Add(CType(lItem.Tag, com.sap.bi.et.selector.api.ISelFullSelectedValue))
            Next
            Return True
        End Function

        Private Sub List_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            If mList.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
        End Sub
#End Region

    End Class

End Namespace
