Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports Jint
Imports Xunit

''' <summary>
''' Each test renders a control through a full page request and checks the HTML. Some tests then run
''' the rendered script handlers in a JavaScript engine to check their browser behaviour.
''' </summary>
Public Class ControlTests

    ' A page that holds one control. A TextBox insists on a server form, which this page waives.
    Private Class HostPage
        Inherits Page
        Public Held As Control
        ''' <summary>
        ''' Adding the control here, at the start of the page life cycle, puts it in the tree before
        ''' Init, so its OnInit runs and sets the ime-mode and text-align styles before rendering.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Controls.Add(Held)
        End Sub
        Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
        End Sub
    End Class

    ' Processes a request for a page holding the control and returns the HTML it sends.
    Private Shared Function Render(ByVal control As Control) As String
        Dim writer As New StringWriter()
        ' Held has to be set before ProcessRequest, because FrameworkInitialize reads it when the
        ' page builds its tree.
        Dim page As New HostPage With {.Held = control}
        ' ProcessRequest runs the whole life cycle synchronously, and the response writes into the
        ' StringWriter, so the finished page text is in writer when it returns.
        page.ProcessRequest(New HttpContext(New HttpRequest("Default.aspx", "http://localhost/Default.aspx", ""), New HttpResponse(writer)))
        Return writer.ToString()
    End Function

    Private Shared Function Attribute(ByVal html As String, ByVal name As String) As String
        ' The leading space and quotes match only a whole attribute. The match is case-sensitive,
        ' so name must use the control's casing, such as "onFocus". A missing attribute yields an
        ' empty string. HtmlDecode turns encoded quotes in handler text, like those around
        ' '#FFFFCC', back into script.
        Return WebUtility.HtmlDecode(Regex.Match(html, " " & name & "=""([^""]*)""").Groups(1).Value)
    End Function

    ' Runs the rendered handler as a browser does: its text is the body of a function called
    ' with this bound to the input, whose value is stored as a string.
    Private Shared Function Fire(ByVal html As String, ByVal handler As String, ByVal value As String, Optional ByVal keyCode As Integer = 0) As Engine
        ' The stub input supplies only what the handlers touch. The value setter coerces to a
        ' string as the DOM does, focus records that it was called, and alert collects messages.
        ' The event is passed as a parameter and also as window.event, so handlers written either
        ' way see the same object.
        Dim engine As New Engine()
        engine.SetValue("typed", value)
        engine.Execute("var alerts=[];function alert(m){alerts.push(m)};" &
            "var input={focused:false,style:{},select:function(){},focus:function(){this.focused=true}," &
            "get value(){return this.v},set value(x){this.v=String(x)}};input.value=typed;" &
            "var event={keyCode:" & keyCode & "};var window={event:event};" &
            "(function(event){" & Attribute(html, handler) & "}).call(input,event);")
        Return engine
    End Function

    Private Shared Function Blurred(ByVal html As String, ByVal value As String) As String
        ' Returns the input's value after onBlur has rewritten it.
        Return Fire(html, "onBlur", value).Evaluate("input.value").AsString()
    End Function

    Private Shared Function Passes(ByVal html As String, ByVal key As Char) As Boolean
        ' A key counts as blocked only when the handler sets window.event.returnValue to false.
        ' Leaving it undefined counts as letting the key through.
        Return Fire(html, "onkeyPress", "", AscW(key)).Evaluate("window.event.returnValue!==false").AsBoolean()
    End Function

    <Fact>
    Public Sub CustomTextWritesImeModeAndAlign()
        Dim html = Render(New custom_text.customText With {.ImeMode = custom_text.customText.CustomImeModeList.active})
        Assert.Matches("<input [^>]*type=""text""", html)
        ' The expected text relies on ime-mode being written before text-align and on the
        ' alignment defaulting to left.
        Assert.Contains("ime-mode:active;text-align:left;", html)
    End Sub

    <Fact>
    Public Sub CustomNumberTextWritesStylesAndScripts()
        Dim html = Render(New custom_number_text.customNumberText With {.Aligen = custom_number_text.customNumberText.CustomAlignList.center, .onkeyPress = "check()"})
        Assert.Contains("ime-mode:disabled;text-align:center;", html)
        Assert.Contains("this.select()", Attribute(html, "onFocus"))
        Assert.Contains("isNaN(this.value)", Attribute(html, "onBlur"))
        Assert.Equal("check()", Attribute(html, "onkeyPress"))
    End Sub

    <Fact>
    Public Sub CustomLabelWritesAlign()
        Dim html = Render(New custom_label.customLabel With {.Text = "合計", .Aligen = custom_label.customLabel.CustomAlignList.justify})
        Assert.Matches("<span [^>]*style=""text-align:justify;"">合計</span>", html)
        Assert.Contains("text-align:left;", Render(New custom_label.customLabel()))
    End Sub

    <Fact>
    Public Sub CustomNumber2TextWritesStylesAndScripts()
        Dim html = Render(New custom_number2_text.customNumber2Text With {.ImeMode = custom_number2_text.customNumber2Text.CustomImeModeList.auto})
        Assert.Contains("ime-mode:auto;text-align:right;", html)
        Assert.Contains("this.select()", Attribute(html, "onFocus"))
        Assert.Contains("isNaN(this.value)", Attribute(html, "onBlur"))
        Assert.NotEmpty(Attribute(html, "onkeyPress"))
    End Sub

    <Fact>
    Public Sub CustomStringTextWritesStylesAndScripts()
        Dim html = Render(New custom_string_text.customStringText With {.Aligen = custom_string_text.customStringText.CustomAlignList.right, .onBlur = "done()"})
        ' ImeMode stays at its default, disabled. Aligen right is index 1 in _alignList, giving
        ' "right".
        Assert.Contains("ime-mode:disabled;text-align:right;", html)
        Assert.Contains("this.select()", Attribute(html, "onFocus"))
        ' Setting onBlur replaces the default handler, while onFocus keeps its default, which
        ' contains this.select().
        Assert.Equal("done()", Attribute(html, "onBlur"))
    End Sub

    <Fact>
    Public Sub CustomDateTextWritesStylesAndScripts()
        Dim dateBox As New custom_date_text.customDateText With {.ImeMode = custom_date_text.customDateText.CustomImeModeList.inactive}
        Dim initRaised = False
        AddHandler dateBox.Init, Sub() initRaised = True
        Dim html = Render(dateBox)
        ' A raised Init shows that the host page drove the control through its life cycle.
        Assert.True(initRaised)
        Assert.Contains("ime-mode:inactive;text-align:left;", html)
        ' A designer writes Aligen into markup only when it differs from the DefaultValue.
        dateBox.Aligen = custom_date_text.customDateText.CustomAlignList.right
        Assert.True(ComponentModel.TypeDescriptor.GetProperties(dateBox)("Aligen").ShouldSerializeValue(dateBox))
        Assert.Contains("this.select()", Attribute(html, "onFocus"))
        Assert.Contains("charAt(i)", Attribute(html, "onBlur"))
        Assert.Contains("event.keyCode", Attribute(html, "onkeyPress"))
    End Sub

    <Fact>
    Public Sub NumberBoxBlurGroupsThousandsAndRejectsNonNumbers()
        Dim html = Render(New custom_number_text.customNumberText())
        ' For example, "1234567.5" becomes "1,234,567.5", and an empty box becomes "0".
        Assert.Equal("1,234,567.5", Blurred(html, "1234567.5"))
        Assert.Equal("0", Blurred(html, ""))
        ' Non-numeric text raises an alert, takes the focus back and is left unchanged.
        Dim engine = Fire(html, "onBlur", "abc")
        Assert.Equal("数値を入力してください。", engine.Evaluate("alerts.join()").AsString())
        Assert.True(engine.Evaluate("input.focused").AsBoolean())
        Assert.Equal("abc", engine.Evaluate("input.value").AsString())
        ' onFocus strips the grouping commas so the raw number can be edited.
        Assert.Equal("1234567.5", Fire(html, "onFocus", "1,234,567.5").Evaluate("input.value").AsString())
    End Sub

    <Fact>
    Public Sub Number2BoxBlurNormalizesWithoutCommas()
        Dim html = Render(New custom_number2_text.customNumber2Text())
        Assert.Equal("1.5", Blurred(html, "1.50"))
        Assert.Equal("1234567", Blurred(html, "1234567"))
    End Sub

    <Fact>
    Public Sub DateBoxSlashesEveryTwoDigitsOnBlurAndStripsThemOnFocus()
        Dim html = Render(New custom_date_text.customDateText())
        Assert.Equal("16/01/15", Blurred(html, "160115"))
        ' Slashes are placed by counting digit pairs from the right, so an odd-length value leaves
        ' one leading digit: "60115" becomes "6/01/15".
        Assert.Equal("6/01/15", Blurred(html, "60115"))
        Assert.Equal("160115", Fire(html, "onFocus", "16/01/15").Evaluate("input.value").AsString())
    End Sub

    <Fact>
    Public Sub KeyFiltersLetOnlyTheirKeysThrough()
        ' Both number boxes have the same filter: digits, minus and period pass, and letters and
        ' slash are blocked.
        For Each html In {Render(New custom_number_text.customNumberText()), Render(New custom_number2_text.customNumber2Text())}
            Assert.True(Passes(html, "5"c) AndAlso Passes(html, "-"c) AndAlso Passes(html, "."c))
            Assert.False(Passes(html, "a"c) OrElse Passes(html, "/"c))
        Next
        Dim dateHtml = Render(New custom_date_text.customDateText())
        ' The date filter accepts slash but blocks minus, the opposite of the number boxes for
        ' those two keys.
        Assert.True(Passes(dateHtml, "5"c) AndAlso Passes(dateHtml, "/"c))
        Assert.False(Passes(dateHtml, "a"c) OrElse Passes(dateHtml, "-"c))
    End Sub
End Class
