' Shows a modal dialog for choosing which sites and controllers to verify, starting from a date
' and running for a number of days. Setting the system object rebuilds the tree of check boxes:
' sites at the top, with their controllers beneath. Checking or unchecking a node passes that
' state down to every node below it. Callers read Cancelled after ShowDialog returns, and only the
' OK button clears it.
Imports L337Toolkit

Public Class frmVerifyList
    Private m_ExceptionHandler As New UnexpectedExceptionHandler("frmVerifyList")
    Private m_SystemObj As IMSCore.CoreFramework.IMMSSystem
    Private m_CurrentNode As IMSCore.CoreFramework.CommanderTreenode
    ''' <summary>
    ''' Starts as True so that any way of closing other than OK counts as a cancel.
    ''' </summary>
    Private m_Cancelled As Boolean = True


    ''' <summary>
    ''' Assigning this property rebuilds the whole tree from the new system, so every check box
    ''' returns to checked.
    ''' </summary>
    Public Property SystemObj() As IMSCore.CoreFramework.IMMSSystem
        Get

            Return m_SystemObj
        End Get
        Set(ByVal value As IMSCore.CoreFramework.IMMSSystem)

            m_SystemObj = value
            LoadTree()

        End Set
    End Property

    Public Property Cancelled() As Boolean
        Get
            Return m_Cancelled
        End Get
        Set(ByVal value As Boolean)
            m_Cancelled = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the tree and resets Cancelled before the modal call, so a value left over from an
    ''' earlier showing cannot leak through. The call blocks until the form closes.
    ''' </summary>
    Public Sub ShowDialog(ByRef sys As IMSCore.CoreFramework.IMMSSystem)

        SystemObj = sys
        m_Cancelled = True
        MyBase.ShowDialog()

    End Sub

    Private Sub frmVerifyList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The defaults of today and one day are set on every load, so values from an earlier
            ' showing are not kept.
            dtStartDate.Value = Now
            udNumberdays.Value = 1
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub LoadTree()
        Dim site As IMSCore.CoreFramework.SiteBase
        Try
            ' BeginUpdate is paired with EndUpdate on every exit path, including the early exit
            ' and the catch, so the control never stays frozen.
            With tvwVerifyItems
                .BeginUpdate()
                .Nodes.Clear()
                ' With no system object the tree is simply left empty.
                If m_SystemObj Is Nothing Then
                    .EndUpdate()
                    Exit Sub
                End If
                For Each site In m_SystemObj.SystemSites
                    AddSiteNode(site)
                Next

                .EndUpdate()
            End With
        Catch ex As Exception
            tvwVerifyItems.EndUpdate()
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub AddSiteNode(ByRef site As IMSCore.CoreFramework.SiteBase)
        Dim controller As IMSCore.CoreFramework.ControllerBase
        Dim siteNode As IMSCore.CoreFramework.CommanderTreenode

        Try
            siteNode = New IMSCore.CoreFramework.CommanderTreenode(site)
            ' The site node goes into the tree and is checked before its controllers are added, so
            ' every controller starts under a checked parent.
            tvwVerifyItems.Nodes.Add(siteNode)
            siteNode.IMMSItem = site
            siteNode.Checked = True
            For Each controller In site.SiteControllers
                m_CurrentNode = New IMSCore.CoreFramework.CommanderTreenode(controller)
                AddControllerNode(controller, siteNode)
            Next

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub AddControllerNode(ByRef controller As IMSCore.CoreFramework.ControllerBase, ByRef parentNode As IMSCore.CoreFramework.CommanderTreenode)
        Dim controllerNode As IMSCore.CoreFramework.CommanderTreenode
        Try
            controllerNode = New IMSCore.CoreFramework.CommanderTreenode(controller)
            ' Controller nodes display FullName, replacing whatever text the node constructor gave
            ' them.
            controllerNode.Text = controller.FullName
            parentNode.Nodes.Add(controllerNode)
            controllerNode.IMMSItem = controller
            controllerNode.Checked = True
            ' EnsureVisible expands the parent site, so all controllers show without the user
            ' having to expand anything.
            controllerNode.EnsureVisible()
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the state depth-first on the node and then on each of its descendants.
    ''' </summary>
    Private Sub SetNodeChecked(ByVal node As System.Windows.Forms.TreeNode, ByVal isChecked As Boolean)
        Dim childNode As System.Windows.Forms.TreeNode
        Try
            node.Checked = isChecked

            For Each childNode In node.Nodes
                SetNodeChecked(childNode, isChecked)
            Next

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub tvwVerifyItems_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwVerifyItems.AfterCheck
        Dim node As System.Windows.Forms.TreeNode
        Try
            node = e.Node
            Dim isChecked As Boolean = node.Checked
            Dim childNode As System.Windows.Forms.TreeNode

            ' A leaf has no children, so its change affects only itself.
            If node.Nodes.Count > 0 Then
                For Each childNode In node.Nodes
                    SetNodeChecked(childNode, isChecked)
                Next
            End If

        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Cancelled = True
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Cancelled = False
            Me.Close()
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

    Private Sub udNumberdays_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles udNumberdays.ValueChanged
        Try
            Dim numberOfDays As Integer = Convert.ToInt32(udNumberdays.Value)

            ' Wraps the count around a 1–31 range: for example, 32 becomes 1 and 0 becomes 31.
            ' Values already in range are written back unchanged.
            If numberOfDays > 31 Then numberOfDays = 1
            If numberOfDays < 1 Then numberOfDays = 31

            udNumberdays.Value = numberOfDays
        Catch ex As Exception
            m_ExceptionHandler.HandleException(ex, True)
        End Try
    End Sub

End Class
