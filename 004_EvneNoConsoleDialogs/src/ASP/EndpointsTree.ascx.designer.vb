Imports EvneNo.Console.Dialogs
Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class controls_endpointstree_ascx
        Inherits Global.EvneNo.Console.Controls.EndpointsTree

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/EndpointsTree.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        '''<summary>
        '''Reference to Profile property.
        '''</summary>
        '''<remarks>
        '''Auto-generated property.
        '''</remarks>
        Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
            End Get
        End Property

        '''<summary>
        '''Reference to ApplicationInstance property.
        '''</summary>
        '''<remarks>
        '''Auto-generated property.
        '''</remarks>
        Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control5(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
            __ctrl.Handler = "$n().Endpoints.doDrop(true)"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As Global.Coolite.Ext.Web.BaseMenuItemListeners)
            __BuildControl__control5(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.MenuItem
            Dim copyItem As Global.Coolite.Ext.Web.MenuItem = New Global.Coolite.Ext.Web.MenuItem()
            copyItem.ApplyStyleSheetSkin(Me.Page)
            copyItem.Text = "Copy Item(s)"
            copyItem.Icon = Global.Coolite.Ext.Web.Icon.Package
            __BuildControl__control4(copyItem.Listeners)
            Return copyItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control8(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
            __ctrl.Handler = "$n().Endpoints.doDrop(false)"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control7(ByVal __ctrl As Global.Coolite.Ext.Web.BaseMenuItemListeners)
            __BuildControl__control8(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As Global.Coolite.Ext.Web.MenuItem
            Dim moveItem As Global.Coolite.Ext.Web.MenuItem = New Global.Coolite.Ext.Web.MenuItem()
            moveItem.ApplyStyleSheetSkin(Me.Page)
            moveItem.Text = "Move Item(s)"
            __BuildControl__control7(moveItem.Listeners)
            Return moveItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control2(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.BaseMenuItem))
            Dim copyItem As Global.Coolite.Ext.Web.MenuItem = __BuildControl__control3()
            __ctrl.Add(copyItem)
            Dim moveItem As Global.Coolite.Ext.Web.MenuItem = __BuildControl__control6()
            __ctrl.Add(moveItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldropMenu() As Global.Coolite.Ext.Web.Menu
            Dim newMenu As Global.Coolite.Ext.Web.Menu = New Global.Coolite.Ext.Web.Menu()
            dropMenu = newMenu
            newMenu.ApplyStyleSheetSkin(Me.Page)
            newMenu.ID = "dropMenu"
            __BuildControl__control2(newMenu.Items)
            Return newMenu
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control12() As Global.Coolite.Ext.Web.ConfigItem
            Dim selModelItem As Global.Coolite.Ext.Web.ConfigItem = New Global.Coolite.Ext.Web.ConfigItem()
            selModelItem.Name = "selModel"
            selModelItem.Value = "new Ext.ux.TreeMultiSelectionModel({primaryButtonOnly:false, onlyLeafsMulti:true, noMixedSelection:true})"
            selModelItem.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
            Return selModelItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control11(ByVal __ctrl As Global.Coolite.Ext.Web.ConfigItemCollection)
            Dim selModelItem As Global.Coolite.Ext.Web.ConfigItem = __BuildControl__control12()
            __ctrl.Add(selModelItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control15(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
            __ctrl.ShowMask = True
            __ctrl.Target = Global.Coolite.Ext.Web.MaskTarget.Parent
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control17() As Global.Coolite.Ext.Web.Parameter
            Dim filterParam As Global.Coolite.Ext.Web.Parameter = New Global.Coolite.Ext.Web.Parameter()
            filterParam.Name = "filter"
            filterParam.Value = "$inm() ? $n().Endpoints.getFilterValue() : ''"
            filterParam.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
            Return filterParam
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control16(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
            Dim filterParam As Global.Coolite.Ext.Web.Parameter = __BuildControl__control17()
            __ctrl.Add(filterParam)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control14() As Global.Coolite.Ext.Web.PageTreeLoader
            Dim loader As Global.Coolite.Ext.Web.PageTreeLoader = New Global.Coolite.Ext.Web.PageTreeLoader()
            __BuildControl__control15(loader.EventMask)
            __BuildControl__control16(loader.BaseParams)
            RemoveHandler loader.NodeLoad, AddressOf MyBase.TreeNodeLoad
            AddHandler loader.NodeLoad, AddressOf MyBase.TreeNodeLoad
            Return loader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control13(ByVal __ctrl As Global.Coolite.Ext.Web.TreeLoaderCollection)
            Dim loader As Global.Coolite.Ext.Web.PageTreeLoader = __BuildControl__control14()
            __ctrl.Add(loader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control25() As Global.Coolite.Ext.Web.ElementMenuItem
            Dim elementItem As Global.Coolite.Ext.Web.ElementMenuItem = New Global.Coolite.Ext.Web.ElementMenuItem()
            elementItem.ApplyStyleSheetSkin(Me.Page)
            elementItem.Target = "endpointsFilter_toolbar"
            elementItem.Shift = False
            Return elementItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control24(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.BaseMenuItem))
            Dim elementItem As Global.Coolite.Ext.Web.ElementMenuItem = __BuildControl__control25()
            __ctrl.Add(elementItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control23() As Global.Coolite.Ext.Web.Menu
            Dim filterMenu As Global.Coolite.Ext.Web.Menu = New Global.Coolite.Ext.Web.Menu()
            filterMenu.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control24(filterMenu.Items)
            Return filterMenu
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control22(ByVal __ctrl As Global.Coolite.Ext.Web.MenuCollection)
            Dim filterMenu As Global.Coolite.Ext.Web.Menu = __BuildControl__control23()
            __ctrl.Add(filterMenu)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control27() As Global.Coolite.Ext.Web.ToolTip
            Dim filterTip As Global.Coolite.Ext.Web.ToolTip = New Global.Coolite.Ext.Web.ToolTip()
            filterTip.ApplyStyleSheetSkin(Me.Page)
            filterTip.Html = "Filter Endpoints"
            Return filterTip
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control26(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ToolTip))
            Dim filterTip As Global.Coolite.Ext.Web.ToolTip = __BuildControl__control27()
            __ctrl.Add(filterTip)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control21() As Global.Coolite.Ext.Web.ToolbarButton
            Dim filterButton As Global.Coolite.Ext.Web.ToolbarButton = New Global.Coolite.Ext.Web.ToolbarButton()
            filterButton.ApplyStyleSheetSkin(Me.Page)
            filterButton.Icon = Global.Coolite.Ext.Web.Icon.Funnel
            __BuildControl__control22(filterButton.Menu)
            __BuildControl__control26(filterButton.ToolTips)
            Return filterButton
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control20(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Observable))
            Dim filterButton As Global.Coolite.Ext.Web.ToolbarButton = __BuildControl__control21()
            __ctrl.Add(filterButton)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control19() As Global.Coolite.Ext.Web.Toolbar
            Dim tbar As Global.Coolite.Ext.Web.Toolbar = New Global.Coolite.Ext.Web.Toolbar()
            tbar.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control20(tbar.Items)
            Return tbar
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control18(ByVal __ctrl As Global.Coolite.Ext.Web.ToolbarCollection)
            Dim tbar As Global.Coolite.Ext.Web.Toolbar = __BuildControl__control19()
            __ctrl.Add(tbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlTreePanel() As Global.Coolite.Ext.Web.TreePanel
            Dim panel As Global.Coolite.Ext.Web.TreePanel = New Global.Coolite.Ext.Web.TreePanel()
            tree = panel
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.ID = "tree"
            panel.AutoScroll = True
            panel.Border = False
            panel.RootVisible = False
            panel.UseArrows = True
            panel.EnableDD = True
            panel.DDAppendOnly = True
            __BuildControl__control11(panel.CustomConfig)
            __BuildControl__control13(panel.Loader)
            __BuildControl__control18(panel.TopBar)
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
            Dim panel As Global.Coolite.Ext.Web.TreePanel = __BuildControlTreePanel()
            __ctrl.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.FitLayout
            Dim fitLayout As Global.Coolite.Ext.Web.FitLayout = New Global.Coolite.Ext.Web.FitLayout()
            fitLayout.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control10(fitLayout.Items)
            Return fitLayout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As controls_endpointstree_ascx)
            Dim menuControl As Global.Coolite.Ext.Web.Menu = __BuildControldropMenu()
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(menuControl)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            Dim layoutControl As Global.Coolite.Ext.Web.FitLayout = __BuildControl__control9()
            parser.AddParsedSubObject(layoutControl)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
