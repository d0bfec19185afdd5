<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoCS.kolorpicker_palettes" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<html>
<body>
<form runat="server">
<fenrerix:KolorPicker id="KolorPicker1" runat="server" Palette="WebSafe" />
<asp:DropDownList id="DropDownList1" runat="server" AutoPostBack="True">
<asp:ListItem>WebSafe</asp:ListItem>
<asp:ListItem>GreyScale</asp:ListItem>
<asp:ListItem>Basic</asp:ListItem>
<asp:ListItem>Gradient</asp:ListItem>
</asp:DropDownList>
<asp:Label id="Label2" runat="server" />
<input type="submit" value="Post">
</form>
</body>
</html>
