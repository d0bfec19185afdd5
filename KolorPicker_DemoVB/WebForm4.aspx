<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.WebForm4" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<%@ Register TagPrefix="uc" TagName="nav" Src="nav.ascx" %>
<html>
<body>
<form runat="server">
<uc:nav runat="server" />
<fenrerix:KolorPicker id="KolorPicker1" runat="server" AutoPostBack="True" />
<asp:Label id="Label1" runat="server" Text="Selected color" />
<asp:Label id="Label2" runat="server" />
</form>
</body>
</html>
