' Stands in for DevExpress.Utils, DevExpress.Images, DevExpress.Data, DevExpress.Skins, DevExpress.UserSkins and DevExpress.LookAndFeel.
Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Enum FormatType
        None
        ''' <summary>
        ''' Only None and DateTime exist here; DevExpress also has Numeric and Custom.
        ''' </summary>
        DateTime
    End Enum

    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
    End Class

    Public Class Images
        Inherits List(Of Image)
        Private ReadOnly keys As New Dictionary(Of Integer, String)

        Public Sub SetKeyName(index As Integer, name As String)
            keys(index) = name
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Private stream As ImageCollectionStreamer
        Public ReadOnly Property Images As New Images

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return stream
            End Get
            Set(value As ImageCollectionStreamer)
                stream = value
                Images.Clear()
                Images.AddRange(value.Images)
            End Set
        End Property

        Public Sub InsertGalleryImage(name As String, path As String, image As Image, index As Integer)
            Images.Insert(index, image)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    <TypeConverter(GetType(ImageCollectionStreamerConverter))>
    Public Class ImageCollectionStreamer
        Public ReadOnly Property Images As New List(Of Image)
    End Class

    ' Reads the resx bytes: a PNG strip of 16 px wide images.
    Public Class ImageCollectionStreamerConverter
        Inherits TypeConverter

        Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
            Dim s As New ImageCollectionStreamer
            Using b As New Bitmap(New IO.MemoryStream(CType(value, Byte())))
                For x = 0 To b.Width - 16 Step 16
                    s.Images.Add(b.Clone(New Rectangle(x, 0, 16, b.Height), b.PixelFormat))
                Next
            End Using
            Return s
        End Function
    End Class
End Namespace

Namespace DevExpress.Images
    ' The icon gallery is not available: every image is a blank 16x16 placeholder.
    Public Class ImageResourceCache
        Public Shared ReadOnly Property [Default] As New ImageResourceCache

        Public Function GetImage(path As String) As Image
            Return New Bitmap(16, 16)
        End Function
    End Class
End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum

    Public Enum SummaryItemType
        ''' <summary>
        ''' Only None and Count exist, and the footer shows only Count, where DevExpress also offers
        ''' Sum, Min, Max and Average.
        ''' </summary>
        None
        Count
    End Enum
End Namespace

' No skins exist here: the default look is kept.
Namespace DevExpress.Skins
    Public Class SkinManager
        Public Shared Sub EnableFormSkins()
        End Sub
    End Class
End Namespace

Namespace DevExpress.UserSkins
    Public Class BonusSkins
        Public Shared Sub Register()
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Class UserLookAndFeel
        Public Property SkinName As String
    End Class

    Public Class DefaultLookAndFeel
        Inherits Component
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
    End Class
End Namespace
