#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for MyBlogs.Blogs
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyBlogs
        ''' <summary>
        ''' Each thread gets its own Blogs instance, created the first time that thread reads the
        ''' Blogs property.
        ''' </summary>
        Private blogsProvider As New ThreadSafeObjectProvider(Of Global.MyBlogs.Blogs)

        ''' <summary>
        ''' Returns a MyBlogs.Blogs 
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Public ReadOnly Property Blogs() As Global.MyBlogs.Blogs
            Get
                Return blogsProvider.GetInstance()
            End Get
        End Property

    End Module
End Namespace

#End If
