Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class _svn
        Inherits System.Web.UI.PageTheme

        Private controlSkinTable As System.Collections.Specialized.HybridDictionary
        Private linkedSheets As String()
        Private Shared initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            controlSkinTable = New System.Collections.Specialized.HybridDictionary(0)
            linkedSheets = Nothing
            If Not initialized Then
                initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property AppRelativeTemplateSourceDirectory() As String
            Get
                Dim directory As String = "/Console/App_Themes/.svn/"
                Return directory
            End Get
        End Property

        Protected Overrides ReadOnly Property ControlSkins() As System.Collections.IDictionary
            Get
                Dim skins As System.Collections.IDictionary = controlSkinTable
                Return skins
            End Get
        End Property

        Protected Overrides ReadOnly Property LinkedStyleSheets() As String()
            Get
                Dim sheets As String() = linkedSheets
                Return sheets
            End Get
        End Property
    End Class
End Namespace
