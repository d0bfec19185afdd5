<%@ Page Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoCS.kolorpicker_simple" %>
<%@ Register TagPrefix="fenrerix" Namespace="Fenrerix" Assembly="KolorPicker" %>
<html>
<body>
<form runat="server">
<fenrerix:KolorPicker id="KolorPicker1" runat="server" />
<asp:Label id="Label1" runat="server" />
<input type="submit" value="Post">
</form>
</body>
</html>
