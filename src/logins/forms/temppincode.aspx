<%@ Page AutoEventWireup="false" Inherits="logins_forms_temppincode" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <telerik:RadCodeBlock ID="RadCodeBlock1" runat="server">
        <asp:Literal ID="litHead" runat="server" />
    </telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
        <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
        <asp:Timer ID="Timer1" runat="server" Interval="60000" Enabled="false" />
        <asp:Timer ID="Timer2" runat="server" Interval="1000" Enabled="false" />
        <asp:Timer ID="Timer3" runat="server" Interval="1000" Enabled="false" />
        <telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
        <h2><asp:Label ID="DialogTitleLabel" runat="server" /></h2>
        <img id="Logo" runat="server" alt="" />
        <p><asp:Label ID="LoginLabel" runat="server" /></p>
        <p>Pin Code: <asp:TextBox ID="PinCode" runat="server" TextMode="Password" autocomplete="off" />
            <asp:LinkButton ID="LogonButton" runat="server" Text="Login" CssClass="stLink2" OnClientClick="this.innerHTML = 'Please wait...';" /></p>
        <p><asp:Label ID="StatusLabel" runat="server" Text="Status: Awaiting Login" /></p>
    </form>
</body>
</html>
