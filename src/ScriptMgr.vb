Imports System.Web
Imports System.Web.UI

''' <summary>
''' Instance wrapper bound to one page. Every registration uses that page's own runtime type as its
''' scope, so a key only collides with keys registered under the same page type.
''' </summary>
Public Class ScriptMgr
    Private objPage As Page
    ''' <summary>
    ''' parPage must not be Nothing, because every method calls objPage.GetType() or
    ''' objPage.ClientScript, which would throw a NullReferenceException.
    ''' </summary>
    Public Sub New(ByVal parPage As Page)
        objPage = parPage
    End Sub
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
    ''' <param name="Key">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="Script">
    '''  The script itself to execute.
    ''' </param>
    ''' <param name="AddScriptTags">
    '''  If set to true, the script itself must not contain
    '''  <script> element tags.  Otherwise, the script itself
    '''  must contain the <script> element.
    ''' </param>
    ''' <seealso cref="RegisterClientScriptBlock"></seealso>
    Public Sub RegisterStartupScript (ByVal Key As String, ByVal Script As String, Optional ByVal AddScriptTags As Boolean = true)
        ' Going through the AJAX ScriptManager rather than Page.ClientScript lets the script reach
        ' the client on UpdatePanel partial postbacks too. A second registration with the same
        ' type and key is ignored, so the first script wins.
        ScriptManager.RegisterStartupScript (objPage, objPage.GetType (), Key, Script, AddScriptTags)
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
    ''' <param name="Key">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="Script">
    '''  The script itself to execute.
    ''' </param>
    ''' <param name="AddScriptTags">
    '''  If set to true, the script itself must not contain
    '''  <script> element tags.  Otherwise, the script itself
    '''  must contain the <script> element.
    ''' </param>
    ''' <seealso cref="RegisterStartupScript"></seealso>
    Public Sub RegisterClientScriptBlock (ByVal Key As String, ByVal Script As String, Optional ByVal AddScriptTags As Boolean = true)
        ' Uses the same type-and-key scoping as RegisterStartupScript. The block is emitted near
        ' the top of the form, before its controls, so it cannot reach page elements by id when it
        ' runs.
        ScriptManager.RegisterClientScriptBlock (objPage, objPage.GetType (), Key, Script, AddScriptTags)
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
    ''' <param name="Key">
    '''  A unique key used to identify your startup script.
    ''' </param>
    ''' <param name="Script">
    '''  The script itself to execute.
    ''' </param>
    ''' <seealso cref="RegisterClientScriptBlock"></seealso>
    ''' <seealso cref="RegisterStartupScript"></seealso>
    Public Sub RegisterOnSubmitStatement (ByVal Key As String, ByVal Script As String)
        ScriptManager.RegisterOnSubmitStatement (objPage, objPage.GetType (), Key, Script)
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
    ''' <param name="Key">
    '''  A unique key used to identify your include script.
    ''' </param>
    ''' <param name="Url">
    '''  An absolute URL to the script you want to include.  This should be
    '''  resolved prior to calling this method by calling
    '''  ResolveUrl.
    ''' </param>
    Public Sub RegisterClientScriptInclude (ByVal Key As String, ByVal Url As String)
        ScriptManager.RegisterClientScriptInclude (objPage, objPage.GetType (), Key, Url)
    End Sub
    ''' <summary>
    '''  This is a client wrapper for the ASPNET __doPostBack function.
    ''' </summary>
    ''' <remarks>
    '''  You can use this method to get a call to the __doPostBack
    '''  JavaScript function for the specified control.
    ''' </remarks>
    ''' <param name="Control">
    '''  Server control to get the reference for
    ''' </param>
    ''' <param name="Argument">
    '''  Optional argument to be passed represented as a string
    ''' </param>
    Public Function GetPostBackClientHyperlink (ByVal Control As Control, ByVal Argument As String, Optional ByVal RegisterForEventValidation As Boolean = False) As String
      ' The result is prefixed with javascript: and is meant for an href.
      ' GetPostBackEventReference returns the bare __doPostBack call for event attributes such as
      ' onclick.
      Return objPage.ClientScript.GetPostBackClientHyperlink (Control, Argument, RegisterForEventValidation)
    End Function
    ''' <summary>
    ''' Unlike the registrations above, postback references come from Page.ClientScript. Passing
    ''' True registers the control and argument for event validation, so the postback they produce
    ''' passes that check.
    ''' </summary>
    Public Function GetPostBackEventReference (ByVal Options As PostBackOptions, Optional ByVal RegisterForEventValidation As Boolean = False) As String
      Return objPage.ClientScript.GetPostBackEventReference (Options, RegisterForEventValidation)
    End Function
    Public Function GetPostBackEventReference (ByVal Control As Control, ByVal Argument As String, ByVal RegisterForEventValidation As Boolean) As String
      Return objPage.ClientScript.GetPostBackEventReference (Control, Argument, RegisterForEventValidation)
    End Function
End Class
