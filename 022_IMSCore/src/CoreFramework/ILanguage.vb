' Declares one Translate call taking a message number and optional text.
Namespace CoreFramework
	Public Interface ILanguage
		Sub Translate(ByVal msgID As Integer, Optional ByVal msg As String = "")
	End Interface
End Namespace
