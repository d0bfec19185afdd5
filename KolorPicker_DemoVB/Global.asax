<%@ Application Inherits="KolorPicker_DemoVB.Global" %>
