<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.WebForm2" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<%@ Register TagPrefix="uc" TagName="nav" Src="nav.ascx" %>
<html>
<body>
<form runat="server">
<uc:nav runat="server" />
<fenrerix:KolorPicker id="KolorPicker1" runat="server" Palette="Basic" />
<asp:Label id="Label2" runat="server" Text="Palette" />
<asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True">
<asp:ListItem>Basic</asp:ListItem>
<asp:ListItem>GreyScale</asp:ListItem>
<asp:ListItem>WebSafe</asp:ListItem>
<asp:ListItem>Gradient</asp:ListItem>
</asp:DropDownList>
<asp:Label id="Label1" runat="server" />
<input type="submit" value="Post">
</form>
</body>
</html>
