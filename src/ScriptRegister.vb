Imports System.Web
Imports System.Web.UI

''' <summary>
''' Shared counterparts of ScriptMgr. Each overload without a page parameter takes the page from the
''' current request and forwards to the overload that takes one.
''' </summary>
Public Class ScriptRegister
    ''' <summary>
    '''  Adds a startup script to the page to be emitted at the top
    '''  of the page.  For this script to be emitted at the time of
    '''  a postback, the startup script must be registered on every
    '''  postback.  This is because startup scripts are not recurring
    '''  scripts.
    ''' </summary>
    ''' <remarks>
    '''  If you are executing your call to RegisterStartupScript within
    '''  your Page's Render call, you must set AddScriptTags to true
    '''  in order for your script to be rendered.  Otherwise, the script
    '''  will only be registered with the client, but will not be executed.
    ''' </remarks>
    ''' <param name="parKey">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="parScript">
    '''  The script itself to execute.
    ''' </param>
    ''' <param name="AddScriptTags">
    '''  If set to true, the script itself must not contain
    '''  <script> element tags.  Otherwise, the script itself
    '''  must contain the <script> element.
    ''' </param>
    ''' <seealso cref="RegisterClientScriptBlock"></seealso>
    Public Shared Sub RegisterStartupScript (ByVal parKey As String, ByVal parScript As String, Optional ByVal AddScriptTags As Boolean = true)
        Dim objPage As Page
        ' This needs a request thread whose handler is a Page. With no HttpContext this throws a
        ' NullReferenceException, and a handler that is not a Page makes CType throw an
        ' InvalidCastException.
        objPage = CType (HttpContext.Current.Handler, Page)
        RegisterStartupScript (objPage, parKey, parScript, AddScriptTags)
    End Sub
    Public Shared Sub RegisterStartupScript (ByRef parPage As Page, ByVal parKey As String, ByVal parScript As String, Optional ByVal AddScriptTags As Boolean = true)
        ' Duplicate type-and-key pairs are ignored, so the first script registered under a key
        ' wins. Registering through ScriptManager also covers UpdatePanel partial postbacks.
        ScriptManager.RegisterStartupScript (parPage, parPage.GetType (), parKey, parScript, AddScriptTags)
    End Sub
    ''' <summary>
    '''  Adds a client script block to the page to be emitted at the
    '''  top of the page.  The client script block is only emitted
    '''  once per page.  That is, it is not per control instance,
    '''  it is per unique key per page.
    ''' </summary>
    ''' <remarks>
    '''  If you are executing your call to RegisterClientScriptBlock 
    '''  within your Page's Render call, you must set AddScriptTags
    '''  to true in order for your script to be rendered.  Otherwise,
    '''  the script will only be registered with the client, but will 
    '''  not be executed.
    ''' </remarks>
    ''' <param name="parKey">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="parScript">
    '''  The script itself to execute.
    ''' </param>
    ''' <param name="AddScriptTags">
    '''  If set to true, the script itself must not contain
    '''  <script> element tags.  Otherwise, the script itself
    '''  must contain the <script> element.
    ''' </param>
    ''' <seealso cref="RegisterStartupScript"></seealso>
    Public Shared Sub RegisterClientScriptBlock (ByVal parKey As String, ByVal parScript As String, Optional ByVal AddScriptTags As Boolean = true)
        Dim objPage As Page
        ' Same Page precondition as the page-less RegisterStartupScript overload.
        objPage = CType (HttpContext.Current.Handler, Page)
        RegisterClientScriptBlock (objPage, parKey, parScript, AddScriptTags)
    End Sub
    Public Shared Sub RegisterClientScriptBlock (ByRef parPage As Page, ByVal parKey As String, ByVal parScript As String, Optional ByVal AddScriptTags As Boolean = true)
        ' The block is emitted near the top of the form, ahead of its controls; startup scripts
        ' are emitted after them. Choose startup registration when the script touches elements by
        ' id.
        ScriptManager.RegisterClientScriptBlock (parPage, parPage.GetType (), parKey, parScript, AddScriptTags)
    End Sub
    ''' <summary>
    '''  Add a script fragment to the OnSubmit attribute of the page's
    '''  <form> element.  This only writes the script statement, and
    '''  does not allow for a function call or inline script.  You will
    '''  need to use RegisterClientScriptBlock to add a function call or
    '''  inline script.
    ''' </summary>
    ''' <remarks>
    '''  This method is recurring, so you don't need to call it every time
    '''  there is a postback.  Once it's called, it's emitted as part of the
    '''  OnSubmit attribute, so it's emitted on every postback even if the 
    '''  call itself isn't made.
    ''' </remarks>
    ''' <param name="parKey">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="parScript">
    '''  The script itself to execute.
    ''' </param>
    ''' <seealso cref="RegisterClientScriptBlock"></seealso>
    ''' <seealso cref="RegisterStartupScript"></seealso>
    Public Shared Sub RegisterOnSubmitStatement (ByVal parKey As String, ByVal parScript As String)
        Dim objPage As Page
        ' Same Page precondition as the page-less RegisterStartupScript overload.
        objPage = CType (HttpContext.Current.Handler, Page)
        RegisterOnSubmitStatement (objPage, parKey, parScript)
    End Sub
    Public Shared Sub RegisterOnSubmitStatement (ByRef parPage As Page, ByVal parKey As String, ByVal parScript As String)
        ScriptManager.RegisterOnSubmitStatement (parPage, parPage.GetType (), parKey, parScript)
    End Sub
    ''' <summary>
    '''  Registers an include file with the client.  This include file
    '''  is emited as a <script> element tag with the src attribute
    '''  referencing the full URL to the include file.
    ''' </summary>
    ''' <remarks>
    '''  A client cannot load the same include file with different
    '''  file names.  This means that if you try to load the same
    '''  include file twice with two different key names, your
    '''  include file will only be emitted once.
    ''' </remarks>
    ''' <param name="parKey">
    '''  A unique key used to identify your include script.
    ''' </param>
    ''' <param name="parUrl">
    '''  An absolute URL to the script you want to include.  This should be
    '''  resolved prior to calling this method by calling
    '''  ResolveUrl.
    ''' </param>
    Public Shared Sub RegisterClientScriptInclude (ByVal parKey As String, ByVal parUrl As String)
        Dim objPage As Page
        ' Same Page precondition as the page-less RegisterStartupScript overload.
        objPage = CType (HttpContext.Current.Handler, Page)
        RegisterClientScriptInclude (objPage, parKey, parUrl)
    End Sub
    Public Shared Sub RegisterClientScriptInclude (ByRef parPage As Page, ByVal parKey As String, ByVal parUrl As String)
        ScriptManager.RegisterClientScriptInclude (parPage, parPage.GetType (), parKey, parUrl)
    End Sub
    ''' <summary>
    '''  This is a client wrapper for the ASPNET __doPostBack function.
    ''' </summary>
    ''' <remarks>
    '''  You can use this method to get a call to the __doPostBack
    '''  JavaScript function for the specified control.
    ''' </remarks>
    ''' <param name="parCtrl">
    '''  Server control to get the reference for
    ''' </param>
    ''' <param name="parArgument">
    '''  Optional argument to be passed represented as a string
    ''' </param>
    Public Shared Function GetPostBackClientHyperlink (ByVal parCtrl As Control, ByVal parArgument As String, Optional ByVal parRegisterForEventValidation As Boolean = False) As String
        Dim objPage As Page
        ' Same Page precondition as the page-less RegisterStartupScript overload.
        objPage = CType (HttpContext.Current.Handler, Page)
        Return GetPostBackClientHyperlink (objPage, parCtrl, parArgument, parRegisterForEventValidation)
    End Function
    Public Shared Function GetPostBackClientHyperlink (ByRef parPage As Page, ByVal parCtrl As Control, ByVal parArgument As String, Optional ByVal parRegisterForEventValidation As Boolean = False) As String
        ' The result carries a javascript: prefix for use in an href. True for
        ' parRegisterForEventValidation registers this control and argument for event validation.
        Return parPage.ClientScript.GetPostBackClientHyperlink (parCtrl, parArgument, parRegisterForEventValidation)
    End Function
    Public Shared Function GetPostBackEventReference (ByVal parOptions As PostBackOptions, Optional ByVal parRegisterForEventValidation As Boolean = False) As String
        Dim objPage As Page
        objPage = CType (HttpContext.Current.Handler, Page)
        Return GetPostBackEventReference (objPage, parOptions, parRegisterForEventValidation)
    End Function
    Public Shared Function GetPostBackEventReference (ByRef parPage As Page, ByVal parOptions As PostBackOptions, Optional ByVal parRegisterForEventValidation As Boolean = False) As String
        ' Returns the bare __doPostBack call, for event attributes such as onclick.
        Return parPage.ClientScript.GetPostBackEventReference (parOptions, parRegisterForEventValidation)
    End Function
    Public Shared Function GetPostBackEventReference (ByVal parCtrl As Control, ByVal parArgument As String, ByVal parRegisterForEventValidation As Boolean) As String
        Dim objPage As Page
        ' Same Page precondition as the page-less RegisterStartupScript overload.
        objPage = CType (HttpContext.Current.Handler, Page)
        Return GetPostBackEventReference (objPage, parCtrl, parArgument, parRegisterForEventValidation)
    End Function
    Public Shared Function GetPostBackEventReference (ByRef parPage As Page, ByVal parCtrl As Control, ByVal parArgument As String, ByVal parRegisterForEventValidation As Boolean) As String
        Return parPage.ClientScript.GetPostBackEventReference (parCtrl, parArgument, parRegisterForEventValidation)
    End Function
End Class
