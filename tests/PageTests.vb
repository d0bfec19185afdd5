''' <summary>
''' What each demo page does, over HTTP to the two sites as a browser posts them.
''' </summary>
<Collection("sites")>
Public Class PageTests

    ''' <summary>
    ''' Taking the fixture here makes xUnit build the one shared Sites instance for the "sites"
    ''' collection, so both servers are up before any test in this class runs.
    ''' </summary>
    Public Sub New(sites As Sites)
    End Sub

    <Theory>
    <InlineData(Sites.CS & "kolorpicker_simple.aspx", "function KolorPicker1over(obj)")>
    <InlineData(Sites.CS & "kolorpicker_compact.aspx", "type=""hidden"" value=""White""")>
    <InlineData(Sites.CS & "kolorpicker_popup.aspx", ";KolorPicker1Hide()}")>
    <InlineData(Sites.CS & "kolorpicker_clickjavascript.aspx", ";document.getElementById('Label1').style.backgroundColor=obj.id}")>
    <InlineData(Sites.VB & "WebForm1.aspx", "function KolorPicker1over(obj)")>
    <InlineData(Sites.VB & "WebForm3.aspx", ";document.getElementById('Label1').style.backgroundColor=obj.id}")>
    <InlineData(Sites.VB & "kolorpicker-compact.aspx", "type=""hidden"" value=""White""")>
    <InlineData(Sites.VB & "kolorpicker-popup.aspx", ";KolorPicker1Hide()}")>
    Public Sub PickedColourComesBackInTheLabel(url As String, view As String)
        Dim page = Sites.Fetch(url)
        Assert.Contains(view, page)
        ' The optional K and the two spaces before the parenthesis are what the regex allows, so
        ' the page passes whichever of the two WebSafe function names it writes, as long as it
        ' calls it for KolorPicker1 with 'Y'.
        Assert.Matches("FenrerixPaletteWebSafeK?  \('KolorPicker1','Y'\);", page)
        ' Posting #00FF00 and expecting "Lime" in the label means the page must turn the posted
        ' hex code into the matching named colour.
        Dim answer = Sites.Post(url, page, "KolorPicker1", "#00FF00")
        Assert.Contains("<span id=""Label1"" style=""background-color:Lime;"">The selected color is Lime</span>", answer)
    End Sub

    <Theory>
    <InlineData(Sites.CS & "kolorpicker_events.aspx")>
    <InlineData(Sites.VB & "WebForm4.aspx")>
    Public Sub AutoPostBackRaisesColorChangedThenClick(url As String)
        Dim page = Sites.Fetch(url)
        Assert.Contains(";__doPostBack('KolorPicker1','')}", page)
        ' Setting __EVENTTARGET to KolorPicker1 reproduces the __doPostBack call checked just
        ' above, and the expected text requires ColorChanged to be raised before Click.
        Dim answer = Sites.Post(url, page, "__EVENTTARGET", "KolorPicker1", "KolorPicker1", "#FF0000")
        Assert.Contains("<b>Red</b><br><br>Event(s) raised:<br>- <b>ColorChanged</b><br>- <b>Click</b><br>", answer)
        Assert.Contains("<span id=""Label1"" style=""background-color:Red;"">", answer)
    End Sub

    <Theory>
    <InlineData(Sites.CS & "kolorpicker_palettes.aspx", "Label2")>
    <InlineData(Sites.VB & "WebForm2.aspx", "Label1")>
    Public Sub EachListItemDrawsItsOwnPalette(url As String, label As String)
        Dim page = Sites.Fetch(url)
        ' Only option texts made of word characters are captured, and exactly four are expected;
        ' each captured text is also used as the palette name.
        Dim items = Regex.Matches(page, "<option[^>]*>(\w+)</option>")
        Assert.Equal(4, items.Count)
        For Each item As Match In items
            Dim palette = item.Groups(1).Value
            ' Every post is built from the first page's hidden fields, not from the previous
            ' answer, so each palette is chosen starting from the same initial state.
            Dim answer = Sites.Post(url, page, "__EVENTTARGET", "DropDownList1", "DropDownList1", palette, "KolorPicker1", "#0000FF")
            Assert.Contains("function FenrerixPalette" & palette & "(Ktrl,eOK) {", answer)
            Assert.Contains("FenrerixPalette" & palette & "  ('KolorPicker1','Y');", answer)
            Assert.Contains("<span id=""" & label & """ style=""background-color:Blue;"">", answer)
        Next
    End Sub

    <Fact>
    Public Sub SeveralPickersKeepTheirOwnColours()
        Dim url = Sites.VB & "sample-multiple.aspx"
        ' All three pickers are posted in one request, so a colour that leaks between pickers
        ' would show up in the checks below.
        Dim answer = Sites.Post(url, Sites.Fetch(url), "KolorPicker2", "#FF0000", "btnBackColor", "#0000FF", "KolorPicker3", "#999999")
        For Each picker In {"KolorPicker2=Red", "btnBackColor=Blue", "KolorPicker3=#999999"}
            Dim nameValue = picker.Split("="c)
            ' Split("="c) gives the field name and its expected value; the regex reads the value
            ' attribute of the input with that name, and no match yields an empty string, which
            ' fails the comparison.
            Assert.Equal(nameValue(1), Regex.Match(answer, "name=""" & nameValue(0) & """[^>]* value=""([^""]*)""").Groups(1).Value)
        Next
    End Sub

    <Fact>
    Public Sub NavigationLinksTheSevenPages()
        ' Only relative links made of word characters and hyphens and ending in .aspx are counted,
        ' and seven are expected.
        Dim links = Regex.Matches(Sites.Fetch(Sites.VB & "WebForm1.aspx"), "<a href=""([\w-]+\.aspx)"">")
        Assert.Equal(7, links.Count)
        For Each link As Match In links
            Dim page = Sites.Fetch(Sites.VB & link.Groups(1).Value)
            Assert.Contains("<a href=""sample-multiple.aspx"">", page)
            Assert.Contains("<!-- Fenrerix KolorPicker - KolorPicker", page)
        Next
    End Sub

    ''' <summary>
    ''' curl's agent has no JavaScript in Mono's browser data.
    ''' </summary>
    <Fact>
    Public Sub BrowserWithoutScriptGetsSwatchAndCodeBox()
        ' Passing curl's agent replaces the default Browser agent in Fetch.
        Dim page = Sites.Fetch(Sites.CS & "kolorpicker_simple.aspx", "curl/7.88.1")
        Assert.DoesNotContain("<script", page)
        Assert.Contains("bgcolor=""White""><tr><td width=""16"">&nbsp;</td></tr></table>", page)
        Assert.Contains("<input id=""KolorPicker1"" name=""KolorPicker1"" type=""text""", page)
    End Sub

    ''' <summary>
    ''' No licence file ships; the link line is added for WebSafe and Gradient only.
    ''' </summary>
    <Fact>
    Public Sub EveryPickerIsAnEvaluationCopy()
        Dim basic = Sites.Fetch(Sites.VB & "WebForm2.aspx")
        Assert.Contains("- KolorPicker1 - - - start", basic)
        Assert.Contains("Evaluation copy", basic)
        ' The basic page must not contain the link line, while the palettes page on the other site
        ' must.
        Assert.DoesNotContain("www.vendor.example</a>", basic)
        Assert.Contains("www.vendor.example</a>", Sites.Fetch(Sites.CS & "kolorpicker_palettes.aspx"))
    End Sub

End Class
