Imports System.Collections.Specialized
Imports System.Diagnostics
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

'drives the running site as the hosts tree does, and reads its database
Public Class ProcessHostNodeTests
    ''' <summary>
    ''' The site must already be running and listening on this address.
    ''' </summary>
    Const Page = "http://127.0.0.1:8080/navigation/processhostnode.aspx"

    Shared Function Sql(ByVal text As String) As String
        ' The database path is resolved from the test binaries' directory, four levels up into
        ' src/App_Data.
        Dim info As New ProcessStartInfo("sqlite3", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/hosts.db")) With {
            .RedirectStandardInput = True, .RedirectStandardOutput = True, .UseShellExecute = False}
        Using p = Process.Start(info)
            p.StandardInput.Write(text)
            p.StandardInput.Close()
            ' sqlite3 prints one row per line with columns joined by '|', and newlines become ';',
            ' so rows compare as one string like "10|1|R;11|1|R".
            Return p.StandardOutput.ReadToEnd().Trim().Replace(vbLf, ";")
        End Using
    End Function

    'empties the tables, then writes nodes (HostID, ParentHostID, HostName, IsFolder) and permissions
    Shared Sub Given(ByVal nodes As String, Optional ByVal permissions As String = "(0, 0, '')")
        ' The default permissions row (0, 0, '') keeps the INSERT valid when a test gives none,
        ' and the queries that follow filter HostID > 0 to skip it.
        Sql("DELETE FROM HostsTreeViewState; DELETE FROM HostFolderPermissions; INSERT INTO HostsTreeViewState (HostID, ParentHostID, HostName, IsFolder) VALUES " &
            nodes & "; INSERT INTO HostFolderPermissions VALUES " & permissions & ";")
    End Sub

    'posts the page's form back with the button as __EVENTTARGET and the fields as name, value pairs
    Shared Sub Post(ByVal button As String, ByVal ParamArray fields() As String)
        Using web As New WebClient()
            Dim form As New NameValueCollection()
            ' A fresh GET supplies the hidden fields whose names start with "__"; the pattern only
            ' matches tags with name before value.
            For Each m As Match In Regex.Matches(web.DownloadString(Page), "name=""(__\w+)""[^>]*value=""([^""]*)""")
                form(m.Groups(1).Value) = m.Groups(2).Value
            Next
            form("__EVENTTARGET") = button
            ' Fields come in name, value pairs; fields(i + 1) is read for each even i.
            For i = 0 To fields.Length - 1 Step 2
                form(fields(i)) = fields(i + 1)
            Next
            web.UploadValues(Page, form)
        End Using
    End Sub

    <Fact>
    Sub MoveHostLeavesTreePath()
        Given("(1, 0, 'A', 1), (2, 0, 'B', 1), (3, 1, 'h', 0)")
        ' The preset path 'x' must survive, showing that moving a host changes only its parent.
        Sql("UPDATE HostsTreeViewState SET TreePath = 'x' WHERE HostID = 3")
        Post("ProcessNodeDropButton", "SourceNodeValue", "3", "DestNodeValue", "2", "SourceNodeFolder", "False")
        Assert.Equal("2|x", Sql("SELECT ParentHostID, TreePath FROM HostsTreeViewState WHERE HostID = 3"))
    End Sub

    <Theory, InlineData(True), InlineData(False)>
    Sub MoveFolderSetsTreePathsAndCopiesPermissionsOnlyWhenPropagated(ByVal propagate As Boolean)
        Given("(10, 0, 'Servers', 1), (11, 0, 'Linux', 1), (12, 11, 'Web', 1), (13, 12, 'Db', 1), (14, 12, 'h', 0)", "(10, 1, 'R'), (12, 2, 'W')")
        ' Moving Linux (11) under Servers (10) should rebuild paths for 11, 12 and 13 from the
        ' root, for example \Servers\Linux\Web\Db, while host 14 keeps its empty path.
        Post("ProcessNodeDropButton", "SourceNodeValue", "11", "DestNodeValue", "10", "SourceNodeFolder", "True", "DestNodeFolder", "True", "DestNodePropagatePermissions", propagate.ToString())
        Assert.Equal("11|10|\Servers\Linux;12|11|\Servers\Linux\Web;13|12|\Servers\Linux\Web\Db;14|12|",
                     Sql("SELECT HostID, ParentHostID, TreePath FROM HostsTreeViewState WHERE HostID > 10"))
        ' When propagating, Servers' (1, 'R') replaces Web's (2, 'W') and is copied to 11, 12 and
        ' 13; otherwise the table is unchanged.
        Assert.Equal(If(propagate, "10|1|R;11|1|R;12|1|R;13|1|R", "10|1|R;12|2|W"), Sql("SELECT * FROM HostFolderPermissions WHERE HostID > 0 ORDER BY HostID"))
    End Sub

    <Theory, InlineData("ProcessNodeExpandButton", "True"), InlineData("ProcessNodeCollapseButton", "False")>
    Sub ExpandAndCollapseStoreStatus(ByVal button As String, ByVal status As String)
        Given("(20, 0, 'A', 1)")
        Post(button, "SourceNodeValue", "20", "ExpandStatus", status)
        Assert.Equal(status, Sql("SELECT Expanded FROM HostsTreeViewState"))
    End Sub

    <Fact>
    Sub RemoveNodeLeavesItsOtherFolders()
        ' Host 30 is in two folders as two rows, and removing it from 31 must leave the row under
        ' 32.
        Given("(31, 0, 'A', 1), (32, 0, 'B', 1), (30, 31, 'h', 0), (30, 32, 'h', 0)")
        Post("ProcessRemoveNodeButton", "SourceNodeValue", "30", "sourceNodeCurrentParentHostID", "31")
        Assert.Equal("32", Sql("SELECT ParentHostID FROM HostsTreeViewState WHERE HostID = 30"))
    End Sub

    <Fact>
    Sub RemoveAllHostsKeepsSubfoldersAndOtherFolders()
        Given("(40, 0, 'A', 1), (43, 0, 'B', 1), (41, 40, 'h', 0), (41, 43, 'h', 0), (42, 40, 'Sub', 1), (44, 42, 'i', 0)")
        Post("ProcessRemoveAllNodesButton", "SourceNodeValue", "40")
        ' Only the host row directly under 40 goes, while 41 stays under 43, subfolder 42 stays
        ' and 44 stays inside it; ParentHostID > 0 skips the root folders.
        Assert.Equal("41|43;42|40;44|42", Sql("SELECT HostID, ParentHostID FROM HostsTreeViewState WHERE ParentHostID > 0"))
    End Sub
End Class
