Namespace Passwordstate
    Public Class Host

        Public Shared Sub UpdateTreeViewState(ByVal source As String, ByVal dest As String)
            Common.Execute("UPDATE HostsTreeViewState SET ParentHostID = @p1 WHERE HostID = @p0", source, dest)
        End Sub

        'TreePath of the folder and of every folder nested under it: the folder names from the root down
        Public Shared Sub UpdateTreePath(ByVal folder As String)
            Common.Execute("WITH RECURSIVE up(ID, Parent, Path) AS (" &
                "SELECT HostID, ParentHostID, '\' || HostName FROM HostsTreeViewState WHERE HostID = @p0 AND IsFolder = 1 " &
                "UNION SELECT ID, ParentHostID, '\' || HostName || Path FROM HostsTreeViewState JOIN up ON HostID = Parent AND IsFolder = 1), " &
                "down(ID, Path) AS (SELECT ID, Path FROM up WHERE Parent NOT IN (SELECT HostID FROM HostsTreeViewState WHERE IsFolder = 1) " &
                "UNION SELECT HostID, Path || '\' || HostName FROM HostsTreeViewState JOIN down ON ParentHostID = down.ID AND IsFolder = 1) " &
                "UPDATE HostsTreeViewState SET TreePath = (SELECT Path FROM down WHERE down.ID = HostID) WHERE IsFolder = 1 AND HostID IN (SELECT ID FROM down)", folder)
        End Sub

        'copies the folder's permissions onto the folders nested under it: all levels down, or its direct child folders only
        Public Shared Sub CloneFolderPermissions(ByVal folder As String, ByVal allLevels As Boolean)
            Dim nested = "WITH RECURSIVE nested(ID) AS (SELECT HostID FROM HostsTreeViewState WHERE ParentHostID = @p0 AND IsFolder = 1 " &
                "UNION SELECT HostID FROM HostsTreeViewState JOIN nested ON ParentHostID = ID AND IsFolder = 1 AND @p1) "
            Common.Execute(nested & "DELETE FROM HostFolderPermissions WHERE HostID IN nested; " &
                nested & "INSERT INTO HostFolderPermissions SELECT ID, UserID, Permissions FROM nested, HostFolderPermissions WHERE HostID = @p0", folder, allLevels)
        End Sub

        Public Shared Sub UpdateTreeViewExpandStatus(ByVal node As String, ByVal expandStatus As String)
            Common.Execute("UPDATE HostsTreeViewState SET Expanded = @p1 WHERE HostID = @p0", node, expandStatus)
        End Sub

        'the hosts that sit directly in the folder leave it; folders inside it stay
        Public Shared Sub RemoveAllHostsFromFolder(ByVal folder As String)
            Common.Execute("DELETE FROM HostsTreeViewState WHERE ParentHostID = @p0 AND IsFolder = 0", folder)
        End Sub

    End Class
End Namespace
