''' <summary>Members of the main form that its pieces call and no piece holds.</summary>
Partial Public Class frmMainGUI

    ''' <summary>Takes the node of a deleted site or controller out of the left tree.</summary>
    Private Sub RemoveDeletedNode(ByVal node As IMSCore.CoreFramework.CommanderTreenode)
        If node IsNot Nothing Then node.Remove()
    End Sub

    ''' <summary>Shows or hides the controller programming screen.</summary>
    Private Sub SetProgrammingVisible(ByVal visible As Boolean)
        CtlProgramming1.Visible = visible
    End Sub

End Class
