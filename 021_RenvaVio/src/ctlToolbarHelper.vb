' Exposes the ImgListMain image list to callers through a read-only property.
Option Compare Text
Public Class ctlToolbarHelper

    Public ReadOnly Property ImagListReference() As ImageList
        Get
            Return ImgListMain
        End Get
    End Property

End Class
