<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.sample_multiple" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<%@ Register TagPrefix="uc" TagName="nav" Src="nav.ascx" %>
<html>
<body>
<form runat="server">
<uc:nav runat="server" />
<asp:Label id="Label1" runat="server" Text="Text color" />
<fenrerix:KolorPicker id="KolorPicker2" runat="server" Palette="WebSafe" AllowTyping="True" />
<fenrerix:KolorPicker id="btnBackColor" runat="server" ShowColorCode="False" PopUpPalette="True" />
<asp:Label id="Label2" runat="server" Text="Grey" />
<fenrerix:KolorPicker id="KolorPicker3" runat="server" Palette="GreyScale" />
<input type="submit" value="Post">
</form>
</body>
</html>
