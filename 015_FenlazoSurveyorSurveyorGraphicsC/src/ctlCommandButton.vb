' A Windows Forms button that carries two plain settable values, a pressed flag and a command
' string, which this class itself never reads or acts on.
Option Strict Off
Option Explicit On


Public Class ctlCommandButton
	Inherits System.Windows.Forms.Button

	Private _isPressed As Boolean
	Private _Command As String


	Public Property IsPressed() As Boolean
		Get
			Return _isPressed
		End Get

		Set(ByVal Value As Boolean)
			_isPressed = Value
		End Set
	End Property



	Public Property Command() As String
		Get
			Return _Command
		End Get
		Set(ByVal Value As String)
			_Command = Value
		End Set
	End Property

End Class
