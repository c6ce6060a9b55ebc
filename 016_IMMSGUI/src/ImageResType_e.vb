''' <summary>
''' Distinguishes whether an image resource is a bitmap or an icon.
''' </summary>
Public Enum ImageResType_e
    Bitmap
    Icon
End Enum
