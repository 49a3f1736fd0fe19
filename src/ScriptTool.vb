' Builds browser JavaScript for ASP.NET Web Forms pages that loads a URL into a parent frame,
' opens and focuses a popup, closes the window or alerts and then redirects the top window. Some
' methods write a script element straight into the current response, and others register a startup
' script that the page emits when it renders. Overloads without a page argument cast
' HttpContext.Current.Handler to Page, so they need a request served by a Page. Caller text placed
' inside single-quoted JavaScript strings is passed through HttpUtility.JavaScriptStringEncode
' first.
Imports System.Web
Imports System.Web.UI

Public Class ScriptTool
    ''' <summary>
    '''     動態指定Frame載入網頁資料
    ''' </summary>
    ''' <param name="parUrl">載入 Frame 的網頁路徑</param>
    ''' <param name="parFrameName">Frame 的名稱</param>
    Public Shared Function OpenPageInFrame (ByVal parUrl As String, ByVal parFrameName As String, ByVal parPage As System.Web.UI.Page)
        ' Assigning to the function name sets the return value, so this overload only returns the
        ' script text and the caller must emit it. The return type is not declared.
        OpenPageInFrame = "" _
        & "<SCRIPT>OpenPageInFrame(); function OpenPageInFrame()" _
        & "{parent.frames['" & HttpUtility.JavaScriptStringEncode (parFrameName) & "'].location='" & HttpUtility.JavaScriptStringEncode (parUrl) & "'; }" & "</SCRIPT>"
    End Function
    ''' <summary>
    '''     動態指定Frame載入網頁資料
    ''' </summary>
    ''' <param name="parUrl">載入 Frame 的網頁路徑</param>
    ''' <param name="parFrameName">Frame 的名稱</param>
    ''' <remarks>一般網頁要動態改變 Frame 的內容呼叫此函式,供在命令按鈕的 Click 事件時使用</remarks>
    Public Shared Sub OpenPageInFrame (ByVal parUrl As String, ByVal parFrameName As String)
        With System.Web.HttpContext.Current.Response
            ' The script is written at the current point of the response rather than at the page's
            ' startup-script position. It calls OpenPageInFrame before defining it, which works
            ' because JavaScript hoists function declarations.
            .Write ( _
            "<SCRIPT>OpenPageInFrame(); function OpenPageInFrame()" _
            & "{parent.frames['" & HttpUtility.JavaScriptStringEncode (parFrameName) & "'].location='" & HttpUtility.JavaScriptStringEncode (parUrl) & "'; }" & "</SCRIPT>")
        End With
    End Sub

    ''' <summary>
    '''     自動開啟視窗
    ''' </summary>
    ''' <param name="parUrl">要開啟的 url 路徑</param>
    ''' <remarks><script>subWin = window.open('http://localhost','Notice','resizable=yes, scrollbars=yes, menubar=yes, toolbar=no, status=no, location=no'); subWin.focus()</script></remarks>
    Public Shared Sub OpenPageInWindows (ByVal parUrl As String, Optional ByVal parWindowsName As String = Nothing, Optional ByVal parResizable As EnumFun.OpenWindows.WindowOpenResizable = EnumFun.OpenWindows.WindowOpenResizable.yes, Optional ByVal parScrollBars As EnumFun.OpenWindows.WindowOpenScrollBars = EnumFun.OpenWindows.WindowOpenScrollBars.yes, Optional ByVal parMenuBar As EnumFun.OpenWindows.WindowOpenMenuBar = EnumFun.OpenWindows.WindowOpenMenuBar.yes, Optional ByVal parToolBar As EnumFun.OpenWindows.WindowOpenToolBar = EnumFun.OpenWindows.WindowOpenToolBar.no, Optional ByVal parStatus As EnumFun.OpenWindows.WindowOpenStatus = EnumFun.OpenWindows.WindowOpenStatus.no, Optional ByVal parLocation As EnumFun.OpenWindows.WindowOpenLocation = EnumFun.OpenWindows.WindowOpenLocation.no)
        With System.Web.HttpContext.Current.Response
            ' With the defaults this gives 'resizable=yes, scrollbars=yes, menubar=yes,
            ' toolbar=no, status=no, location=no'. The new window is kept in the script variable
            ' subWin and then focused.
            .Write("<script>subWin = window.open('" & HttpUtility.JavaScriptStringEncode(parUrl) & "','" & HttpUtility.JavaScriptStringEncode(parWindowsName) & "','resizable=" & parResizable.ToString & ", scrollbars=" & parScrollBars.ToString & ", menubar=" & parMenuBar.ToString & ", toolbar=" & parToolBar.ToString & ", status=" & parStatus.ToString & ", location=" & parLocation.ToString & "'); subWin.focus()</script>")
        End With
    End Sub
    ''' <summary>
    '''   關閉網頁
    ''' </summary>
    ''' <param name="parJavaScriptFunTxt">輸入 Java Script Fun 字串以快取方式先執行的 Fun</param>
    Public Shared Sub CloseWebPageNoMsg (ByVal parJavaScriptFunTxt As String)
        Dim objPage As System.Web.UI.Page
        Dim objScriptManage As System.Web.UI.ClientScriptManager
        Dim strJsTxt As String
        Dim strKeyTxt As String
        Dim objType As Type

        objPage = CType (HttpContext.Current.Handler, Web.UI.Page)
        objScriptManage = objPage.ClientScript
        strKeyTxt = "close"
        ' The caller's text is not encoded and runs before the close, so passing save() gives
        ' save();window.close();.
        strJsTxt = parJavaScriptFunTxt & ";window.close();"
        objType = objPage.GetType ()

        ' All three close methods use the key "close" on the same page type, so only the first
        ' call in a request registers its script and later calls are silently ignored.
        If Not objScriptManage.IsStartupScriptRegistered (objType, strKeyTxt) Then
            objScriptManage.RegisterStartupScript (objPage.GetType (), _
                           strKeyTxt, strJsTxt, True)
        End If
    End Sub
    Public Shared Sub CloseWebPageNoMsg ()
        Dim objPage As System.Web.UI.Page
        Dim objScriptManage As System.Web.UI.ClientScriptManager
        Dim strJsTxt As String
        Dim strKeyTxt As String
        Dim objType As Type

        objPage = CType (HttpContext.Current.Handler, Web.UI.Page)
        objScriptManage = objPage.ClientScript
        strKeyTxt = "close"
        ' Clearing opener and reopening the window as _self is the common idiom for letting
        ' window.close act on a window that script did not open.
        strJsTxt = "window.opener = null;window.open('','_self');" & _
                   "window.close();"
        objType = objPage.GetType ()

        If Not objScriptManage.IsStartupScriptRegistered (objType, strKeyTxt) Then
            objScriptManage.RegisterStartupScript (objPage.GetType (), _
                           strKeyTxt, strJsTxt, True)
        End If
    End Sub
    Public Shared Sub CloseWebPageShowMsg (ByVal parMsgTxt As String)
        Dim objPage As System.Web.UI.Page
        Dim objScriptManage As System.Web.UI.ClientScriptManager
        Dim strJsTxt As String
        Dim strKeyTxt As String
        Dim objType As Type

        objPage = CType (HttpContext.Current.Handler, Web.UI.Page)
        objScriptManage = objPage.ClientScript
        strKeyTxt = "close"
        ' alert blocks the page, so the window closes only after the user dismisses the message.
        strJsTxt = "alert('" & HttpUtility.JavaScriptStringEncode (parMsgTxt) & "');" & _
        "window.opener = null;window.open('','_self');" & _
        "window.close();"
        objType = objPage.GetType ()

        If Not objScriptManage.IsStartupScriptRegistered (objType, strKeyTxt) Then
            objScriptManage.RegisterStartupScript (objPage.GetType (), _
                           strKeyTxt, strJsTxt, True)
        End If
    End Sub
    ''' <summary>
    '''     顯示訊息後，再返回前頁
    ''' </summary>
    ''' <param name="parPage">Page</param>
    ''' <param name="parMessage">訊息</param>
    ''' <param name="parUrl">路徑查詢字串</param>
    Public Shared Sub AlertAndRedirect (ByVal parPage As System.Web.UI.Page, ByVal parMessage As String, ByVal parUrl As String)
        Dim objScript As New System.Text.StringBuilder
        With objScript
            ' The script element is built here, so AddScriptTags is passed as False below.
            ' top.location.href moves the whole window, not just the current frame.
            .Append ("<script language='javascript' defer>")
            .AppendFormat ("alert('{0}');", HttpUtility.JavaScriptStringEncode (parMessage))
            .AppendFormat ("top.location.href='{0}'", HttpUtility.JavaScriptStringEncode (parUrl))
            .Append ("</script>")
            ' The key "message" is shared by both overloads, so a second alert registered for the
            ' same page type in the same request is not emitted again.
            ScriptRegister.RegisterStartupScript (parPage, "message", objScript.ToString (), False)
        End With
    End Sub
    ''' <summary>
    '''     顯示訊息後，再返回前頁
    ''' </summary>
    ''' <param name="parMessage">訊息</param>
    ''' <param name="parUrl">路徑查詢字串</param>
    Public Shared Sub AlertAndRedirect (ByVal parMessage As String, ByVal parUrl As String)
        Dim objScript As New System.Text.StringBuilder
        With objScript
            .Append ("<script language='javascript' defer>")
            .AppendFormat ("alert('{0}');", HttpUtility.JavaScriptStringEncode (parMessage))
            .AppendFormat ("top.location.href='{0}'", HttpUtility.JavaScriptStringEncode (parUrl))
            .Append ("</script>")
            ' This overload has ScriptRegister resolve the page from HttpContext.Current.Handler.
            ScriptRegister.RegisterStartupScript ("message", objScript.ToString (), False)
        End With
    End Sub
End Class
