' Stands in for DevExpress.XtraEditors: the repository items (editor settings) of grid columns and bar items.
Namespace DevExpress.XtraEditors.Repository
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Public Property Name As String
        Public Property AutoHeight As Boolean = True

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Public Property SizeMode As Controls.PictureSizeMode
        ''' <summary>
        ''' This is only stored, so an empty picture cell shows nothing, unlike DevExpress, which
        ''' shows this text.
        ''' </summary>
        Public Property NullText As String
    End Class

    Public Class RepositoryItemMarqueeProgressBar
        Inherits RepositoryItem
    End Class

    Public Class RepositoryItemCollection
        Inherits List(Of RepositoryItem)

        ' Add("PictureEdit") adds a new RepositoryItemPictureEdit.
        Public Overloads Function Add(editorName As String) As RepositoryItem
            Dim r As RepositoryItem = Activator.CreateInstance(GetType(RepositoryItem).Assembly.GetType(GetType(RepositoryItem).FullName & editorName))
            Add(r)
            Return r
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum PictureSizeMode
        Clip
        Stretch
        Zoom
        Squeeze
    End Enum
End Namespace
