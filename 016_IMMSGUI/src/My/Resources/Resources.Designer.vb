Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The program's images and icons (blank placeholders), read from Resources.resx.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("IMMSGUI.Resources", GetType(Resources).Assembly)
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

        Friend ReadOnly Property Alerts() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Alerts", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BackingUpDatabase() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("BackingUpDatabase", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Communicating() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Communicating", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Emulating() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Emulating", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ETHelp() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("ETHelp", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Gear() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Gear", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IMMS31() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("IMMS31", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Ready() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Ready", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RestoringDatabase() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("RestoringDatabase", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SavingData() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("SavingData", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property SplashGradient3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SplashGradient3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property viewcomhistory() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("viewcomhistory", resourceCulture), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
