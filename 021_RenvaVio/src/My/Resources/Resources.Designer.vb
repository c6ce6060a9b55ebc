Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>The images of RenvaVio's screens (blank placeholders).</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("RenvaVio.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property bakimage() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("bakimage", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property etdependent() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("etdependent", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property etsourceparent() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("etsourceparent", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property logimage() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("logimage", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property node_collapsed() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("node_collapsed", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property node_expanded() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("node_expanded", resourceCulture), System.Drawing.Icon)
            End Get
        End Property

    End Module
End Namespace
