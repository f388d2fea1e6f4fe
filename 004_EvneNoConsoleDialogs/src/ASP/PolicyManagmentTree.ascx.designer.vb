Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_policymanagmenttree_ascx
        Inherits EvneNo.Console.Controls.PolicyManagmentTree

        Private Shared initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/PolicyManagmentTree.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        '''<summary>
        '''Profile property.
        '''</summary>
        Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property

        '''<summary>
        '''ApplicationInstance property.
        '''</summary>
        Protected ReadOnly Property ApplicationInstance() As global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTopToolbar() As Global.Coolite.Ext.Web.Toolbar
            Dim toolbar As Global.Coolite.Ext.Web.Toolbar = New Global.Coolite.Ext.Web.Toolbar()
            toolbar.ApplyStyleSheetSkin(Me.Page)
            Return toolbar
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTopBar(ByVal ctrl As Global.Coolite.Ext.Web.ToolbarCollection)
            Dim toolbar As Global.Coolite.Ext.Web.Toolbar = BuildTopToolbar()
            ctrl.Add(toolbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEventMask(ByVal ctrl As Global.Coolite.Ext.Web.EventMask)
            ctrl.ShowMask = True
            ctrl.Target = Global.Coolite.Ext.Web.MaskTarget.Parent
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTreeLoader() As Global.Coolite.Ext.Web.PageTreeLoader
            Dim loader As Global.Coolite.Ext.Web.PageTreeLoader = New Global.Coolite.Ext.Web.PageTreeLoader()
            BuildEventMask(loader.EventMask)
            AddHandler loader.NodeLoad, AddressOf Me.OnNodeLoad
            Return loader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLoaders(ByVal ctrl As Global.Coolite.Ext.Web.TreeLoaderCollection)
            Dim loader As Global.Coolite.Ext.Web.PageTreeLoader = BuildTreeLoader()
            ctrl.Add(loader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTree() As Global.Coolite.Ext.Web.TreePanel
            Dim panel As Global.Coolite.Ext.Web.TreePanel = New Global.Coolite.Ext.Web.TreePanel()
            tree = panel
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.ID = "tree"
            panel.RootVisible = False
            panel.UseArrows = True
            panel.Border = False
            panel.AutoScroll = True
            BuildTopBar(panel.TopBar)
            BuildLoaders(panel.Loader)
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLayoutItems(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
            Dim panel As Global.Coolite.Ext.Web.TreePanel = BuildTree()
            ctrl.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLayout() As Global.Coolite.Ext.Web.FitLayout
            Dim layout As Global.Coolite.Ext.Web.FitLayout = New Global.Coolite.Ext.Web.FitLayout()
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildLayoutItems(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As controls_policymanagmenttree_ascx)
            Dim layout As Global.Coolite.Ext.Web.FitLayout = BuildLayout()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
