Option Explicit On
Option Strict On

Public Module EmuDeclarations

    'Constants
    Public Const PI As Double = 3.14159265359
    ''' <summary>
    ''' This tolerance is applied to each axis separately in ArePointsEqual.
    ''' </summary>
    Public Const FUZZ_EQUALITY As Double = 0.0005

    ''' <summary>
    ''' Alpha 45 of 255 gives a faint selection fill, while alpha 185 makes the border more opaque.
    ''' </summary>
    Public COL_SELECTED As Color = Color.FromArgb(45, Color.Yellow)
    Public COL_SELECTED_BORDER As Color = Color.FromArgb(185, Color.Yellow)
    Public PATH_SELECTED_WIDTH As Single = 1.5

    ''determine if 2 points are equal (within an extremely small tolerance
    ''since we are dealing with floats when doing painted point comparisons
    Public Function ArePointsEqual(ByVal pt1 As PointF, ByVal pt2 As PointF) As Boolean
        ' Both axis differences must be within the tolerance. Example: (1.0, 2.0) and (1.0004,
        ' 2.0) are equal, but (1.001, 2.0) is not.
        Dim decX As Decimal = CType(Math.Abs(pt2.X - pt1.X), Decimal)
        Dim decY As Decimal = CType(Math.Abs(pt2.Y - pt1.Y), Decimal)
        If decX <= FUZZ_EQUALITY Then
            ' it's approximately equal so we are the same

            If decY <= FUZZ_EQUALITY Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Enum eGraphicStyleFillType As Integer
        eFillTypeNone = 0
        eFillTypeSolid = 1
        eFillTypeLinearGradient = 2
        eFillTypePathGradient = 3
        eFillTypeTexture = 4
    End Enum


    Public Enum eGraphicsLinearGradientDirection
        eBySystemEnum = 0
        eByPoints = 1
    End Enum

    Public Enum eGraphicsSpecialBlendIdentifier As Integer
        eNone = 0
        eSigmaBellShape = 1
        eTriangleShape = 2
    End Enum

End Module
