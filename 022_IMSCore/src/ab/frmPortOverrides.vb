Imports IMSCore
Namespace Global.ab
Partial Class frmPortOverrides

End Class
End Namespace
