Option Strict On
Option Explicit On 



Namespace CoreFramework

    ''' <summary>
    ''' Menu item that also carries an IMMSCommand, an optional Bitmap and a caller-defined Tag on
    ''' top of the standard MenuItem behaviour.
    ''' </summary>
    Public Class ExtendedMenuItem
        Inherits MenuItem

        ''' <summary>
        ''' Stays Nothing after the parameterless constructor, so readers of Command must allow for
        ''' that.
        ''' </summary>
        Private m_lCommands As IMMSCommand
        Private m_oTag As Object = Nothing 'this is to be used by the programmer as they wish to 
        Private m_oBmp As Bitmap 'Need a system.Drawing.Bitmap to be used as the item bitmap


        'THIS IS VERY IMPORTANT
        'Since this object is itemized via a context menu this constructor MUST be present or no context menu will 
        'show up
        Public Sub New()
            'return the default constructor
            Return
        End Sub

        ''' <summary>
        ''' Text-only items always start with a fresh, empty IMMSCommand.
        ''' </summary>
        Public Sub New(ByVal strName As String)
            MyBase.New(strName)
            Command = New IMMSCommand()
        End Sub


        Public Sub New(ByVal strName As String, ByRef eHandler As System.EventHandler)
            MyBase.New(strName, eHandler)
            Command = New IMMSCommand()
        End Sub

        ''' <summary>
        ''' The given command is stored as passed, Nothing included; no default is substituted.
        ''' </summary>
        Public Sub New(ByVal strname As String, ByRef eHandler As System.EventHandler, ByVal oCommand As IMMSCommand)
            MyBase.New(strname, eHandler)
            Command = oCommand

        End Sub

        Public Property Tag() As Object
            Get
                Return m_oTag
            End Get
            Set(ByVal Value As Object)
                m_oTag = Value
            End Set
        End Property

        Public Property Command() As IMMSCommand
            Get
                Return Me.m_lCommands
            End Get
            Set(ByVal Value As IMMSCommand)
                Me.m_lCommands = Value
            End Set
        End Property


        Public Property Bitmap() As Bitmap
            Get
                Return Me.m_oBmp
            End Get
            Set(ByVal value As Bitmap)
                Me.m_oBmp = value
            End Set
        End Property
    End Class

End Namespace
