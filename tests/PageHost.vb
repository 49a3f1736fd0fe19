Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

''' <summary>A page as an AJAX page has it: an HtmlForm holding a ScriptManager. It runs the test's job on Load.</summary>
Public Class TestPage
    Inherits Page
    Friend Shared Job As Action(Of Page)
    Protected Overrides Sub OnInit(e As EventArgs)
        Dim objForm As New HtmlForm
        objForm.Controls.Add(New ScriptManager)
        Controls.Add(objForm)
        MyBase.OnInit(e)
    End Sub
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Job(Me)
    End Sub
End Class

''' <summary>A handler that is not a Page, running the job with no page.</summary>
Public Class PlainHandler
    Implements IHttpHandler
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property
    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        TestPage.Job(Nothing)
    End Sub
End Class

''' <summary>Runs requests in an ASP.NET application domain hosted on a temporary site folder.</summary>
Public Class PageHost
    Inherits MarshalByRefObject
    Private Shared objHost As PageHost

    Public Function Run(ByVal strPage As String, ByVal objJob As Action(Of Page)) As String
        Dim objWriter As New StringWriter
        TestPage.Job = objJob
        HttpRuntime.ProcessRequest(New SimpleWorkerRequest(strPage, "", objWriter))
        Return objWriter.ToString()
    End Function

    ''' <summary>Renders Test.aspx with the job run on its Load, or plain.ashx with the job run with no page.</summary>
    Public Shared Function Render(ByVal objJob As Action(Of Page), Optional ByVal strPage As String = "Test.aspx") As String
        ' One request at a time: the job waits in a shared field of the host's domain.
        SyncLock GetType(PageHost)
            Return Host().Run(strPage, objJob)
        End SyncLock
    End Function

    Private Shared Function Host() As PageHost
        If objHost Is Nothing Then
            Dim strSite = Path.Combine(Path.GetTempPath(), "mwst-" & Guid.NewGuid().ToString("N"))
            Dim strOut = AppDomain.CurrentDomain.BaseDirectory
            Directory.CreateDirectory(Path.Combine(strSite, "bin"))
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Directory.Delete(strSite, True)
            For Each strDll In Directory.GetFiles(strOut, "*.dll")
                File.Copy(strDll, Path.Combine(strSite, "bin", Path.GetFileName(strDll)))
            Next
            File.WriteAllText(Path.Combine(strSite, "Test.aspx"), "<%@ Page Inherits=""MyWebScriptTools.Tests.TestPage"" %>")
            File.WriteAllText(Path.Combine(strSite, "plain.ashx"), "<%@ WebHandler Class=""MyWebScriptTools.Tests.PlainHandler"" %>")
            objHost = CType(ApplicationHost.CreateApplicationHost(GetType(PageHost), "/", strSite), PageHost)
        End If
        Return objHost
    End Function
End Class
