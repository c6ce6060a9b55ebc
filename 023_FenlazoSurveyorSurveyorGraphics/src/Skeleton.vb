Public Class ctlMapZoom
    Inherits System.Windows.Forms.UserControl
End Class
Public Class ctlMapDynamicTbar
    Inherits System.Windows.Forms.UserControl
End Class
Namespace Global.SMGridHelper
    Public Class GridLayoutHelper
    End Class
End Namespace
