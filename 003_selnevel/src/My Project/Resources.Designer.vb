Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The strongly typed access to Resources.resx: the ribbon XML and its images.
    ''' </summary>
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("selnevel.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property rib() As String
            Get
                Return ResourceManager.GetString("rib")
            End Get
        End Property

        Friend ReadOnly Property 打印() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("打印"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 添加() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("添加"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 修改() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("修改"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 下载模板() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("下载模板"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 模板订制() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("模板订制"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 关于票据大师() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("关于票据大师"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 帮助() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("帮助"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
