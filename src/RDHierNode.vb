''' <summary>
''' Holds one node of an RDHierarchy: its key, parent key, value, text, folder flag and level, plus
''' its child nodes in a SortedList keyed by node key. The full constructor fills the children at
''' once by calling back into RDHierarchy.ReadNodes one level deeper, and each child repeats this.
''' The nesting stops once ReadNodes returns an empty list past the hierarchy's start level. Nodes
''' built with the parameterless constructor, as Clone does, have no hierarchy and no children.
''' </summary>
Public Class RDHierNode

   Private pNodeKey As String
   Private pRELATKEY As String
   Private pChavl As String
   Private pCHAVL_EXT As String
   Private pText As String
   Private pNIOBJNM As String
   Private pIS_FOLDER As Boolean
   Private pNodes As SortedList = New SortedList
   ''' <summary>
   ''' Stays -1 for nodes from the parameterless constructor until Level is set.
   ''' </summary>
   Private pLevel As Integer = -1
   Private pHierarchy As RDHierarchy
   Private pHasExpander As Boolean
   Public Sub New()

   End Sub
   Public Sub New(ByVal iHier As RDHierarchy, ByVal iNodekey As String, ByVal iParentKey As String, ByVal ichavl As String, ByVal ichavl_ext As String, ByVal iTxtlg As String, ByVal NIOBJNM As String, ByVal isfolder As Boolean, ByVal ilevel As Integer)
      pNodeKey = iNodekey
      pRELATKEY = iParentKey
      pChavl = ichavl
      pCHAVL_EXT = ichavl_ext
      pText = iTxtlg
      pNIOBJNM = NIOBJNM
      pIS_FOLDER = isfolder
      pLevel = ilevel
      pHierarchy = iHier
      ' Builds the subtree recursively. With Startlevel 2, a level-1 node asks for level 2 and
      ' gets children. Each child asks for level 3, gets an empty list, and the recursion ends.
      pNodes = iHier.ReadNodes(pNodeKey, ilevel + 1)
   End Sub

   Public Property Level() As Integer
      Get
         Return pLevel
      End Get
      Set(ByVal value As Integer)
         pLevel = value
      End Set
   End Property
   Public Property Displaystring() As String
      Get
         ' A Nothing text also compares equal to "" in VB, so both cases fall back to the
         ' characteristic value.
         If pText <> "" Then Return pText
         Return pChavl
      End Get
      Set(ByVal value As String)
         pText = value
      End Set
   End Property
   Public ReadOnly Property Nodes() As SortedList
      Get
         Return pNodes
      End Get
   End Property
   Public ReadOnly Property Dimension() As RDDimension
      Get
         Return Nothing
      End Get
   End Property
   Public Property NodeKey() As String
      Get
         Return pNodeKey
      End Get
      Set(ByVal value As String)
         pNodeKey = value
      End Set
   End Property
   Public Property NodeValue() As String
      Get
         Return pChavl
      End Get
      Set(ByVal value As String)
         pChavl = value
      End Set
   End Property

   Public Property HasExpander() As Boolean
      Get
         Return pHasExpander
      End Get
      Set(ByVal value As Boolean)
         pHasExpander = value
      End Set
   End Property

   Public Property IsLeaf() As Boolean
      Get
         ' Inverse of the folder flag: nodes read with IS_FOLDER "X" are not leaves.
         Return Not pIS_FOLDER
      End Get
      Set(ByVal value As Boolean)
         pIS_FOLDER = Not value
      End Set
   End Property

   ''' <summary>
   ''' Copies only the scalar properties, so the copy has an empty Nodes list and no hierarchy.
   ''' Displaystring copies the computed value, so a node without text gets its characteristic value
   ''' stored as text.
   ''' </summary>
   Public Function Clone() As RDHierNode
      Dim newNode As New RDHierNode
      With newNode
         .NodeKey = NodeKey
         .Displaystring = Displaystring
         .NodeValue = NodeValue
         .HasExpander = HasExpander
         .IsLeaf = IsLeaf
         .Level = Level
      End With
      Return newNode
   End Function
End Class
