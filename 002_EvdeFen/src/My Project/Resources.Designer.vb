Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   Класс ресурсов со строгой типизацией для поиска локализованных строк и т.д.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("EvdeFen.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property ionicons() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("ionicons", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property
        Friend ReadOnly Property fontawesome_webfont() As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("fontawesome_webfont", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property
        Friend ReadOnly Property RG_image_16() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RG_image_16", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property RG_image_32() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("RG_image_32", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property icons_rich() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("icons_rich", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FolderClosed_16x() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FolderClosed_16x", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property FolderOpened_16x() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("FolderOpened_16x", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property PageContent_16x() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PageContent_16x", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sing_down_12() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sing_down_12", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
        Friend ReadOnly Property sing_right_12() As Global.System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("sing_right_12", resourceCulture)
                Return CType(obj, Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
