''' <summary>
''' Describes one translatable resource entry: its resource name, original string and per-language
''' text, set through the constructor method and read back per language through stringValue.
''' </summary>
Public Interface ITranslation
''' <summary>
''' An ordinary interface method, not a real constructor; any language left out defaults to the
''' literal "N/A".
''' </summary>
Sub constructor(ByVal resourceName As String, ByVal originalString As String, ByVal english As String, Optional ByVal korean As String = "N/A", Optional ByVal spanish As String = "N/A", Optional ByVal german As String = "N/A", Optional ByVal italian As String = "N/A", Optional ByVal chinese As String = "N/A", Optional ByVal french As String = "N/A", Optional ByVal hungarian As String = "N/A", Optional ByVal russian As String = "N/A")

Property resourceName() As String
Property originalString() As String
Property english() As String
Property korean() As String
Property spanish() As String
Property german() As String
Property italian() As String
Property chinese() As String
Property french() As String
Property hungarian() As String
Property russian() As String

Function stringValue(Optional ByVal lang As translationLanguage = translationLanguage.english) As Object
End Interface

Public Enum translationLanguage
    english
    korean
    spanish
    german
    italian
    chinese
    french
    ''' <summary>
    ''' Values count from zero, so unset is 7, hungarian 8 and russian 9.
    ''' </summary>
    unset
    hungarian
    russian
End Enum
