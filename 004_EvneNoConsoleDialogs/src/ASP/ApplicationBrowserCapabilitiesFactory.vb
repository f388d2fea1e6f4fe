' Makes ASP.NET browser processing register one control adapter on every request, without
' consulting any header or browser definition, so FilterDataList controls render through
' FilterDataListAdapter. The overridden default processing hands off to a private method that
' makes the registration, while matched headers come only from the base class.
Imports EvneNo.Console.Dialogs
Imports System.Collections.Specialized
Imports System.Web
Imports System.Web.Configuration

Namespace Global.ASP
Public Class ApplicationBrowserCapabilitiesFactory
    Inherits System.Web.Configuration.BrowserCapabilitiesFactory
    
    
    Public Overrides Sub ConfigureCustomCapabilities(ByVal headers As System.Collections.Specialized.NameValueCollection, ByVal browserCaps As System.Web.HttpBrowserCapabilities)
        
    End Sub
    
    Protected Overrides Sub DefaultProcessBrowsers(ByVal ignoreApplicationBrowsers As Boolean, ByVal headers As System.Collections.Specialized.NameValueCollection, ByVal browserCaps As System.Web.HttpBrowserCapabilities)
        Me.DefaultrefbrowseridAProcess(headers, browserCaps)
        
    End Sub
    
    Private Function DefaultrefbrowseridAProcess(ByVal headers As System.Collections.Specialized.NameValueCollection, ByVal browserCaps As System.Web.HttpBrowserCapabilities) As Boolean
        Dim capabilities As IDictionary = browserCaps.Capabilities
        ' The key is an assembly-qualified name, so the adapter applies only when the control's
        ' type resolves to exactly that assembly identity.
        browserCaps.Adapters("EvneNo.Console.Processing.Filtering.FilterDataList, Console, Version=4.0.3516.6941, Culture=neutral, PublicKeyToken=null") = "EvneNo.Console.Web.FilterDataListAdapter"
        Return true
        
    End Function
    
    Protected Overrides Sub PopulateMatchedHeaders(ByVal dictionary As System.Collections.IDictionary)
        MyBase.PopulateMatchedHeaders(dictionary)
        
    End Sub
    
End Class
End Namespace
