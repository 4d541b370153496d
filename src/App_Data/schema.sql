CREATE TABLE HostsTreeViewState (HostID INTEGER, ParentHostID INTEGER, HostName TEXT, IsFolder INTEGER, Expanded TEXT, TreePath TEXT);
CREATE TABLE HostFolderPermissions (HostID INTEGER, UserID INTEGER, Permissions TEXT);
