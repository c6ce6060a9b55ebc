' Defines one translatable string holding a text for each supported language. It also defines the
' string-keyed map of these entries that MapSharedTranslator deserializes from disk. Both types
' are serializable, so the whole map can be written and read back with a binary formatter. Entries
' are filled through the constructor method, read per language through stringValue, and found by
' key in TranslationMan.
Imports L337Toolkit, ITranslation, System.Collections.Generic, System.Runtime.Serialization
<Serializable()> _
Public Class TranslationItem
    Implements ITranslation.ITranslation

    ''' <summary>
    ''' Every text starts as an empty string rather than Nothing, so a language never assigned
    ''' returns an empty string from stringValue. GetStringMap treats that like a missing value and
    ''' appends "error".
    ''' </summary>
    Private _chinese As String = "", _english As String = "", _italian As String = "", _korean As String = "" _
                        , _resourceName As String = "", _spanish As String = "", _german As String = "" _
                        , _french As String = "", _hungarian As String = "", _russian As String = "", _originalstring As String = ""
    Private _id As Integer

    Public Property ID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Public Property chinese() As String Implements ITranslation.ITranslation.chinese
        Get
            Return _chinese
        End Get
        Set(ByVal value As String)
            _chinese = value
        End Set
    End Property

    Public Property english() As String Implements ITranslation.ITranslation.english
        Get
            Return _english
        End Get
        Set(ByVal value As String)
            _english = value
        End Set
    End Property

    Public Property german() As String Implements ITranslation.ITranslation.german
        Get
            Return _german
        End Get
        Set(ByVal value As String)
            _german = value
        End Set
    End Property

    Public Property italian() As String Implements ITranslation.ITranslation.italian
        Get
            Return _italian
        End Get
        Set(ByVal value As String)
            _italian = value
        End Set
    End Property

    Public Property korean() As String Implements ITranslation.ITranslation.korean
        Get
            Return _korean
        End Get
        Set(ByVal value As String)
            _korean = value
        End Set
    End Property

    Public Property originalString() As String Implements ITranslation.ITranslation.originalString
        Get
            Return _originalstring
        End Get
        Set(ByVal value As String)
            _originalstring = value
        End Set
    End Property

    Public Property resourceName() As String Implements ITranslation.ITranslation.resourceName
        Get
            Return _resourceName
        End Get
        Set(ByVal value As String)
            _resourceName = value
        End Set
    End Property

    Public Property spanish() As String Implements ITranslation.ITranslation.spanish
        Get
            Return _spanish
        End Get
        Set(ByVal value As String)
            _spanish = value
        End Set
    End Property

    Public Property french() As String Implements ITranslation.ITranslation.french
        Get
            Return _french
        End Get
        Set(ByVal value As String)
            _french = value
        End Set
    End Property

    Public Property hungarian() As String Implements ITranslation.ITranslation.hungarian
        Get
            Return _hungarian
        End Get
        Set(ByVal value As String)
            _hungarian = value
        End Set
    End Property

    Public Property russian() As String Implements ITranslation.ITranslation.russian
        Get
            Return _russian
        End Get
        Set(ByVal value As String)
            _russian = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the language enum to the matching property. Any value without a case, including numbers
    ''' outside the defined members, falls back to english. The Catch path does the same after
    ''' handing the exception to the handler. The result is typed Object, so GetValueFromHash
    ''' converts it with CStr.
    ''' </summary>
    Public Function stringValue(Optional ByVal lang As translationLanguage = translationLanguage.english) As Object Implements ITranslation.ITranslation.stringValue
        Try
            Select Case lang
                Case translationLanguage.english
                    Return english
                Case translationLanguage.korean
                    Return korean
                Case translationLanguage.spanish
                    Return spanish
                Case translationLanguage.german
                    Return german
                Case translationLanguage.italian
                    Return italian
                Case translationLanguage.chinese
                    Return chinese
                Case translationLanguage.french
                    Return french
                Case translationLanguage.hungarian
                    Return hungarian
                Case translationLanguage.russian
                    Return russian
                Case Else
                    Return english
            End Select
        Catch ex As Exception
            Dim _unEx As New UnexpectedExceptionHandler("I18n")
            _unEx.HandleException(ex, True)
            Return english
        End Try
    End Function

    ''' <summary>
    ''' This is an ordinary method, not a real constructor, so it is called on an item that already
    ''' exists. It overwrites resourceName, originalString and all nine language texts. Languages
    ''' left out become "N/A", which is not empty, so GetStringMap returns "N/A" for them rather
    ''' than the error text. The parameter order puts span before germ, unlike the order of the
    ''' assignments below.
    ''' </summary>
    Public Sub constructor(ByVal resourceName As String, ByVal originalString As String, ByVal eng As String, Optional ByVal kor As String = "N/A" _
                           , Optional ByVal span As String = "N/A", Optional ByVal germ As String = "N/A" _
                           , Optional ByVal ital As String = "N/A" _
                           , Optional ByVal chin As String = "N/A" _
                           , Optional ByVal fren As String = "N/A" _
                           , Optional ByVal hung As String = "N/A" _
                           , Optional ByVal russ As String = "N/A") Implements ITranslation.ITranslation.constructor
        Me.resourceName = resourceName
        Me.originalString = originalString
        english = eng
        korean = kor
        italian = ital
        german = germ
        chinese = chin
        spanish = span
        french = fren
        hungarian = hung
        russian = russ

    End Sub

End Class
<Serializable()> _
    Public Class TranslationMan : Inherits Dictionary(Of String, TranslationItem)
    ''' <summary>
    ''' Passes straight to the base Add. A duplicate key still throws ArgumentException, and a null
    ''' key throws ArgumentNullException.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As String, ByVal value As TranslationItem)
        MyBase.Add(key, value)
    End Sub

    ''' <summary>
    ''' Declared explicitly because adding the serialization constructor removes the implicit
    ''' parameterless one. MapSharedTranslator needs that one to create empty maps.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Dictionary implements ISerializable, so deserialization rebuilds the map through this
    ''' constructor. Without it, reading the language file would fail and the translator would fall
    ''' back to an empty map.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
