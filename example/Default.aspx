<%@ Page Inherits="Example._Default" %>
<!DOCTYPE html>
<html>
<head><title>MyWebScriptTools example</title></head>
<body>
<form runat="server">
    <asp:ScriptManager runat="server" />
    <p id="status"></p>
    <p><asp:HyperLink ID="lnkPostBack" runat="server" Text="Post back by a link" /> <asp:Label ID="lblPostBack" runat="server" /></p>
    <p>
        <asp:Button runat="server" Text="Open a page in the frame" OnClick="OpenInFrame_Click" />
        <asp:Button runat="server" Text="Open this page in a new window" OnClick="OpenInWindow_Click" />
        <asp:Button runat="server" Text="Close the window" OnClick="CloseNoMsg_Click" />
        <asp:Button runat="server" Text="Close the window with a message" OnClick="CloseShowMsg_Click" />
        <asp:Button runat="server" Text="Alert, then go to another page" OnClick="AlertAndRedirect_Click" />
    </p>
    <iframe name="content" src="about:blank" width="400" height="80"></iframe>
</form>
</body>
</html>
