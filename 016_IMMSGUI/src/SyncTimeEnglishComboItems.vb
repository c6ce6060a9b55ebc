' Supplies combo box items for an enum, SyncInterval_e unless EnumType is changed: Values copies
' Enum.GetValues into an Object array and Text takes Enum.GetNames with underscores turned into
' spaces.
Option Explicit On

Imports GenericCommManager
Public Class SyncTimeEnglishComboItems
    Implements IEnumComboItems

    Private _enumType As Type = GetType(mdlDeclarations.SyncInterval_e)

    Public Property EnumType() As System.Type Implements IEnumComboItems.EnumType
        Get
            Return _enumType
        End Get
        Set(ByVal Value As Type)
            _enumType = Value
        End Set
    End Property

    Public ReadOnly Property Values() As Object() Implements IEnumComboItems.Values
        Get
            Dim enumValues As Array = System.Enum.GetValues(_enumType)
            Dim result(enumValues.Length - 1) As Object
            Array.Copy(enumValues, result, enumValues.Length)
            Return result
        End Get
    End Property

    Public ReadOnly Property Text() As String() Implements IEnumComboItems.Text
        Get
            Dim ocall() As String = System.Enum.GetNames(_enumType)

            ' Names and values come back in matching order, so entry i of Text labels entry i of
            ' Values; a name written A_B shows as A B.
            For i As Integer = 0 To ocall.GetUpperBound(0)
                ocall(i) = ocall(i).Replace("_", " ")
            Next

            Return ocall
        End Get
    End Property
End Class
