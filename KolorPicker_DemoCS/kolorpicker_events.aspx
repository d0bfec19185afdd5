<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoCS.kolorpicker_events" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<html>
<body>
<form runat="server">
<fenrerix:KolorPicker id="KolorPicker1" runat="server" AutoPostBack="True" />
<asp:Label id="Label1" runat="server" Text="Selected color" />
<asp:Label id="Label2" runat="server" />
</form>
</body>
</html>
