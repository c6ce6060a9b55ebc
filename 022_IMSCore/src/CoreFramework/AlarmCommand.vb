Imports L337Toolkit


Namespace CoreFramework
Public Class AlarmCommand
    Inherits IMMSCommand

    
    Private att As Object    'object which caused the command to be fired.


    ''' <summary>
    ''' Base defaults apply: System level, None command, empty text and no source object.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Define a construtor which accepts a tree node and a command.
    ''' </summary>
    ''' <param name="lev">Command level to be executed.</param>
    ''' <param name="cmd">Command to be executed.</param>
    ''' <param name="displayTxt">The string which will appear as the item recieving the command.</param>
    ''' <param name="sourceobj">Reference to the object which fired a command (TreeNode).</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal lev As IMMSEnums.IMMSCommandType_e, ByVal cmd As IMMSEnums.IMMSMenuCommand_e, ByVal displayTxt As String, ByVal sourceobj As Object)
        MyBase.New(lev, cmd, displayTxt)
        
        ' Kept apart from the base Tag and ObjectRef, which use their own fields.
        att = sourceobj
    End Sub

    'Holds the object source that fired the button click
    Public Property SourceObject() As Object   'Don't know how can I differentiate between what treenode was clicked from treeview and ButtonClicked in other part
        Get
            Return att
        End Get
        Set(ByVal Value As Object)
            att = Value
        End Set
    End Property

End Class
End Namespace
