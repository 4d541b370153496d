<%@ Page Language="vb" AutoEventWireup="false" ViewStateEncryptionMode="Always" CodeBehind="processhostnode.aspx.vb" Inherits="navigation_processhostnode" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
<script src="/App_JScript/jquery-1.12.4.min.js" type="text/javascript"></script>
    <title></title>

<script type="text/javascript">
    function processNodeDrop() {
        eval($("#ProcessNodeDropButton").attr('href'));
    }

    function processNodeExpand() {
        eval($("#ProcessNodeExpandButton").attr('href'));
    }

    function processNodeCollapse() {
        eval($("#ProcessNodeCollapseButton").attr('href'));
    }

    function processNodeRemove() {
        eval($("#ProcessRemoveNodeButton").attr('href'));
    }

    function processAllNodesRemove() {
        eval($("#ProcessRemoveAllNodesButton").attr('href'));
    }
</script>

</head>
<body>
    <form id="form1" runat="server">

    <asp:TextBox runat="server" style="display: none;" ID="SourceNodeValue"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="SourceNodeText"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="SourceNodeFolder"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="SourceNodePropagatePermissions"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="sourceNodeCurrentParentHostID"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="DestNodeValue"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="DestNodeText"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="DestNodeFolder"></asp:TextBox>
    <asp:TextBox runat="server" style="display: none;" ID="DestNodePropagatePermissions"></asp:TextBox>
    <asp:LinkButton runat="server" ID="ProcessNodeDropButton" CausesValidation="false" />
    <asp:LinkButton runat="server" ID="ProcessNodeExpandButton" CausesValidation="false" />
    <asp:LinkButton runat="server" ID="ProcessNodeCollapseButton" CausesValidation="false" />
    <asp:LinkButton runat="server" ID="ProcessRemoveNodeButton" CausesValidation="false" />
    <asp:LinkButton runat="server" ID="ProcessRemoveAllNodesButton" CausesValidation="false" />
    <asp:TextBox runat="server" Style="display: none;" ID="CtrlPressed"></asp:TextBox>
    <asp:TextBox runat="server" Style="display: none;" ID="ExpandStatus"></asp:TextBox>

    </form>
</body>
</html>
