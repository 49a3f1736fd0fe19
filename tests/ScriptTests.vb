Imports System.Text.RegularExpressions
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Xunit

''' <summary>One test a job: a page calls the library as a caller does, and the rendered HTML is read.</summary>
Public Class ScriptJobTests
    ''' <summary>The bodies of the page's script elements, the text a browser runs.</summary>
    Friend Shared Function Scripts(ByVal strHtml As String) As String
        ' The lazy (.*?) with Singleline lets a body span lines yet stop at the first </script>,
        ' so each script element yields its own body. When an assertion finds two registrations
        ' side by side, they sit in the same element. Tags that only have a src yield empty
        ' bodies.
        Return String.Join(vbLf, From m As Match In Regex.Matches(strHtml, "<script[^>]*>(.*?)</script>", RegexOptions.Singleline Or RegexOptions.IgnoreCase) Select m.Groups(1).Value)
    End Function

    <Fact>
    Public Sub StartupScript()
        ' The job registers three ways: through an instance bound to the page, through a shared
        ' overload taking the page, and through an overload with no page. The test in
        ' PagelessOverloadNeedsAPageHandler shows that last one reaches the page through the
        ' current handler.
        Dim strHtml = PageHost.Render(Sub(p)
                                          Call New ScriptMgr(p).RegisterStartupScript("a", "mgr();")
                                          ScriptRegister.RegisterStartupScript(p, "b", "page();")
                                          ScriptRegister.RegisterStartupScript("c", "current();")
                                      End Sub)
        ' All three texts appear back to back and in call order, so every route feeds the same
        ' startup registration.
        Assert.Contains("mgr();page();current();", Scripts(strHtml))
    End Sub

    <Fact>
    Public Sub ClientScriptBlock()
        Dim strHtml = PageHost.Render(Sub(p)
                                          Call New ScriptMgr(p).RegisterClientScriptBlock("a", "function mgr(){}")
                                          ScriptRegister.RegisterClientScriptBlock("b", "function current(){}")
                                      End Sub)
        ' Both block texts are adjacent, in call order, inside one script body.
        Assert.Contains("function mgr(){}function current(){}", Scripts(strHtml))
    End Sub

    <Fact>
    Public Sub OnSubmitStatement()
        Dim strHtml = PageHost.Render(Sub(p)
                                          Call New ScriptMgr(p).RegisterOnSubmitStatement("a", "mgr();")
                                          ScriptRegister.RegisterOnSubmitStatement("b", "current();")
                                      End Sub)
        ' The statements appear together, in call order, inside the generated WebForm_OnSubmit
        ' function and before its closing return true.
        Assert.Matches("WebForm_OnSubmit = function \(\) {\s*mgr\(\);current\(\);\s*return true;", Scripts(strHtml))
    End Sub

    <Fact>
    Public Sub ClientScriptInclude()
        Dim strHtml = PageHost.Render(Sub(p)
                                          Call New ScriptMgr(p).RegisterClientScriptInclude("a", "mgr.js")
                                          ScriptRegister.RegisterClientScriptInclude("b", "current.js")
                                      End Sub)
        ' Includes become separate src-only script tags with empty bodies, so the raw HTML is
        ' searched instead of Scripts.
        Assert.Contains("<script src=""mgr.js"" type=""text/javascript""></script>", strHtml)
        Assert.Contains("<script src=""current.js"" type=""text/javascript""></script>", strHtml)
    End Sub

    <Fact>
    Public Sub PostBackReferences()
        Dim strHtml = PageHost.Render(Sub(p)
                                          ' The button is added to the form so its reference names
                                          ' it as 'btn'. The HtmlForm is not a naming container,
                                          ' so no prefix is added.
                                          Dim objButton As New Button With {.ID = "btn"}
                                          p.Form.Controls.Add(objButton)
                                          For Each strRef In {New ScriptMgr(p).GetPostBackClientHyperlink(objButton, "a"),
                                                              ScriptRegister.GetPostBackClientHyperlink(objButton, "b"),
                                                              New ScriptMgr(p).GetPostBackEventReference(New PostBackOptions(objButton, "c")),
                                                              ScriptRegister.GetPostBackEventReference(New PostBackOptions(objButton, "d")),
                                                              New ScriptMgr(p).GetPostBackEventReference(objButton, "e", False),
                                                              ScriptRegister.GetPostBackEventReference(objButton, "f", False)}
                                              p.Form.Controls.Add(New LiteralControl("[" & strRef & "]"))
                                          Next
                                      End Sub)
        ' The hyperlink overloads carry a javascript: prefix; the event-reference overloads do
        ' not. Each reference holds its own argument, a to f, in list order.
        Assert.Contains("[javascript:__doPostBack('btn','a')][javascript:__doPostBack('btn','b')]" &
                        "[__doPostBack('btn','c')][__doPostBack('btn','d')][__doPostBack('btn','e')][__doPostBack('btn','f')]", strHtml)
        ' The references call __doPostBack, so the page must also define it.
        Assert.Contains("window.__doPostBack = function", Scripts(strHtml))
    End Sub

    <Fact>
    Public Sub OpenPageInFrame()
        Dim strHtml = PageHost.Render(Sub(p)
                                          Call New ScriptMgr(p).RegisterStartupScript("frame", ScriptTool.OpenPageInFrame("a.htm", "main", p), False)
                                          ScriptTool.OpenPageInFrame("b.htm", "side")
                                      End Sub)
        ' The pageless overload's text is the very first thing in the response, in its own
        ' uppercase SCRIPT element, ahead of the page markup.
        Assert.StartsWith("<SCRIPT>OpenPageInFrame(); function OpenPageInFrame(){parent.frames['side'].location='b.htm'; }</SCRIPT>", strHtml)
        ' The overload that takes the page returns its text, and this job registers it as a
        ' startup script, so it lands inside a script body.
        Assert.Contains("OpenPageInFrame(); function OpenPageInFrame(){parent.frames['main'].location='a.htm'; }", Scripts(strHtml))
    End Sub

    <Fact>
    Public Sub OpenPageInWindows()
        Dim strHtml = PageHost.Render(Sub(p)
                                          ScriptTool.OpenPageInWindows("a.htm")
                                          ScriptTool.OpenPageInWindows("b.htm", "named", EnumFun.OpenWindows.WindowOpenResizable.no, EnumFun.OpenWindows.WindowOpenScrollBars.no,
                                                                       EnumFun.OpenWindows.WindowOpenMenuBar.no, EnumFun.OpenWindows.WindowOpenToolBar.yes,
                                                                       EnumFun.OpenWindows.WindowOpenStatus.yes, EnumFun.OpenWindows.WindowOpenLocation.yes)
                                      End Sub)
        Dim strScripts = Scripts(strHtml)
        ' With only a URL given, the name is empty. The features default to resizable, scrollbars
        ' and menubar yes, and toolbar, status and location no.
        Assert.Contains("subWin = window.open('a.htm','','resizable=yes, scrollbars=yes, menubar=yes, toolbar=no, status=no, location=no'); subWin.focus()", strScripts)
        ' Each enum argument turns into yes or no for its feature, and the features keep the same
        ' order as the parameters.
        Assert.Contains("subWin = window.open('b.htm','named','resizable=no, scrollbars=no, menubar=no, toolbar=yes, status=yes, location=yes'); subWin.focus()", strScripts)
    End Sub

    <Fact>
    Public Sub CloseWebPage()
        ' The given prefix comes first, then a semicolon, then window.close(). That is why
        ' "before();" shows up with a doubled semicolon.
        Assert.Contains("before();;window.close();", Scripts(PageHost.Render(Sub(p) ScriptTool.CloseWebPageNoMsg("before();"))))
        Assert.Contains("window.opener = null;window.open('','_self');window.close();", Scripts(PageHost.Render(Sub(p) ScriptTool.CloseWebPageNoMsg())))
        ' The message is alerted first, then the same close sequence as the no-argument form
        ' follows.
        Assert.Contains("alert('bye');window.opener = null;window.open('','_self');window.close();", Scripts(PageHost.Render(Sub(p) ScriptTool.CloseWebPageShowMsg("bye"))))
    End Sub

    <Fact>
    Public Sub AlertAndRedirect()
        ' The first overload takes the page, the second the current request's handler; the second call is ignored.
        For Each strHtml In {PageHost.Render(Sub(p)
                                                 ScriptTool.AlertAndRedirect(p, "hi", "b.htm")
                                                 ScriptTool.AlertAndRedirect(p, "again", "c.htm")
                                             End Sub),
                             PageHost.Render(Sub(p)
                                                 ScriptTool.AlertAndRedirect("hi", "b.htm")
                                                 ScriptTool.AlertAndRedirect("again", "c.htm")
                                             End Sub)}
            Dim strScripts = Scripts(strHtml)
            ' The raw HTML shows the redirect written as a single javascript element marked defer.
            Assert.Contains("<script language='javascript' defer>alert('hi');top.location.href='b.htm'</script>", strHtml)
            Assert.Contains("alert('hi');top.location.href='b.htm'", strScripts)
            ' No "<script" appears inside any body, so the alert script is not wrapped in a second
            ' element.
            Assert.DoesNotContain("<script", strScripts)
            ' Searching the whole response proves the second call under the same page or handler
            ' left no trace at all.
            Assert.DoesNotContain("again", strHtml)
        Next
    End Sub
