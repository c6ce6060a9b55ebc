Imports Fenlazo.Surveyor.SurveyorGraphics.Tools
Namespace CoreFramework
Public Class CommanderTreenode
    'Define a member object "IMMSItem" which is of type IMMSCommander.  
    ' the Treenode is specifically built to allow allow you to associate any object
    ' you wish with one of its instances.  IMMSITEM is provided for this functionality, named special because
    ' it needs to faciliate certain typing.
    Inherits Fenlazo.Surveyor.SurveyorGraphics.Tools.SMExtendedTreeViewNode
    Private m_IMMSItem As IIMMSCommander

    ''' <summary>
    ''' Copies DisplayText into Text once. IMMSItem is not set here and must be assigned separately.
    ''' A Nothing argument throws NullReferenceException.
    ''' </summary>
    Public Sub New(ByRef immsCItem As IIMMSCommander)
        MyBase.New()
        Me.Text = immsCItem.DisplayText
    End Sub

    Public Property IMMSItem() As IIMMSCommander
        Get
            Return m_IMMSItem
        End Get
        Set(ByVal Value As IIMMSCommander)
            m_IMMSItem = Value
            Me.MapDBObject = Value
        End Set
    End Property

  
End Class
End Namespace
