Imports Microsoft.VisualBasic
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Passwordstate

Partial Public Class navigation_processhostnode
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles postbacks from a host tree view by reading node data that the client side writes
    ''' into hidden text boxes before it fires one of the link buttons. Drop moves a node, refreshes
    ''' its tree path and can copy permissions. Expand and collapse save a node's expand state, and
    ''' the two remove buttons take hosts off the tree. Every handler passes the text values on to
    ''' Host or Common routines. All handlers except drop do nothing unless Session("PassiveNode")
    ''' compares equal to False.
    ''' </summary>
    Protected WithEvents SourceNodeValue As TextBox
    Protected WithEvents SourceNodeText As TextBox
    Protected WithEvents SourceNodeFolder As TextBox
    Protected WithEvents SourceNodePropagatePermissions As TextBox
    Protected WithEvents sourceNodeCurrentParentHostID As TextBox
    Protected WithEvents DestNodeValue As TextBox
    Protected WithEvents DestNodeText As TextBox
    Protected WithEvents DestNodeFolder As TextBox
    Protected WithEvents DestNodePropagatePermissions As TextBox
    Protected WithEvents ProcessNodeDropButton As LinkButton
    Protected WithEvents ProcessNodeExpandButton As LinkButton
    Protected WithEvents ProcessNodeCollapseButton As LinkButton
    Protected WithEvents ProcessRemoveNodeButton As LinkButton
    Protected WithEvents ProcessRemoveAllNodesButton As LinkButton
    Protected WithEvents CtrlPressed As TextBox
    Protected WithEvents ExpandStatus As TextBox
    Protected WithEvents form1 As HtmlControls.HtmlForm

#Region " AJAX Event Handling "

    'http://msdn.microsoft.com/en-us/library/bb398976.aspx#ProfileReference
    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' Gives typed access to the request's profile, in place of the base page member.
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    'http://msdn.microsoft.com/en-us/library/bb398976.aspx#ApplicationReference
    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            ' Gives typed access to the running global application object.
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub ProcessNodeDropButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProcessNodeDropButton.Click

        ' The move is recorded before the tree path and permission steps that follow.
        Host.UpdateTreeViewState(SourceNodeValue.Text, DestNodeValue.Text)

        ' Flags are compared exactly with the string "True", so "true", an empty box or any other
        ' text counts as false.
        If SourceNodeFolder.Text = "True" Then

            'now re-calculate the value for the "TreePath" field, which can save lots of time and stress later on
            Host.UpdateTreePath(SourceNodeValue.Text)

        End If

        ' Permissions are copied only when a folder is dropped onto a folder whose propagate flag
        ' is "True". For example, a host dropped onto such a folder skips this step. The
        ' destination value is the one passed.
        If SourceNodeFolder.Text = "True" And DestNodeFolder.Text = "True" And DestNodePropagatePermissions.Text = "True" Then

            'Now reassign the permission from the new parent folders to the folder that has just been moved
            Host.CloneFolderPermissions(DestNodeValue.Text, True)

        End If

    End Sub

    Private Sub ProcessNodeCollapseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProcessNodeCollapseButton.Click

        ' In VB an unset session value (Nothing) converts to False here, so the update runs when
        ' the key is missing.
        If Session("PassiveNode") = False Then

            ' The new state comes from ExpandStatus, not from which button fired, so expand and
            ' collapse make the same call.
            Host.UpdateTreeViewExpandStatus(SourceNodeValue.Text, ExpandStatus.Text)

        End If

    End Sub

    Private Sub ProcessNodeExpandButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProcessNodeExpandButton.Click

        If Session("PassiveNode") = False Then

            Host.UpdateTreeViewExpandStatus(SourceNodeValue.Text, ExpandStatus.Text)

        End If

    End Sub

    Private Sub ProcessRemoveAllNodesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProcessRemoveAllNodesButton.Click

        If Session("PassiveNode") = False Then

            ' The source value names the folder whose hosts are removed.
            Host.RemoveAllHostsFromFolder(SourceNodeValue.Text)

        End If

    End Sub

    Private Sub ProcessRemoveNodeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProcessRemoveNodeButton.Click

        If Session("PassiveNode") = False Then

            ' Both the HostID and the current ParentHostID are passed, which identifies one
            ' placement of the host in HostsTreeViewState.
            Common.CommonDeleteRoutine("HostsTreeViewState", "HostID", SourceNodeValue.Text, "ParentHostID", sourceNodeCurrentParentHostID.Text)

        End If

    End Sub

#End Region

End Class
