<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.WebForm3" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<%@ Register TagPrefix="uc" TagName="nav" Src="nav.ascx" %>
<html>
<body>
<form runat="server">
<uc:nav runat="server" />
<fenrerix:KolorPicker id="KolorPicker1" runat="server" ClickJavaScript="document.getElementById('Label1').style.backgroundColor=obj.id" />
<asp:Label id="Label1" runat="server" />
<input type="submit" value="Post">
</form>
</body>
</html>
