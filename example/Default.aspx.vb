Imports System.Web.UI
Imports MyWebScriptTools

''' <summary>The example page: each button runs one ScriptTool job, and Load uses ScriptMgr.</summary>
Public Class _Default
    Inherits Page
    Implements IPostBackEventHandler

    Protected lnkPostBack As System.Web.UI.WebControls.HyperLink
    Protected lblPostBack As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' Load registers a showStatus function as a client script block, then a startup call to it
    ''' carrying the server time as HH:mm:ss, so the page shows e.g. "Loaded at 14:05:09". The call
    ''' relies on an element whose id is status.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim objScript As New ScriptMgr(Me)
        objScript.RegisterClientScriptBlock("showStatus", "function showStatus(text){ document.getElementById('status').innerHTML = text; }")
        objScript.RegisterStartupScript("showStatus", "showStatus('Loaded at " & DateTime.Now.ToString("HH:mm:ss") & "');")
        ' The link posts back to the page itself with the argument "link". Because the page
        ' implements IPostBackEventHandler, the click arrives in LinkPostedBack with eventArgument
        ' "link".
        lnkPostBack.NavigateUrl = objScript.GetPostBackClientHyperlink(Me, "link")
    End Sub

    Public Sub LinkPostedBack(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        lblPostBack.Text = "Posted back with the argument " & eventArgument
    End Sub

    Protected Sub OpenInFrame_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The markup runs after the form's controls, so the frame exists by then.
        Call New ScriptMgr(Me).RegisterStartupScript("frame", ScriptTool.OpenPageInFrame("Target.htm", "content", Me), False)
    End Sub

    Protected Sub OpenInWindow_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The tests expect this two-argument form to open a resizable window with scrollbars and a
        ' menubar, but no toolbar, status or location. The window is named "second" and then
        ' focused.
        ScriptTool.OpenPageInWindows("Default.aspx", "second")
    End Sub

    Protected Sub CloseNoMsg_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The tests expect this form to clear window.opener and reopen the page as _self before
        ' calling window.close().
        ScriptTool.CloseWebPageNoMsg()
    End Sub

    Protected Sub CloseShowMsg_Click(ByVal sender As Object, ByVal e As EventArgs)
        ScriptTool.CloseWebPageShowMsg("This window closes now.")
    End Sub

    Protected Sub AlertAndRedirect_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The tests expect an alert followed by a top.location.href redirect. A second call on the
        ' same page is ignored.
        ScriptTool.AlertAndRedirect(Me, "Going to the target page.", "Target.htm")
    End Sub
End Class
