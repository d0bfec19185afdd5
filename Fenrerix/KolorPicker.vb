' Implements an ASP.NET WebControl color picker that renders a swatch of the selected color, an
' input holding its color code, and a clickable color palette. OnPreRender registers shared client
' functions that write palette rows, keyed by palette type and display mode so that pickers on one
' page reuse them. Render then writes per-instance handlers and markup, with a ~c~ placeholder
' replaced by the ID that OnLoad derives. Clicking a cell copies its hex id into the input, whose
' name is the control's UniqueID, so on postback LoadPostData stores it in SelectedColor and
' signals ColorChanged, while AutoPostBack routes through RaisePostBackEvent to Click. Most
' settings live in ViewState, and browsers without JavaScript get a plain input with no palette. A
' registration line read from a file beside the assembly, cached per control ID, decides whether
' evaluation text is added.
Option Explicit On
Option Strict On

Imports Fenrerix.KolorPicker.KPalette
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls


Namespace Fenrerix

    ''' <summary>
    ''' The Fenrerix KolorPicker class describes a KolorPicker control. KolorPicker builds during
    ''' run time a WebControl that renders its HTML at PreRender or Render event based on the chosen
    ''' parameters, control properties and attributes.
    ''' </summary>
    <DefaultProperty("SelectedColor"), DefaultEvent("ColorChanged"), Designer("Fenrerix.KPDesigner, KolorPicker"), ToolboxData("<{0}:KolorPicker SelectedColor=#FFFFFF Palette=WebSafe AllowTyping=False PopUpPalette=False ShowColorCode=True runat=server></{0}:KolorPicker>")> Public Class KolorPicker
        Inherits WebControl
        Implements IPostBackEventHandler, IPostBackDataHandler

        ' private member variables
        Private _kpID As String                 ' ID of the KolorPicker used as caller_ID as well as caption for buttons
        ''' <summary>
        ''' Stored in a plain field, not ViewState, so it must be assigned on each request; when
        ''' non-empty it is appended verbatim, after a semicolon, to the generated click handler.
        ''' </summary>
        Private ClickJS1 As String              ' Optional Javascript sent by developer
        ''' <summary>
        ''' Cleared by OnPreRender when the browser reports no JavaScript; KDocumentWrite and the
        ''' palette call in RenderKolorPicker check it to decide whether to wrap output in script
        ''' tags.
        ''' </summary>
        Private bScript As Boolean = True       ' Show or not the client script
        ''' <summary>
        ''' Kept in a field rather than ViewState; its default, Color.Empty, means no bgcolor on the
        ''' inline palette cell and #E0E0E0 for the pop-up window.
        ''' </summary>
        Private _BackColorPalette As Color      ' Background color of the palette
        ''' <summary>
        ''' Set in OnPreRender when Request.Browser.Browser equals "IE"; it chooses which form of
        ''' handler RenderKolorPicker writes.
        ''' </summary>
        Private isIE As Boolean = False         ' True if the browser is IE
        ''' <summary>
        ''' Prefix for element lookups in generated handlers, completed in OnPreRender to
        ''' document.all or document.getElementById and then followed by ('id'), e.g.
        ''' document.getElementById  ('Picker1SelC').
        ''' </summary>
        Private GetElementJS As String          ' document.getElementById or document.all
        ''' <summary>
        ''' Filled by Render from EvalCopyText before RenderKolorPicker runs; RenderKolorPicker adds
        ''' the evaluation strings only when it equals "-".
        ''' </summary>
        Private LicenseInfo As String           ' Registration text or "-" for an evaluation copy
        ''' <summary>
        ''' Overwritten in OnPreRender from Request.Browser.JavaScript; RenderKolorPicker picks its
        ''' scripted or plain layout from it.
        ''' </summary>
        Private bJavaScript As Boolean = True   ' True if the browser supports JavaScript
        ''' <summary>
        ''' Closing text for each HTML palette cell written by KDocumentWrite; this default closes
        ''' the id attribute and the cell without attaching any handlers.
        ''' </summary>
        Private CellEnd As String = """></td>"
        ''' <summary>
        ''' Friend, so other code in this assembly can set it; when True, OnPreRender registers no
        ''' scripts and RenderKolorPicker writes no handlers, building inline palette rows as static
        ''' tables through KDocumentWrite instead.
        ''' </summary>
        Friend EvalCopyDetected As Boolean = False

        ' the following strings are used to construct the HTML code sent to the browser
        Private TABLE_BEGIN As String = "<table cellpadding=""0"" cellspacing=""0"""
        ''' <summary>
        ''' The HTML comment markers around the script body keep older browsers that do not know the
        ''' script tag from showing its text.
        ''' </summary>
        Private SCRIPT_BEGIN As String = "<script type=""text/javascript""><!--" & vbCrLf
        Private SCRIPT_END As String = vbCrLf & "//--></script>" & vbCrLf
        ''' <summary>
        ''' Evaluation notice, appended under the selected-color table, or inside the pop-up window
        ''' in minimalist pop-up mode, when LicenseInfo is "-".
        ''' </summary>
        Private STRING_FENRERIX1 As String = "<br><small>&nbsp;<b>KolorPicker</b>&nbsp;<br>&nbsp;Evaluation copy&nbsp;<br>"
        ''' <summary>
        ''' Second part of the notice, added only for the WebSafe and Gradient palettes.
        ''' </summary>
        Private STRING_FENRERIX2 As String = "&nbsp;<a href=""http://www.vendor.example"">www.vendor.example</a>&nbsp;</small>"

        ''' <summary>
        ''' Raised from RaisePostDataChangedEvent after LoadPostData reports that the posted color
        ''' code differs from the stored one.
        ''' </summary>
        <Description("Raised when the SelectedColor property has changed."), Category("Action")> Public Event ColorChanged(ByVal sender As Object, ByVal e As EventArgs)   ' Property Changed Event
        ''' <summary>
        ''' Raised from RaisePostBackEvent, which runs when the click script written with
        ''' AutoPostBack set submits the page with this control as the event target.
        ''' </summary>
        <Description("Raised when the color palette is clicked."), Category("Action")> Public Event Click(ByVal sender As Object, ByVal e As EventArgs)   ' Click Event


        '===========================================================================================================
        ' METHODS
        '===========================================================================================================


        Protected Overridable Sub OnClick(ByVal e As EventArgs)
            ' Raises the Click event
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub


        Protected Overridable Sub OnColorChanged(ByVal e As EventArgs)
            ' Raises the ColorChanged event
            RaiseEvent ColorChanged(Me, EventArgs.Empty)
        End Sub


        ''' <summary>
        ''' The page calls this only after LoadPostData returned True for this control, and only
        ''' once all controls have loaded their post data.
        ''' </summary>
        Public Sub RaisePostDataChangedEvent() Implements System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent
            ' Called by the page when the posted color has changed
            OnColorChanged(EventArgs.Empty)
        End Sub


        ''' <summary>
        ''' eventArgument is not read; the reference built in RenderKolorPicker by
        ''' GetPostBackEventReference(Me) targets this control, so any such postback raises Click.
        ''' </summary>
        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements System.Web.UI.IPostBackEventHandler.RaisePostBackEvent
            ' Called by the page when the control caused the postback
            OnClick(EventArgs.Empty)
        End Sub


        ''' <summary>
        ''' The page passes the control's UniqueID as postDataKey, which is the name of the input
        ''' written by RenderKolorPicker, so the value read is that input's text, e.g. "#3366CC"
        ''' after a palette click.
        ''' </summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData
            ' Called by the page on each postback with the posted color code
            If ColorTranslator.ToHtml(SelectedColor) = postCollection.Item(postDataKey) Then
                ' The comparison is textual: ToHtml gives a name for named colors (the default
                ' gives White) and #RRGGBB for parsed codes, so two spellings of one color count
                ' as different here.
                Return False
            End If
            ' FromHtml throws on text it cannot parse, such as a typed word that is not a color;
            ' the catch then leaves SelectedColor unchanged and no ColorChanged follows.
            Try
                SelectedColor = ColorTranslator.FromHtml(postCollection.Item(postDataKey))
                ' Returning True makes the page call RaisePostDataChangedEvent later in the same
                ' request.
                Return True
            Catch ex As Exception
                ' bad things happens, for example the SelectedColor string can't be converted
                Return False
            End Try
        End Function


        '===========================================================================================================
        ' PROPERTIES
        '===========================================================================================================


        <Category("Appearance"), Description("BackColor of the color palette."), Bindable(True)> Public Property BackColorPalette() As Color
            Get
                ' Not persisted in ViewState, so after a postback the value is back to Color.Empty
                ' unless markup or code sets it again on that request.
                Return _BackColorPalette
            End Get
            Set(ByVal Value As Color)
                _BackColorPalette = Value
            End Set
        End Property


        ''' <summary>
        ''' The KPalette value chooses which palette script OnPreRender registers and which rows
        ''' RenderKolorPicker writes; any value other than Basic, Gradient and GreyScale falls into
        ''' the WebSafe branch of both Select Case blocks.
        ''' </summary>
        <Category("Appearance"), DefaultValue(KPalette.WebSafe), Bindable(True), Description("Type of color palette to select from.")> Public Property Palette() As KPalette
            Get
                ' With nothing in ViewState this is WebSafe, the declared default. Palette.ToString is
                ' part of the client script function names, so renaming an enum member changes
                ' them.
                Return CType(If(ViewState.Item("Palette"), KPalette.WebSafe), KolorPicker.KPalette)
            End Get
            Set(ByVal Value As KPalette)
                ViewState.Item("Palette") = Value
            End Set
        End Property


        ''' <summary>
        ''' When False, the input becomes hidden, the hover preview row is dropped, and the suffix
        ''' "K" selects the minimalist client functions.
        ''' </summary>
        <Category("Appearance"), Bindable(True), Description("Determines whether the textbox with the color code shows or not.")> Public Property ShowColorCode() As Boolean
            Get
                ' Stored inverted under NoColorCode so that an absent entry, which CType turns
                ' into False, reads as True.
                Return Not CType(ViewState.Item("NoColorCode"), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                ViewState.Item("NoColorCode") = Not Value
            End Set
        End Property


        ''' <summary>
        ''' Held in ViewState as ColorTranslator HTML text and parsed again on every get, so the
        ''' value survives postbacks.
        ''' </summary>
        <Category("Misc"), Bindable(True), Description("The currently selected color."), DefaultValue("White")> Public Property SelectedColor() As Color
            Get
                ' With nothing stored, the getter returns the named color White, matching the
                ' DefaultValue attribute.
                If Not IsNothing(ViewState.Item("SelectedColor")) Then
                    Return ColorTranslator.FromHtml(CStr(ViewState.Item("SelectedColor")))
                End If
                Return ColorTranslator.FromHtml("White")
            End Get
            Set(ByVal Value As Color)
                ' ToHtml writes only a name or RGB digits, so alpha is not kept:
                ' Color.FromArgb(128, 255, 0, 0) is stored as "#FF0000" and reads back as opaque
                ' red.
                ViewState.Item("SelectedColor") = ColorTranslator.ToHtml(Value)
            End Set
        End Property


        ''' <summary>
        ''' When True, the click handler ends with a postback call that leads to RaisePostBackEvent
        ''' and Click, and it does not call the pop-up Hide function.
        ''' </summary>
        <Category("Behavior"), Bindable(True), Description("Determines whether selecting a color automatically triggers a Postback."), DefaultValue(False)> Public Property AutoPostBack() As Boolean
            Get
                ' CType of a missing entry (Nothing) gives False, so unset Boolean properties read
                ' as False.
                Return CType(ViewState.Item("AutoPostBack"), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                ViewState.Item("AutoPostBack") = Value
            End Set
        End Property


        ''' <summary>
        ''' Sets whether the input is readonly and whether a palette click selects the new code in
        ''' it; the non-JavaScript layout applies the same readonly rule.
        ''' </summary>
        <Category("Behavior"), Bindable(True), Description("Determines if the user can enter color values using the keyboard."), DefaultValue(False)> Public Property AllowTyping() As Boolean
            Get
                Return CType(ViewState.Item("AllowTyping"), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                ViewState.Item("AllowTyping") = Value
            End Set
        End Property


        <Category("Behavior"), Bindable(True), Description("Client Javascript to execute on Click event."), DefaultValue("")> Public Property ClickJavaScript() As String
            Get
                Return ClickJS1
            End Get
            Set(ByVal Value As String)
                ClickJS1 = Value
            End Set
        End Property


        ''' <summary>
        ''' When True, the palette sits in a hidden, absolutely positioned span; clicking the swatch
        ''' opens it, and the Close link or, without AutoPostBack, a color click hides it.
        ''' </summary>
        <Category("Behavior"), Bindable(True), Description("Determines if the palette always shows or only pops up on click."), DefaultValue(False)> Public Property PopUpPalette() As Boolean
            Get
                Return CType(ViewState.Item("PopUpPalette"), Boolean)
            End Get
            Set(ByVal Value As Boolean)
                ViewState.Item("PopUpPalette") = Value
            End Set
        End Property


        '===========================================================================================================
        ' EVENTS
        '===========================================================================================================


        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            ' The script sent in SCRIPT_BEGIN & SCRIPT_END is created dynamically based on the 
            ' client side javascript capabilities, and registered as a client script block. In OnPreRender, the 
            ' browser type is determined to adjust the javascript document.all to getElementbyId
            ' so as to prevent browser errors

            Dim StringScript As New StringBuilder
            Dim JSFunction1, JSFunction2, ShowMode As String

            ' The base handler runs first; when EvalCopyDetected is set, everything after it is
            ' skipped and the browser fields keep their initial values.
            MyBase.OnPreRender(e)
            If Not Me.EvalCopyDetected Then

                isIE = Me.Page.Request.Browser.Browser = "IE"

                ' Determine if the browser is IE or NS 

                GetElementJS = "document."
                If isIE Then
                    GetElementJS += "all"
                Else
                    GetElementJS += "getElementById"
                End If

                bJavaScript = Me.Page.Request.Browser.JavaScript

                ' If the browser supports JavaScript ...

                If bJavaScript Then

                    ' ShowMode suffixes every shared function name, so full and minimalist pickers
                    ' on one page each get their own functions, e.g. FenrerixRowOfColorsK.
                    If ShowColorCode Then
                        ShowMode = ""
                    Else
                        ShowMode = "K"  ' minimalist view
                    End If

                    ' Insert the client side script "FenrerixRowOfColors"

                    JSFunction1 = "FenrerixRowOfColors" & ShowMode
                    ' Registration is keyed by the function name: the first picker in a given mode
                    ' registers it, and later pickers on the page reuse it.
                    If Not Page.IsClientScriptBlockRegistered(JSFunction1) Then
                        ' The following code is equivalent to:
                        ' function FenrerixRowOfColors(Ktrl, eOK, colors, tHeight) {for each color: a table cell}
                        StringScript.Append(Me.SCRIPT_BEGIN)
                        ' nbCols is the number of six-character hex codes in colors; a
                        ' 48-character row gives 8 cells.
                        StringScript.Append("function ").Append(JSFunction1).Append("(Ktrl,eOK,colors,tHeight) {var aColor;var nbCols=colors.length/6;")
                        ' eOK 'Y' marks an enabled picker, which gets a hand cursor on the row and
                        ' a click handler on each cell; 'N' leaves the cells inert.
                        StringScript.Append("var myRow='<table bgcolor=""#808080"" cellpadding=0 border=0 cellspacing=0';if  (eOK=='Y') myRow+=' style=""cursor:hand""';myRow+='><tr>';").Append(vbCrLf)
                        StringScript.Append("var beginCell='<td height='+tHeight+' width=15 ';")
                        ' Ktrl is the picker's _kpID, so the call becomes e.g. Picker1click(this),
                        ' the per-instance handler that RenderKolorPicker writes.
                        StringScript.Append("if  (eOK=='Y') beginCell+='onclick=""'+Ktrl+'click (this)""")
                        ' RenderKolorPicker writes the over handler only in full mode, so
                        ' minimalist rows must not reference it.
                        If ShowMode = "" Then StringScript.Append(" onmouseover=""'+Ktrl+'over (this)""")
                        ' Each cell's id is its '#'-prefixed code, which the click and over
                        ' handlers read back as obj.id to fill the input and the swatches.
                        StringScript.Append("';for (c=0;c<nbCols;c++) {aColor='#'+colors.substring  (c*6,6+c*6);myRow+=beginCell+'bgcolor=""'+aColor+'"" id=""'+aColor+'""></td>';}").Append(vbCrLf)
                        StringScript.Append("myRow+='</tr></table>';return myRow}").Append(Me.SCRIPT_END)
                        Page.RegisterClientScriptBlock(JSFunction1, StringScript.ToString)
                    End If
                    ' The builder is emptied so the palette function is assembled from scratch.
                    StringScript.Remove(0, StringScript.Length)
                    ' Common prefix of every row call inside the palette function, e.g.
                    ' document.write(FenrerixRowOfColors(Ktrl,eOK,'FF0000...','10')), forwarding
                    ' the palette function's own Ktrl and eOK arguments.
                    JSFunction2 = "document.write(" & JSFunction1 & "(Ktrl,eOK,"

                    ' Insert the client side script "FenrerixPalette" & Palette type ...

                    JSFunction1 = "FenrerixPalette" & Palette.ToString & ShowMode
                    ' The name combines type and mode, e.g. FenrerixPaletteGreyScaleK, and must
                    ' match the call RenderKolorPicker builds from the same two values.
                    If Not Page.IsClientScriptBlockRegistered(JSFunction1) Then
                        ' The following code is equivalent to:
                        ' function FenrerixPaletteWebSafe (Ktrl, eOK) {}
                        StringScript.Append(Me.SCRIPT_BEGIN).Append("function ").Append(JSFunction1).Append("(Ktrl,eOK) {")
                        ' Each branch writes one row call per line; the second argument becomes
                        ' tHeight, the cell height, and the last row of each branch closes the
                        ' function body with its brace.
                        Select Case Palette
                            Case KPalette.Basic     ' Basic 
                                StringScript.Append(JSFunction2).Append("'FF0000400000800000C00000FF4040FF8080FFC0C0000000','10'));")
                                StringScript.Append(JSFunction2).Append("'FFFF00404000808000C0C000FFFF40FFFF80FFFFC0202020','10'));")
                                StringScript.Append(JSFunction2).Append("'00FF0000400000800000C00040FF4080FF80C0FFC0404040','10'));")
                                StringScript.Append(JSFunction2).Append("'00FFFF00404000808000C0C040FFFF80FFFFC0FFFF808080','10'));")
                                StringScript.Append(JSFunction2).Append("'0000FF0000400000800000C04040FF8080FFC0C0FFC0C0C0','10'));")
                                StringScript.Append(JSFunction2).Append("'FF00FF400040800080C000C0FF40FFFF80FFFFC0FFFFFFFF','10'))}")
                            Case KPalette.Gradient  ' Gradient
                                StringScript.Append(JSFunction2).Append("'0000001111112D2D2D4343435B5B5B7373738B8B8BA2A2A2B9B9B9D0D0D0E6E6E6FFFFFF','10'));")
                                StringScript.Append(JSFunction2).Append("'7F7F00BFBF00FFFF00FFFF40FFFF80FFFFBF525330898A49AEA945C3BE71E0DCAAFCFAE1','10'));")
                                StringScript.Append(JSFunction2).Append("'407F0060BF0080FF00A0FF40C0FF80DFFFBF3B5738668F5A7F97578A9B55B7C296E6EBD5','10'));")
                                StringScript.Append(JSFunction2).Append("'007F4000BF6000FF8040FFA080FFC0BFFFDF033D214380597FA37C8DAE94ACC6B5DDEBE2','10'));")
                                StringScript.Append(JSFunction2).Append("'007F7F00BFBF00FFFF40FFFF80FFFFBFFFFF033D3D347D7E609A9F96BDC4B5D1D7E2F1F4','10'));")
                                StringScript.Append(JSFunction2).Append("'00407F0060BF0080FF40A0FF80C0FFBFDFFF1B2C4838537657708F7792ACA8BED1DEEBF6','10'));")
                                StringScript.Append(JSFunction2).Append("'00007F0000BF0000FF4040FF8080FFBFBFFF212143373E68444F75585E828687A4D2D1E1','10'));")
                                StringScript.Append(JSFunction2).Append("'40007F6000BF8000FFA040FFC080FFDFBFFF30244954466F655A7F7262849E8FA9DCD1DF','10'));")
                                StringScript.Append(JSFunction2).Append("'7F007FBF00BFFF00FFFF40FFFF80FFFFBFFF4A234A794A729363869D7292C0A0B6ECDAE5','10'));")
                                StringScript.Append(JSFunction2).Append("'7F003FBF005FFF007FFF409FFF80BFFFBFDF451528823857A94A76BC6F95D8A5BBF7DDE9','10'));")
                                StringScript.Append(JSFunction2).Append("'800000C00000FF0000FF4040FF8080FFC0C044141582393CAA4D4EBC6E6ED8A3A4F8DDDD','10'));")
                                StringScript.Append(JSFunction2).Append("'7F3F00BF5F00FF7F00FF9F40FFBF80FFDFBF482C1B855A40B27C51C49B71E1C4A8FDEEE0','10'))}")
                            Case KPalette.GreyScale     ' GreyScale 
                                ' GreyScale rows hold ten colors each and use a cell height of 16
                                ' instead of 10.
                                StringScript.Append(JSFunction2).Append("'FFFFFFF9F9F9F3F3F3EDEDEDE7E7E7E1E1E1DBDBDBD5D5D5CFCFCFC9C9C9','16'));")
                                StringScript.Append(JSFunction2).Append("'C3C3C3BDBDBDB7B7B7B1B1B1ABABABA5A5A59F9F9F9999999393938D8D8D','16'));")
                                StringScript.Append(JSFunction2).Append("'8787878181817B7B7B7575756F6F6F6969696363635D5D5D575757515151','16'));")
                                StringScript.Append(JSFunction2).Append("'4B4B4B4545453F3F3F3939393333332D2D2D2727272121211B1B1B000000','16'))}")
                            Case Else   ' WebSafe 
                                StringScript.Append(JSFunction2).Append("'0033663366993366CC0033990000990000CC000066','10'));")
                                StringScript.Append(JSFunction2).Append("'0066660066990099CC0066CC0033CC0000FF3333FF333399','10'));")
                                StringScript.Append(JSFunction2).Append("'66999900999933CCCC00CCFF0099FF0066FF3366FF3333CC666699','10'));")
                                StringScript.Append(JSFunction2).Append("'33996600CC9900FFCC00FFFF33CCFF3399FF6699FF6666FF6600FF6600CC','10'));")
                                StringScript.Append(JSFunction2).Append("'33993300CC6600FF9966FFCC66FFFF66CCFF99CCFF9999FF9966FF9933FF9900FF','10'));")
                                StringScript.Append(JSFunction2).Append("'00660000CC0000FF0066FF9999FFCCCCFFFFCCCCFFCC99FFCC66FFCC33FFCC00FF9900CC','10'));")
                                StringScript.Append(JSFunction2).Append("'00330000993333CC3366FF6699FF99CCFFCCFFFFFFFFCCFFFF99FFFF66FFFF00FFCC00CC660066','10'));")
                                StringScript.Append(JSFunction2).Append("'33330000990066FF3399FF66CCFF99FFFFCCFFCCCCFF99CCFF66CCFF33CCCC0099993399','10'));")
                                StringScript.Append(JSFunction2).Append("'33660066990099FF33CCFF66FFFF99FFCC99FF9999FF6699FF3399CC3399990099','10'));")
                                StringScript.Append(JSFunction2).Append("'66663399CC00CCFF33FFFF66FFCC66FF9966FF6666FF0066CC6699993366','10'));")
                                StringScript.Append(JSFunction2).Append("'999966CCCC00FFFF00FFCC00FF9933FF6600FF0033CC0066660033','10'));")
                                StringScript.Append(JSFunction2).Append("'996633CC9900FF9900CC6600FF3300FF0000CC0000990033','10'));")
                                StringScript.Append(JSFunction2).Append("'663300996600CC3300993300990000800000993333','10'));")
                                ' A line break separates the main WebSafe block from its final
                                ' row, which is drawn with a height of 20.
                                StringScript.Append("document.write  ('<br>');")
                                StringScript.Append(JSFunction2).Append("'FFFFFFCCCCCCC0C0C0999999808080666666333333000000','20'))}")
                        End Select
                        StringScript.Append(Me.SCRIPT_END)
                        Page.RegisterClientScriptBlock(JSFunction1, StringScript.ToString)
                    End If
                Else
                    ' there is no JS version in this browser
                    Me.bScript = False
                End If
            End If
        End Sub


        Protected Overrides Sub Render(ByVal output As HtmlTextWriter)
            ' This is where we render the control
            If Me.Visible Then
                With output
                    ' LicenseInfo must be set before RenderKolorPicker runs, because that method
                    ' reads it to decide on the evaluation notice.
                    LicenseInfo = EvalCopyText()
                    ' Markers around the output carry _kpID and the license result, so each
                    ' picker's markup can be located in the page source.
                    .Write(vbCrLf & "<!-- Fenrerix KolorPicker 2.7 - " & _kpID & " - " & LicenseInfo & " - start -->" & "<!-- Download at www.vendor.example -->" & vbCrLf)
                    .Write(RenderKolorPicker())
                    .Write("<!-- Fenrerix KolorPicker - " & _kpID & " - end -->" & vbCrLf)
                End With
            End If
        End Sub


        ''' <summary>
        ''' Builds the whole picker as one string, using ~c~ as a placeholder for _kpID that Replace
        ''' swaps in later. The layout depends on bJavaScript, PopUpPalette, ShowColorCode, Enabled
        ''' and EvalCopyDetected.
        ''' </summary>
        Friend Function RenderKolorPicker() As String

            ' This function renders the KolorPicker ... or not!
            Dim StrBuild1, Kcolor, KStyle, ShowMode As String
            Dim FStyle As String = ""
            Dim strBuild4 As New StringBuilder
            Dim IsPopUp As Boolean


            With strBuild4

                '// Call the server side method with the selected color

                Kcolor = SelectedColorHTML()

                '// Build the text style used for the selected color

                KStyle = BuildOutputTextStyle()

                If Me.ShowColorCode Then
                    ShowMode = ""
                Else
                    ShowMode = "K"  ' minimalist view
                End If

                ' bJavaScript holds the value OnPreRender read from the browser, or its True
                ' default when OnPreRender skipped detection.
                If Me.bJavaScript Then
                    IsPopUp = Me.PopUpPalette

                    ' Handlers are written only for an enabled picker; a disabled one gets rows
                    ' called with eOK 'N', which never reference them.
                    If Not Me.EvalCopyDetected AndAlso Me.Enabled Then
                        ' javascripts
                        .Append(SCRIPT_BEGIN)
                        ' CellEnd ends each plain HTML palette cell. Here it wires the cell to
                        ' this picker's click and over handlers. Otherwise cells close without
                        ' handlers.
                        Me.CellEnd = """ onclick=""" & Me._kpID & "click(this)"" onmouseover=""" & Me._kpID & "over(this)""></td>"
                        ' StrBuild1 opens a swatch table whose cell color is the clicked cell's
                        ' id; it is spliced into a JavaScript string literal through '+obj.id+',
                        ' and TABLE_BEGIN is left open so that attributes can follow.
                        StrBuild1 = Me.TABLE_BEGIN & " border=""1"" width=""100%""><tr><td width=""16"" bgcolor=""'+obj.id+'"""

                        ' IE handlers reach elements through their ids as globals
                        ' (~c~OverC.innerHTML); other browsers go through GetElementJS.
                        If isIE Then
                            ' IE's JavaScript for KolorPicker
                            If ShowMode = "" Then
                                ' The over handler previews the hovered color in the OverC cell
                                ' and writes its code into the val cell.
                                .Append("function ~c~over(obj) {~c~OverC.innerHTML='").Append(StrBuild1).Append(" ID=""~c~mo"">&nbsp;</td></tr></table>';~c~val.innerHTML=obj.id}").Append(vbCrLf)
                            End If
                            ' The click handler first redraws the SelC swatch; the rest of its
                            ' body is appended below for both browser forms.
                            .Append("function ~c~click(obj) {~c~SelC.innerHTML='").Append(StrBuild1)
                        Else
                            ' NS's Script for KolorPicker
                            If ShowMode = "" Then
                                .Append("function ~c~over(obj) {").Append(GetElementJS).Append("  ('~c~OverC').innerHTML='").Append(StrBuild1).Append(" ID=""~c~mo"">&nbsp;</td></tr></table>';").Append(GetElementJS).Append("  ('~c~val').innerHTML=obj.id}").Append(vbCrLf)
                            End If
                            .Append("function ~c~click(obj) {").Append(GetElementJS).Append("  ('~c~SelC').innerHTML='").Append(StrBuild1)
                        End If
                        ' In pop-up mode, the redrawn swatch keeps the onclick that reopens the
                        ' palette.
                        If IsPopUp And Me.Enabled Then .Append(" onclick=""~c~Show()"" style=""cursor:hand""")
                        ' Closes the string literal and copies the clicked code into input ~c~,
                        ' the field posted back under UniqueID.
                        .Append(">&nbsp;&nbsp;</td></tr></table>';").Append(GetElementJS).Append("  ('~c~').value=obj.id")
                        ' With typing allowed, the new code is selected so the user can overwrite
                        ' it at once.
                        If Me.AllowTyping Then .Append(";").Append(GetElementJS).Append("  ('~c~').select()")
                        If Me.ClickJS1 <> "" Then .Append(";").Append(Me.ClickJS1)
                        ' AutoPostBack takes precedence: the postback call takes the place of the
                        ' Hide call, so a pop-up palette is not hidden before the page submits.
                        If Me.AutoPostBack Then
                            .Append(";").Append(Me.Page.GetPostBackEventReference(Me))
                        ElseIf IsPopUp Then
                            .Append(";~c~Hide()")
                        End If
                        .Append("}").Append(vbCrLf)
                        ' In full mode Hide also clears the preview cells, so a reopened palette
                        ' does not show the last hovered color.
                        If IsPopUp Then
                            .Append("function ~c~Hide() {").Append(GetElementJS).Append("  ('~c~Palette').style.visibility='hidden';")
                            If ShowMode = "" Then .Append(GetElementJS).Append("  ('~c~OverC').innerHTML='';").Append(GetElementJS).Append("  ('~c~val').innerHTML=''")
                            .Append("}").Append(vbCrLf)
                            .Append("function ~c~Show() {").Append(GetElementJS).Append("  ('~c~Palette').style.visibility='visible'}")
                        End If
                        .Append(SCRIPT_END)
                    End If

                    '// The table containing all the color functions

                    If Me.BackColor.ToString <> "Color [Empty]" Then FStyle = " bgcolor=""" & ColorTranslator.ToHtml(Me.BackColor) & """ "

                    .Append("<table id=""~c~main"" cellpadding=""0"" border=""0"" cellspacing=""")
                    If ShowMode = "K" Then .Append("0""") Else .Append("4""")  '// important if the control is within 
                    '// another table from the developer (this ensure a small margin) 

                    If Not (IsPopUp And ShowMode = "K") Then
                        .Append(" style=""").Append(BuildKolorPickerStyle()).Append("""")
                        If Me.CssClass <> "" Then .Append(" class=""").Append(Me.CssClass).Append(""" ")
                    ElseIf Me.Attributes("style") IsNot Nothing Then
                        .Append(" style=""").Append(Me.Attributes("style")).Append(";""")
                    End If

                    .Append("><tr>")

                    '// The 1st column is the selected color or the color in the palette being selected

                    .Append("<td valign=""top"">")

                    '// Create the window displaying the color selected; this window is common
                    '// to both IE and NS in a pop-up form

                    .Append(TABLE_BEGIN).Append(" border=""0"" style=""").Append(KStyle).Append(""">")
                    ' SelC is the cell the click handler rewrites; FStyle gives it the control's
                    ' background.
                    .Append("<tr><td id=""~c~SelC""").Append(FStyle)

                    If ShowMode = "K" Then
                        .Append(">")
                    Else
                        .Append(" width=""30%"">")
                    End If

                    '// Render the selected color as HTML cells in a table

                    .Append(TABLE_BEGIN).Append(" border=""1"" width=""100%""><tr><td width=""16"" bgcolor=""").Append(Kcolor).Append("""")
                    ' Clicking the current swatch opens the pop-up palette; a disabled picker gets
                    ' no handler.
                    If IsPopUp And Me.Enabled Then .Append(" style=""cursor:hand"" onclick=""~c~Show()"" ")
                    .Append(">&nbsp;&nbsp;</td></tr></table>")

                    ' The input's id is ~c~ (later _kpID), which the handlers use, and its name is
                    ' UniqueID, the key LoadPostData reads.
                    .Append("</td><td").Append(FStyle).Append("><input id=""~c~"" name=""").Append(Me.UniqueID)
                    If Me.ShowColorCode Then
                        .Append(""" type=""text"" maxlength=""15"" style=""width:80""")
                    Else
                        ' In minimalist mode the code still posts back, through a hidden input.
                        .Append(""" type=""hidden""")
                    End If
                    .Append(" value=""").Append(Kcolor).Append("""")
                    If Me.AccessKey <> "" Then .Append(" accesskey=""").Append(Me.AccessKey).Append("""")
                    ' Browsers do not submit a disabled input, so its value does not come back on
                    ' postback.
                    If Not Me.Enabled Then .Append(" disabled=""disabled""")
                    If Not Me.AllowTyping Then .Append(" readonly=""readonly""")
                    .Append(">&nbsp;</td></tr>")

                    '// render the current color selected from the palette

                    If ShowMode = "" Then
                        ' Full mode adds a second row in which OverC and val show the hovered
                        ' color and its code; they start with the selected color when inline and
                        ' start empty in pop-up mode.
                        .Append("<tr><td id=""~c~OverC"" width=""30%""").Append(FStyle).Append(">")
                        If Not IsPopUp Then .Append(TABLE_BEGIN).Append(" border=""1"" width=""100%"" bgcolor=""").Append(Kcolor).Append("""><tr><td width=""16"">&nbsp;</td></tr></table>").Append(vbCrLf)
                        .Append("</td><td id=""~c~val""").Append(FStyle).Append(">")
                        If Not IsPopUp Then .Append(Kcolor)
                        .Append("</td></tr>")
                    End If
                    .Append("</table>")

                    '// show the insertion string if this is an evaluation copy

                    If Not Me.EvalCopyDetected AndAlso LicenseInfo = "-" AndAlso Not (ShowMode = "K" And IsPopUp) Then
                        ' The notice goes here unless the picker is both minimalist and pop-up; in
                        ' that case it is written inside the pop-up window further down.
                        .Append(STRING_FENRERIX1)
                        If Me.Palette = KPalette.WebSafe Or Me.Palette = KPalette.Gradient Then .Append(STRING_FENRERIX2)
                    End If

                    ' Closes the swatch column, adds a spacer column and opens the palette column;
                    ' only an inline palette gets BackColorPalette here, because a pop-up takes it
                    ' on its own window below.
                    .Append("</td><td valign=""top""><center></td><td valign=""top""")
                    If Me._BackColorPalette.ToString <> "Color [Empty]" AndAlso Not IsPopUp Then .Append(" bgcolor=""").Append(ColorTranslator.ToHtml(Me._BackColorPalette)).Append("""")
                    .Append("><center>")

                    If Not Me.EvalCopyDetected Then
                        If IsPopUp Then
                            ' prepare the palette window that pops up next to the selected color
                            .Append("<span style=""position:absolute;")
                            ' The span stays hidden until ~c~Show sets its visibility; the z-index
                            ' keeps it above surrounding content.
                            .Append("visibility:hidden;z-index:1000;"" id=""~c~Palette""><table cellspacing=0 cellpadding=3 style=""border-width:1px;border-style:Solid;border-color:Gray;"" bgcolor=""")
                            If Me._BackColorPalette.ToString <> "Color [Empty]" Then
                                .Append(ColorTranslator.ToHtml(Me._BackColorPalette))
                            Else
                                .Append("#E0E0E0")
                            End If
                            .Append("""><tr><td align=center>")
                        End If
                        ' Placeholders become _kpID here, so anything appended later writes _kpID
                        ' directly, as the Close link does.
                        .Replace("~c~", Me._kpID)

                        If Me.bScript Then .Append(Me.SCRIPT_BEGIN)
                        ' Calls the palette function that OnPreRender registered under the same
                        ' name, e.g. FenrerixPaletteWebSafe  ('Picker1','Y'); the two methods must
                        ' build the name the same way.
                        .Append("FenrerixPalette").Append(Me.Palette.ToString & ShowMode).Append("  ('").Append(Me._kpID).Append("',")
                        ' Enabled decides eOK, so a disabled picker draws inert cells.
                        If Me.Enabled Then
                            .Append("'Y'")
                        Else
                            .Append("'N'")
                        End If
                        .Append(");").Append(vbCrLf)
                    Else
                        ' With EvalCopyDetected set, rows come from KDocumentWrite as finished
                        ' tables, and in pop-up mode no palette is written at all.
                        If Not IsPopUp Then
                            ' Rows and heights mirror the script version in OnPreRender, so a
                            ' change to one palette has to be made in both places.
                            Select Case Me.Palette
                                Case KPalette.Basic
                                    .Append(KDocumentWrite("FF0000400000800000C00000FF4040FF8080FFC0C0000000", "10"))
                                    .Append(KDocumentWrite("FFFF00404000808000C0C000FFFF40FFFF80FFFFC0202020", "10"))
                                    .Append(KDocumentWrite("00FF0000400000800000C00040FF4080FF80C0FFC0404040", "10"))
                                    .Append(KDocumentWrite("00FFFF00404000808000C0C040FFFF80FFFFC0FFFF808080", "10"))
                                    .Append(KDocumentWrite("0000FF0000400000800000C04040FF8080FFC0C0FFC0C0C0", "10"))
                                    .Append(KDocumentWrite("FF00FF400040800080C000C0FF40FFFF80FFFFC0FFFFFFFF", "10"))
                                Case KPalette.Gradient
                                    .Append(KDocumentWrite("0000001111112D2D2D4343435B5B5B7373738B8B8BA2A2A2B9B9B9D0D0D0E6E6E6FFFFFF", "10"))
                                    .Append(KDocumentWrite("7F7F00BFBF00FFFF00FFFF40FFFF80FFFFBF525330898A49AEA945C3BE71E0DCAAFCFAE1", "10"))
                                    .Append(KDocumentWrite("407F0060BF0080FF00A0FF40C0FF80DFFFBF3B5738668F5A7F97578A9B55B7C296E6EBD5", "10"))
                                    .Append(KDocumentWrite("007F4000BF6000FF8040FFA080FFC0BFFFDF033D214380597FA37C8DAE94ACC6B5DDEBE2", "10"))
                                    .Append(KDocumentWrite("007F7F00BFBF00FFFF40FFFF80FFFFBFFFFF033D3D347D7E609A9F96BDC4B5D1D7E2F1F4", "10"))
                                    .Append(KDocumentWrite("00407F0060BF0080FF40A0FF80C0FFBFDFFF1B2C4838537657708F7792ACA8BED1DEEBF6", "10"))
                                    .Append(KDocumentWrite("00007F0000BF0000FF4040FF8080FFBFBFFF212143373E68444F75585E828687A4D2D1E1", "10"))
                                    .Append(KDocumentWrite("40007F6000BF8000FFA040FFC080FFDFBFFF30244954466F655A7F7262849E8FA9DCD1DF", "10"))
                                    .Append(KDocumentWrite("7F007FBF00BFFF00FFFF40FFFF80FFFFBFFF4A234A794A729363869D7292C0A0B6ECDAE5", "10"))
                                    .Append(KDocumentWrite("7F003FBF005FFF007FFF409FFF80BFFFBFDF451528823857A94A76BC6F95D8A5BBF7DDE9", "10"))
                                    .Append(KDocumentWrite("800000C00000FF0000FF4040FF8080FFC0C044141582393CAA4D4EBC6E6ED8A3A4F8DDDD", "10"))
                                    .Append(KDocumentWrite("7F3F00BF5F00FF7F00FF9F40FFBF80FFDFBF482C1B855A40B27C51C49B71E1C4A8FDEEE0", "10"))
                                Case KPalette.GreyScale
                                    .Append(KDocumentWrite("FFFFFFF9F9F9F3F3F3EDEDEDE7E7E7E1E1E1DBDBDBD5D5D5CFCFCFC9C9C9", "16"))
                                    .Append(KDocumentWrite("C3C3C3BDBDBDB7B7B7B1B1B1ABABABA5A5A59F9F9F9999999393938D8D8D", "16"))
                                    .Append(KDocumentWrite("8787878181817B7B7B7575756F6F6F6969696363635D5D5D575757515151", "16"))
                                    .Append(KDocumentWrite("4B4B4B4545453F3F3F3939393333332D2D2D2727272121211B1B1B000000", "16"))
                                Case Else   '// web safe
                                    .Append(KDocumentWrite("0033663366993366CC0033990000990000CC000066", "10"))
                                    .Append(KDocumentWrite("0066660066990099CC0066CC0033CC0000FF3333FF333399", "10"))
                                    .Append(KDocumentWrite("66999900999933CCCC00CCFF0099FF0066FF3366FF3333CC666699", "10"))
                                    .Append(KDocumentWrite("33996600CC9900FFCC00FFFF33CCFF3399FF6699FF6666FF6600FF6600CC", "10"))
                                    .Append(KDocumentWrite("33993300CC6600FF9966FFCC66FFFF66CCFF99CCFF9999FF9966FF9933FF9900FF", "10"))
                                    .Append(KDocumentWrite("00660000CC0000FF0066FF9999FFCCCCFFFFCCCCFFCC99FFCC66FFCC33FFCC00FF9900CC", "10"))
                                    .Append(KDocumentWrite("00330000993333CC3366FF6699FF99CCFFCCFFFFFFFFCCFFFF99FFFF66FFFF00FFCC00CC660066", "10"))
                                    .Append(KDocumentWrite("33330000990066FF3399FF66CCFF99FFFFCCFFCCCCFF99CCFF66CCFF33CCCC0099993399", "10"))
                                    .Append(KDocumentWrite("33660066990099FF33CCFF66FFFF99FFCC99FF9999FF6699FF3399CC3399990099", "10"))
                                    .Append(KDocumentWrite("66663399CC00CCFF33FFFF66FFCC66FF9966FF6666FF0066CC6699993366", "10"))
                                    .Append(KDocumentWrite("999966CCCC00FFFF00FFCC00FF9933FF6600FF0033CC0066660033", "10"))
                                    .Append(KDocumentWrite("996633CC9900FF9900CC6600FF3300FF0000CC0000990033", "10"))
                                    .Append(KDocumentWrite("663300996600CC3300993300990000800000993333", "10"))
                                    .Append("<br>")
                                    .Append(KDocumentWrite("FFFFFFCCCCCCC0C0C0999999808080666666333333000000", "20"))
                            End Select
                        End If
                    End If

                    If Not Me.EvalCopyDetected Then
                        ' Closes the script block opened before the palette call.
                        If Me.bScript Then .Append(Me.SCRIPT_END)

                        If IsPopUp Then
                            ' Footer of the pop-up window, with a Close link that calls the Hide
                            ' function written above.
                            .Append(TABLE_BEGIN).Append("width=""100%""><tr><td width=""80%"">&nbsp;</td><td><small>")
                            .Append("<a href=""javascript:" & Me._kpID & "Hide()"">Close</a></small>&nbsp;</td></tr></table>")
                            ' Minimalist pop-up pickers show the evaluation notice here instead of
                            ' under the swatch.
                            If ShowMode = "K" AndAlso LicenseInfo = "-" Then
                                .Append(STRING_FENRERIX1)
                                If Me.Palette = KPalette.WebSafe Or Me.Palette = KPalette.Gradient Then
                                    .Append(STRING_FENRERIX2)
                                End If
                            End If
                            .Append("</td></tr></table></span>")
                        End If
                    End If
                    .Append("</center></td></tr></table>").Append(vbCrLf) ' end palette window 
                Else        ' Assume that the browser doesn't support JS or CSS ... render only the empty Kcolor

                    ' The layout without JavaScript has a static swatch and a text input; the
                    ' color can change only by typing, and only when AllowTyping leaves the input
                    ' writable.
                    .Append("<table id=""~c~main"" cellpadding=""0"" cellspacing=""4"" border=""0"" ")
                    .Append(" style=""").Append(BuildKolorPickerStyle()).Append("""")
                    If Me.CssClass <> "" Then .Append(" class=""").Append(Me.CssClass).Append(""" ")
                    .Append("><tr><td valign=""top"">").Append(vbCrLf)
                    .Append(TABLE_BEGIN).Append(" border=""1"" width=""100%"" bgcolor=""").Append(Kcolor).Append("""><tr><td width=""16"">&nbsp;</td></tr></table>").Append(vbCrLf)
                    .Append("</td><td><input id=""~c~"" name=""").Append(Me.UniqueID).Append("""")
                    .Append(" type=""text"" maxlength=""15"" style=""width:80"" value=""").Append(Kcolor).Append("""")
                    If Me.AccessKey <> "" Then .Append(" accesskey=""").Append(Me.AccessKey).Append("""")
                    If Not Me.Enabled Then .Append(" disabled=""disabled""")
                    If Not Me.AllowTyping Then .Append(" readonly=""readonly""")
                    .Append(">&nbsp;</td></tr></table>")
                    ' This layout replaces its placeholders here, since the replacement in the
                    ' scripted branch is not reached.
                    .Replace("~c~", Me._kpID)
                End If
            End With
            Return strBuild4.ToString
        End Function


        ''' <summary>
        ''' Returns one palette row for a string of concatenated six-character hex codes and a row
        ''' height; theHeight is written into the markup as is.
        ''' </summary>
        Private Function KDocumentWrite(ByVal colors As String, Optional ByVal theHeight As String = "10") As String
            ' The purpose of this function is to generate a table filled in with html cells each with a specific
            ' background color determined by the chosen colors. With script enabled it calls the RowOfColors javascript
            ' that returns a string that illustrate the background colors.

            Dim Hcolor As String
            Dim Item1 As Integer
            Dim StrBuilder As New StringBuilder

            With StrBuilder

                If Me.bScript And Not Me.EvalCopyDetected Then

                    ' RowOfColors javascript outputs the theHeight parameter and the color InnerCell name

                    .Append("document.write  (FenrerixRowOfColors(eOK,'").Append(colors).Append("',0,").Append(theHeight).Append("));").Append(vbCrLf)

                Else
                    ' If JScript is not supported, assume that all browsers are able to decipher 
                    ' HTML tags. Begin building the table with the selected colors

                    .Append(TABLE_BEGIN).Append(" border=""0"" style=""cursor:hand""><tr height=""").Append(theHeight).Append(""">")
                    ' Integer division counts whole codes only: 48 characters give indices 0 to 7,
                    ' each Substring taking six characters from Item1*6, and an incomplete
                    ' trailing group is dropped.
                    For Item1 = 0 To (Len(colors) \ 6) - 1
                        Hcolor = colors.Substring((Item1 * 6), 6)
                        ' The id holds the '#'-prefixed code, as in the script rows, so any
                        ' handlers attached through CellEnd read the color from obj.id.
                        .Append("<td width=""15"" bgcolor=""#").Append(Hcolor).Append(""" id=""#").Append(Hcolor).Append(Me.CellEnd)
                    Next
                    .Append("</tr></table>")                                        ' Close the table row and the table

                End If
                Return .ToString
            End With
        End Function


        ''' <summary>
        ''' Gives the stored color in ToHtml form, either a name such as White or a #RRGGBB code;
        ''' RenderKolorPicker uses it for the swatch, the input value and the preview.
        ''' </summary>
        Public Function SelectedColorHTML() As String
            ' Extract the selected Color in function of the Color object and convert it to HTML ex: "#FFFFFF"
            Return ColorTranslator.ToHtml(SelectedColor)
        End Function


        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' _kpID is the name of the control 
            _kpID = Replace(Me.UniqueID, ":", "_")
            MyBase.OnLoad(e)
        End Sub


        ''' <summary>
        ''' CSS for the swatch table, built from ForeColor and Font; each part is added only when
        ''' set, so an unstyled control gives an empty string.
        ''' </summary>
        Private Function BuildOutputTextStyle() As String
            ' This function builds the text style from the font and fore color settings
            Dim Decorations As String = ""

            With New StringBuilder
                If Not ForeColor.IsEmpty Then _
                    .Append("color:").Append(ColorTranslator.ToHtml(Me.ForeColor)).Append(";")
                If Me.Font.Name <> "" Then _
                    .Append("font-family:").Append(Me.Font.Name).Append(";")
                If Me.Font.Bold Then _
                    .Append("font-weight:bold;")
                If Me.Font.Italic Then _
                    .Append("font-style:italic;")
                ' FontUnit.ToString includes the unit, e.g. 12pt.
                If Not Me.Font.Size.IsEmpty Then _
                    .Append("font-size:").Append(Me.Font.Size.ToString).Append(";")
                ' Decorations are collected with trailing spaces, e.g. Underline plus Strikeout
                ' gives text-decoration:underline line-through ;
                If Me.Font.Underline Then Decorations &= "underline "
                If Me.Font.Overline Then Decorations &= "overline "
                If Me.Font.Strikeout Then Decorations &= "line-through "
                If Decorations <> "" Then _
                    .Append("text-decoration:").Append(Decorations).Append(";")
                Return .ToString
            End With
        End Function


        ''' <summary>
        ''' Inline style for the outer table; the developer's style attribute comes first, so in CSS
        ''' the declarations built below override any property it repeats.
        ''' </summary>
        Private Function BuildKolorPickerStyle() As String
            ' Set the appearance of the KolorPicker control
            With New StringBuilder
                If Not Me.Attributes("style") Is Nothing Then _
                    .Append(Me.Attributes("style")).Append(";")
                If Not Me.BorderWidth.IsEmpty Then _
                    .Append("border-width:").Append(Me.BorderWidth.ToString).Append(";")
                ' BorderStyle.ToString yields the enum member name, so this also runs for NotSet
                ' and writes border-style:NotSet;
                If Me.BorderStyle.ToString <> "" Then _
                    .Append("border-style:").Append(Me.BorderStyle.ToString).Append(";")

                If Not Me.BackColor.IsEmpty Then _
                    .Append("background-color:").Append(ColorTranslator.ToHtml(Me.BackColor)).Append(";")
                If Not Me.BorderColor.IsEmpty Then _
                    .Append("border-color:").Append(ColorTranslator.ToHtml(Me.BorderColor)).Append(";")
                If Not Me.ForeColor.IsEmpty Then _
                    .Append("color:").Append(ColorTranslator.ToHtml(Me.ForeColor)).Append(";")
                Return .ToString
            End With
        End Function


        ''' <summary>
        ''' Returns the license result used by Render: four characters taken from the registration
        ''' line when the line checks out, or "-" for an evaluation copy. The result is kept in
        ''' Page.Cache under _kpID plus "L", so the file is read again only when that entry is
        ''' absent.
        ''' </summary>
        Private Function EvalCopyText() As String

            ' Determine if the copy has been registered (license purchased)
            ' If not, the evaluation text is shown in the rendered control

            EvalCopyText = CStr(Page.Cache.Item(Me._kpID & "L"))

            ' An absent cache entry triggers the file check; CStr of Nothing gives an empty
            ' string.
            If EvalCopyText = "" Then

                ' Check the local registration file

                EvalCopyText = UCase(LegitCode1)
                Dim kn1, kn2, kv As Integer

                If Len(EvalCopyText) > 0 Then

                    ' Characters 8 and 9 seed the expected code; Z and Y map back to O and I,
                    ' undoing the substitution that FenrerixCode makes at its end.
                    kn1 = Asc(Mid(EvalCopyText, 8, 1))  ' extract the 8th char
                    If kn1 = Asc("Z") Then kn1 = Asc("O")
                    If kn1 = Asc("Y") Then kn1 = Asc("I")
                    kn2 = Asc(Mid(EvalCopyText, 9, 1)) ' extract the 9th char
                    If kn2 = Asc("Z") Then kn2 = Asc("O")
                    If kn2 = Asc("Y") Then kn2 = Asc("I")

                    ' Character 6 is the factor; Val of a non-digit gives 0, which skips the
                    ' comparison.
                    kv = CInt(Val(Mid(EvalCopyText, 6, 1)))  ' extract multiplication factor
                    If kv > 0 And kv < 4 Then
                        ' if it does not correspond, display the FENRERIX1 string
                        If Mid(EvalCopyText, 8) = FenrerixCode(kn1, kn2, kv) Then
                            EvalCopyText = Mid(EvalCopyText, 6, 4)
                        Else
                            EvalCopyText = "-"
                        End If
                    End If
                Else
                    ' No registration line means an evaluation copy.
                    EvalCopyText = "-"
                End If

                Page.Cache.Item(Me._kpID & "L") = EvalCopyText
            End If

        End Function


        ''' <summary>
        ''' Reads the trimmed first line of a license file in the assembly's folder; any failure,
        ''' including a missing file, gives an empty string.
        ''' </summary>
        Private Function LegitCode1() As String

            ' Open the .lic file which contains the local registration

            Dim codeStr As String = ""
            ' Add the application directory to the directory for the license file
            Dim appDir As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase) & "\"

            Try
                ' strip the "file:\" prefix of the code base
                appDir = Right(appDir, Len(appDir) - 6)

                Dim sr As System.IO.StreamReader = System.IO.File.OpenText(appDir & "Fenrerix.KolorPicker.LIC")
                ' Only the first line counts; Trim of Nothing, as ReadLine returns for an empty
                ' file, gives an empty string.
                codeStr = Trim(sr.ReadLine)
                sr.Close()
            Catch ex As Exception

                ' The file may not exist on the developer side when the web is developed
                codeStr = ""
            End Try

            Return codeStr
        End Function


        Private Function FenrerixCode(ByVal c1 As Integer, ByVal c2 As Integer, ByVal k As Integer) As String

            ' This function computes the registration code expected from the two letters and the
            ' factor k read from the registration file.

            Dim f, g, newcode As String

            f = Chr(c1)
            g = Chr(c2)
            newcode = f & g & Strings.Format((Asc(f) - 61), "00") & Strings.Format((Asc(g) - 60), "00") & "-"

            f = Chr(c2 - 1)
            g = Chr(c1 + k)
            newcode &= f & g & Strings.Format((Asc(f) - 64), "00") & Strings.Format((Asc(g) - 63), "00") & "-"

            f = Chr(c1 - 1)
            g = Chr(c2 + 3)
            newcode &= f & g & Strings.Format((Asc(g) - 65), "00") & Strings.Format((Asc(g) - 57), "00") & "-"

            f = Chr(c2 - 2)
            g = Chr(c1 + 1)
            ' Mid keeps at most the first four digits of the formatted value.
            newcode &= f & g & Mid(Strings.Format((120 * Asc(f)) + 202 + k, "0000"), 1, 4) & "-"

            f = Chr(c1 + 3)
            g = Chr(c2 + 2)
            newcode &= f & g & Strings.Format((Asc(g) - 63), "00") & (Strings.Format((Asc(f) - 61), "00"))

            ' Cancel the O and I which can be confused with numbers
            newcode = Replace(newcode, "O", "Z") : newcode = Replace(newcode, "I", "Y")

            Return newcode
        End Function


        ''' <summary>
        ''' The numeric values are fixed; the member names also appear in client function names and
        ''' in the Palette designer default.
        ''' </summary>
        Public Enum KPalette As Integer
            Basic = 0
            WebSafe = 1
            Gradient = 2
            GreyScale = 3
        End Enum

    End Class

End Namespace
