' Stand-in for the suite's shared images (com.sap.bi.et.common BExSharedImageList, BExIcons, com.sap.bi.common.Ruler RDImageListManager and
' enumHelper.C_RD_IMAGE_List): one image list of blank 16x16 placeholders holding every index the designer uses.
Namespace com.sap.bi.et.common

    ''' <summary>The suite's shared small image list.</summary>
    Public NotInheritable Class BExSharedImageList

        ''' <summary>Named images of the list (the values are indexes into SmallImageList).</summary>
        Public Enum BExImage
            expander = 444
            image = 445
            chart = 446
            changeableareaobject = 447
            fixedareaobject = 448
            onlinetext = 449
            properties = 450
            variables = 451
            undefined = 452
            GeneratedChartImage = 453
            MoveFieldUp = 454
            TextStyle = 455
            CellStyle = 456
        End Enum

        ''' <summary>Number of images: one above the highest index used (C_RD_IMAGE_List.ROW_GREY).</summary>
        Private Const cImageCount As Integer = 465
        ''' <summary>Height of the colour bar at the bottom of a colour command's image.</summary>
        Private Const cColorBarHeight As Integer = 4
        Private Shared mSmallImageList As ImageList

        ''' <summary>The 16x16 image list shared by menus, toolbars and trees.</summary>
        Public Shared ReadOnly Property SmallImageList() As ImageList
            Get
                If mSmallImageList Is Nothing Then
                    Dim lList As New ImageList
                    lList.ColorDepth = ColorDepth.Depth32Bit
                    lList.ImageSize = New Size(16, 16)
                    For lIndex As Integer = 1 To cImageCount
                        lList.Images.Add(New Bitmap(16, 16))
                    Next
                    mSmallImageList = lList
                End If
                Return mSmallImageList
            End Get
        End Property

        ''' <summary>A copy of a named image.</summary>
        Public Shared Function Image(ByVal iImage As BExImage) As Image
            Return SmallImageList.Images(CInt(iImage))
        End Function

        ''' <summary>Paints the colour bar (the bottom rows) of a colour command's image in the given colour.</summary>
        Public Shared Sub RepaintColor(ByVal iImageIndex As Integer, ByVal iColor As Color)
            If iImageIndex < 0 OrElse iImageIndex >= SmallImageList.Images.Count Then Exit Sub
            Dim lImage As New Bitmap(SmallImageList.Images(iImageIndex))
            Using lGraphics As Graphics = Graphics.FromImage(lImage), lBrush As New SolidBrush(iColor)
                lGraphics.FillRectangle(lBrush, 0, lImage.Height - cColorBarHeight, lImage.Width, cColorBarHeight)
            End Using
            SmallImageList.Images(iImageIndex) = lImage
        End Sub

    End Class

    ''' <summary>Image indexes of report designer items (into BExSharedImageList.SmallImageList).</summary>
    Public NotInheritable Class BExIcons
        Public Const RD_ROWPATTERN As Integer = 464
    End Class

End Namespace

Namespace com.sap.bi.common.Ruler

    ''' <summary>Image indexes of the designer's blocks: the indexes of the main menu's section commands.</summary>
    Public NotInheritable Class RDImageListManager
        Public Enum ID
            TBICON_DELETEBLOCK = 118
            BLOCKDYNAMIC = 212
            BLOCKSTATIC = 427
            BLOCKFOOTER = 434
            BLOCKHEADER = 435
        End Enum
    End Class

End Namespace

Namespace com.sap.ip.bi.xl.baseXL.util.enumHelper

    ''' <summary>Image indexes of rows (into the suite's shared small image list).</summary>
    Public Enum C_RD_IMAGE_List
        XLROW = 462
        ROW_GREY = 463
    End Enum

End Namespace
