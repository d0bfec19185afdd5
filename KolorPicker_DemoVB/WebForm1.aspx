<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.WebForm1" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<%@ Register TagPrefix="uc" TagName="nav" Src="nav.ascx" %>
<html>
<body>
<form runat="server">
<uc:nav runat="server" />
<fenrerix:KolorPicker id="KolorPicker1" runat="server" />
<asp:Label id="Label1" runat="server" />
<input type="submit" value="Post">
</form>
</body>
</html>