End Class

''' <summary>The rules the jobs rest on.</summary>
Public Class ScriptRuleTests
    <Fact>
    Public Sub FirstRegistrationUnderAKeyWins()
        Dim strScripts = ScriptJobTests.Scripts(PageHost.Render(Sub(p)
                                                                    Call New ScriptMgr(p).RegisterStartupScript("k", "first();")
                                                                    ' The instance bound to the page and the shared
                                                                    ' overload taking the page use key "k". Only the
                                                                    ' first text survives, so both write to one per-page
                                                                    ' registry.
                                                                    ScriptRegister.RegisterStartupScript(p, "k", "second();")
                                                                    ScriptTool.CloseWebPageShowMsg("bye")
                                                                    ScriptTool.CloseWebPageNoMsg("other();")
                                                                    ScriptTool.CloseWebPageNoMsg()
                                                                End Sub))
        Assert.Contains("first();", strScripts)
        Assert.DoesNotContain("second();", strScripts)
        Assert.Contains("alert('bye')", strScripts)
        Assert.DoesNotContain("other();", strScripts)
        ' Three close calls run, but exactly one window.close() appears and it is the alerting
        ' one. The later two are dropped the way a repeated key is.
        Assert.Single(Regex.Matches(strScripts, "window\.close\(\)"))
    End Sub

    <Fact>
    Public Sub QuotesAndBackslashesStayInsideTheirLiterals()
        Dim strScripts = ScriptJobTests.Scripts(PageHost.Render(Sub(p)
                                                                    Call New ScriptMgr(p).RegisterStartupScript("frame", ScriptTool.OpenPageInFrame("a'\b.htm", "ma""in", p), False)
                                                                    ScriptTool.OpenPageInWindows("c'.htm", "n\")
                                                                    ScriptTool.CloseWebPageShowMsg("it's ""x""\")
                                                                    ScriptTool.AlertAndRedirect(p, "say ""no""", "d'\e.htm")
                                                                End Sub))
        Assert.Contains("parent.frames['ma\""in'].location='a\u0027\\b.htm';", strScripts)
        Assert.Contains("window.open('c\u0027.htm','n\\',", strScripts)
        Assert.Contains("alert('it\u0027s \""x\""\\');", strScripts)
        ' Both the alert text and the redirect URL are escaped the same way.
        Assert.Contains("alert('say \""no\""');top.location.href='d\u0027\\e.htm'", strScripts)
    End Sub

    <Fact>
    Public Sub PagelessOverloadNeedsAPageHandler()
        ' plain.ashx runs the job through PlainHandler, which is not a Page, so p is Nothing. The
        ' pageless overload then fails while casting the current handler to a Page, and the error
        ' response names InvalidCastException.
        Dim strHtml = PageHost.Render(Sub(p) ScriptRegister.RegisterStartupScript("k", "never();"), "plain.ashx")
        Assert.Contains("<h1>System.InvalidCastException</h1>", strHtml)
    End Sub
End Class
