''' <summary>
''' The control's own rules, run in-process on a KolorPicker that no page hosts.
''' </summary>
Public Class ControlTests

    <Fact>
    Public Sub LoadPostDataTakesOnlyANewColour()
        Dim picker As New KolorPicker()
        Dim post As New NameValueCollection From {{"KolorPicker1", "#123456"}}
        Assert.True(picker.LoadPostData("KolorPicker1", post))
        Assert.Equal("#123456", picker.SelectedColorHTML())
        Assert.False(picker.LoadPostData("KolorPicker1", post))
        post("KolorPicker1") = "no colour"
        Assert.False(picker.LoadPostData("KolorPicker1", post))
        Assert.Equal("#123456", picker.SelectedColorHTML())
    End Sub

    <Fact>
    Public Sub DisabledPickerDrawsThePaletteWithoutClicks()
        Dim html = New KolorPicker With {.Enabled = False}.RenderKolorPicker()
        Assert.Contains(" disabled=""disabled""", html)
        Assert.Contains("','N');", html)
        Assert.DoesNotContain("click(obj)", html)
    End Sub

    <Fact>
    Public Sub AllowTypingLeavesTheFieldWritable()
        Dim picker As New KolorPicker()
        Assert.Contains(" readonly=""readonly""", picker.RenderKolorPicker())
        picker.AllowTyping = True
        Assert.DoesNotContain("readonly", picker.RenderKolorPicker())
    End Sub

    <Fact>
    Public Sub StylesReachTheMarkup()
        Dim picker As New KolorPicker With {.BackColor = Color.Yellow, .BackColorPalette = Color.Navy, .ForeColor = Color.Red, .CssClass = "kp", .BorderWidth = Unit.Pixel(2)}
        picker.Font.Bold = True
        Dim html = picker.RenderKolorPicker()
        Assert.Matches("<table id=""main""[^>]* style=""border-width:2px;[^""]*background-color:Yellow;color:Red;"" class=""kp""", html)
        Assert.Contains(" style=""color:Red;font-weight:bold;"">", html)
        Assert.Contains("<td valign=""top"" bgcolor=""Navy"">", html)
    End Sub

    ''' <summary>
    ''' KPDesigner's two steps: Mono cannot build a ControlDesigner, so they run here directly.
    ''' A picker with no Palette set, as the designer leaves it, draws the declared default, WebSafe.
    ''' </summary>
    <Fact>
    Public Sub DesignTimeViewIsPlainHtml()
        Dim html = New KolorPicker With {.EvalCopyDetected = True}.RenderKolorPicker()
        Assert.DoesNotContain("<script", html)
        Assert.Contains("<td width=""15"" bgcolor=""#FF0000"" id=""#FF0000""></td>", html)
        Assert.Contains("<td width=""15"" bgcolor=""#003366"" id=""#003366""></td>", html)
    End Sub

End Class
