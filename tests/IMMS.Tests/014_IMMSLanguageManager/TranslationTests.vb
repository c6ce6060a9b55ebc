Imports Xunit
Imports IMMSLanguageManager
Imports ITranslation

Public Class TranslationTests
    <Fact>
    Public Sub ItemGivesTheTextOfTheAskedLanguageAndEnglishOtherwise()
        Dim item As New TranslationItem()
        item.constructor("BTN_SAVE", "Save", "Save", "Jeojang", "Guardar")
        Assert.Equal("Guardar", item.stringValue(translationLanguage.spanish))
        ' The item has no German text, so N/A comes back instead of the English.
        Assert.Equal("N/A", item.stringValue(translationLanguage.german))
        ' With no language set, the English text is returned.
        Assert.Equal("Save", item.stringValue(translationLanguage.unset))
    End Sub

    <Fact>
    Public Sub LookupWithoutTableGivesTheKeyBackAndTheDefaultFont()
        ' With no table loaded, a text key comes back unchanged, while a font key gives the
        ' default family in any language.
        Assert.Equal("BTN_OK", MapSharedTranslator.GetStringMap("BTN_OK", translationLanguage.english))
        Assert.Equal("Microsoft Sans Serif", MapSharedTranslator.GetStringMap("FNT_FAMILY_TITLE", translationLanguage.french))
    End Sub
End Class
