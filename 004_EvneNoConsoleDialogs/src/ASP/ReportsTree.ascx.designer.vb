Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_reportstree_ascx
    Inherits EvneNo.Console.Controls.ReportsTree

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/ReportsTree.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Global.ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = Coolite.Ext.Web.MaskTarget.Parent
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As Coolite.Ext.Web.Parameter
        Dim control As New Coolite.Ext.Web.Parameter()
        control.Name = "filter"
        control.Value = "$inm() ? $n().Reports.getFilterValue() : ''"
        control.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As Coolite.Ext.Web.ParameterCollection)
        Dim item As Coolite.Ext.Web.Parameter = Me.__BuildControl__control8()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Coolite.Ext.Web.PageTreeLoader
        Dim control As New Coolite.Ext.Web.PageTreeLoader()
        Me.__BuildControl__control6(control.EventMask)
        Me.__BuildControl__control7(control.BaseParams)
        RemoveHandler control.NodeLoad, New Coolite.Ext.Web.PageTreeLoader.NodeLoadEventHandler(AddressOf MyBase.TreeNodeLoad)
        AddHandler control.NodeLoad, New Coolite.Ext.Web.PageTreeLoader.NodeLoadEventHandler(AddressOf MyBase.TreeNodeLoad)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As Coolite.Ext.Web.TreeLoaderCollection)
        Dim item As Coolite.Ext.Web.PageTreeLoader = Me.__BuildControl__control5()
        __ctrl.Add(CType(item, Coolite.Ext.Web.TreeLoaderBase))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As Coolite.Ext.Web.ElementMenuItem
        Dim control As New Coolite.Ext.Web.ElementMenuItem()
        control.ApplyStyleSheetSkin(Me.Page)
        control.Target = "reportsFilter_toolbar"
        control.Shift = False
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.BaseMenuItem))
        Dim item As Coolite.Ext.Web.ElementMenuItem = Me.__BuildControl__control16()
        __ctrl.Add(CType(item, Coolite.Ext.Web.BaseMenuItem))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As Coolite.Ext.Web.Menu
        Dim control As New Coolite.Ext.Web.Menu()
        control.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control15(control.Items)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As Coolite.Ext.Web.MenuCollection)
        Dim item As Coolite.Ext.Web.Menu = Me.__BuildControl__control14()
        __ctrl.Add(CType(item, Coolite.Ext.Web.MenuBase))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As Coolite.Ext.Web.ToolTip
        Dim control As New Coolite.Ext.Web.ToolTip()
        control.ApplyStyleSheetSkin(Me.Page)
        control.Html = "Filter Reports"
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ToolTip))
        Dim item As Coolite.Ext.Web.ToolTip = Me.__BuildControl__control18()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As Coolite.Ext.Web.ToolbarButton
        Dim control As New Coolite.Ext.Web.ToolbarButton()
        control.ApplyStyleSheetSkin(Me.Page)
        control.Icon = CType(1053, Coolite.Ext.Web.Icon)
        Me.__BuildControl__control13(control.Menu)
        Me.__BuildControl__control17(control.ToolTips)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Observable))
        Dim item As Coolite.Ext.Web.ToolbarButton = Me.__BuildControl__control12()
        __ctrl.Add(CType(item, Coolite.Ext.Web.Observable))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Coolite.Ext.Web.Toolbar
        Dim control As New Coolite.Ext.Web.Toolbar()
        control.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control11(control.Items)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As Coolite.Ext.Web.ToolbarCollection)
        Dim item As Coolite.Ext.Web.Toolbar = Me.__BuildControl__control10()
        __ctrl.Add(CType(item, Coolite.Ext.Web.ToolbarBase))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As Coolite.Ext.Web.TreeNode
        Dim control As New Coolite.Ext.Web.TreeNode()
        control.Expanded = False
        control.NodeID = "root"
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control19(ByVal __ctrl As Coolite.Ext.Web.TreeNodeCollection)
        Dim item As Coolite.Ext.Web.TreeNode = Me.__BuildControl__control20()
        __ctrl.Add(CType(item, Coolite.Ext.Web.TreeNodeBase))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltreePanel() As Coolite.Ext.Web.TreePanel
        Dim control As New Coolite.Ext.Web.TreePanel()
        tree = control
        control.ApplyStyleSheetSkin(Me.Page)
        control.ID = "tree"
        control.Border = False
        control.RootVisible = False
        control.UseArrows = True
        control.AutoScroll = True
        Me.__BuildControl__control4(control.Loader)
        Me.__BuildControl__control9(control.TopBar)
        Me.__BuildControl__control19(control.Root)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim item As Coolite.Ext.Web.TreePanel = Me.__BuildControltreePanel()
        __ctrl.Add(CType(item, Coolite.Ext.Web.Component))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As Coolite.Ext.Web.FitLayout
        Dim control As New Coolite.Ext.Web.FitLayout()
        control.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control3(control.Items)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_reportstree_ascx)
        Dim layout As Coolite.Ext.Web.FitLayout = Me.__BuildControl__control2()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
