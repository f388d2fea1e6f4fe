Imports System.IO
Imports System.Reflection
Imports System.Web
Imports System.Web.Hosting
Imports Xunit

''' <summary>The start page's control tree, built by the compiled page class of 004 in an ASP.NET application.</summary>
Public Class DefaultPageTests

    ''' <summary>Runs in the application's domain: builds the page's tree as the page's FrameworkInitialize does.</summary>
    Public Class PageTreeBuilder
        Inherits MarshalByRefObject

        Public Function BuildLoginDialog() As String()
            HttpContext.Current = New HttpContext(New SimpleWorkerRequest("Default.aspx", "", New StringWriter()))
            Dim page As New ASP.default_aspx()
            GetType(ASP.default_aspx).GetMethod("__BuildControlTree", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(page, New Object() {page})
            Dim login = page.FindControl("login")
            Return {page.Theme, TypeOf login Is EvneNo.Console.Dialogs.LoginDialog,
                login.FindControl("dialog").GetType().Name, login.FindControl("userNameTextField").GetType().Name,
                login.FindControl("passwordTextField").GetType().Name, login.FindControl("okButton").GetType().Name}
        End Function
    End Class

    <Fact>
    Public Sub BuildsTheLoginDialogIntoTheStartPage()
        ' An application folder as the site's: web.config, and the assemblies in bin/.
        Dim site = Path.Combine(Path.GetTempPath(), "EvneNoConsoleDialogs.Tests")
        Directory.CreateDirectory(Path.Combine(site, "bin"))
        For Each file In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(file, Path.Combine(site, If(Path.GetFileName(file) = "web.config", "", "bin"), Path.GetFileName(file)), True)
        Next
        Dim builder = CType(ApplicationHost.CreateApplicationHost(GetType(PageTreeBuilder), "/Console", site), PageTreeBuilder)

        Assert.Equal({"Blue", "True", "Window", "TextField", "TextField", "Button"}, builder.BuildLoginDialog())
    End Sub
End Class
