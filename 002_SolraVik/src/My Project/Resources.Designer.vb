Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly typed resource class for the images of My Project\Resources.resx.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SolraVik.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Len1() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Len1", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Integral() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Integral", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Maximum() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Maximum", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Avg() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Avg", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Inertia() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Inertia", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property CG() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("CG", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property FillF() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("FillF", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Asym() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Asym", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Cells() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Cells", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SampleLength() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("SampleLength", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property First() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("First", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Last() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Last", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Minimum() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Minimum", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property CovSWS() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("CovSWS", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property k_timer_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("k_timer_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Channels() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Channels", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ok_icon_contrast() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok_icon_contrast", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Actions_dialog_ok_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Actions_dialog_ok_icon", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Dock() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Dock", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Undock() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Undock", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _125() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_125", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Maximize2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Maximize2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Close() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Close", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteHS", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property plus_white() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("plus_white", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property minus_white() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("minus_white", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property geolocation() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("geolocation", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Photos_icon_big() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Photos_icon_big", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EmptyImage() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EmptyImage", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
