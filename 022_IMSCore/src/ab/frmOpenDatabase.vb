Imports IMSCore
Namespace Global.ab
Partial Class frmOpenDatabase

End Class
End Namespace
