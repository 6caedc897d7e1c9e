Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The program's images (My Project/Resources.resx; blank placeholders).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SeldaVex.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property Emergency_False() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Emergency_False", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Emergency_True() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Emergency_True", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ExpandArrow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExpandArrow", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Previous() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Previous", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Reset_False() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Reset_False", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Reset_True() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Reset_True", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Start_False() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Start_False", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Start_True() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Start_True", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _Next() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_Next", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property check() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("check", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property excl() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("excl", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property img_off() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("img_off", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property img_on() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("img_on", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property play_flat() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("play_flat", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tshadowdown() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tshadowdown", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tshadowdownleft() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tshadowdownleft", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tshadowdownright() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tshadowdownright", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tshadowright() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tshadowright", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tshadowtopright() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tshadowtopright", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property warning() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("warning", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
