<%@ Control Language="C#" AutoEventWireup="false" Inherits="KolorPicker_DemoVB.NavControlBase" %>
<p>
<a href="WebForm1.aspx">Simple</a> |
<a href="WebForm2.aspx">Palettes</a> |
<a href="WebForm3.aspx">Click script</a> |
<a href="WebForm4.aspx">Events</a> |
<a href="kolorpicker-compact.aspx">Compact</a> |
<a href="kolorpicker-popup.aspx">Pop-up</a> |
<a href="sample-multiple.aspx">Several pickers</a>
</p>
