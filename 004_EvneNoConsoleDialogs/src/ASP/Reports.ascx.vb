' Builds the reports control's child controls when the page framework initializes. The tree is a
' filter panel, a data store, and a fit layout around a panel. That panel's border layout puts a
' chart area in the center and a collapsible data grid to the south. FrameworkInitialize calls
' __BuildControlTree, which calls one builder per piece; each builder creates a control,
' configures it and adds it to its parent's collection, so construction runs depth first. The grid
' and its paging toolbar reach the store only through the ID "store", and several store parameters
' are expressions evaluated in the browser on each load.
Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP

    ''' <summary>
    ''' Sets its application-relative path in the constructor and builds every child from
    ''' FrameworkInitialize; the store's refresh handler, StoreOnRefreshData, comes from the
    ''' inherited Reports class.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_reports_ascx
        Inherits Global.EvneNo.Console.Controls.Reports

        ''' <summary>
        ''' Shared by every instance of the control; the first construction sets it to True and
        ''' nothing here resets it.
        ''' </summary>
        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Assigned first so relative URLs in this control resolve against ~/Controls/ no
            ' matter which page hosts it.
            MyBase.AppRelativeVirtualPath = "~/Controls/Reports.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException when the current context's profile is not a
        ''' DefaultProfile, so this only works where that profile type is configured.
        ''' </summary>
        Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
            Get
                Return DirectCast(Me.Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property

        ''' <summary>
        ''' Same cast rule as Profile: the running application instance must be global_asax,
        ''' otherwise the property throws instead of returning Nothing.
        ''' </summary>
        Protected ReadOnly Property ApplicationInstance() As global_asax
            Get
                Return DirectCast(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        ''' <summary>
        ''' The member is set before InitializeAsUserControl ties the nested control to this page,
        ''' so it already refers to this instance while the ID and RequiresNodes are applied.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlfilterPanel() As controls_filterpanel_ascx
            Dim ctrl As New controls_filterpanel_ascx()
            filterPanel = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "filterPanel"
            ctrl.RequiresNodes = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
            ' Reads the CooliteAjaxTimeout application setting for the store's ajax calls; the
            ' value must convert to an Integer or CInt throws while the control tree is being
            ' built.
            __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As Parameter
            Dim ctrl As New Parameter()
            ctrl.Name = "start"
            ctrl.Value = "={0}"
            Return ctrl
        End Function

        ''' <summary>
        ''' With start 0 and limit 100 the first load asks for rows 0 through 99, matching the
        ''' paging toolbar's PageSize of 100; changing one of the two without the other makes the
        ''' first page a different size from the later ones.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As Parameter
            Dim ctrl As New Parameter()
            ctrl.Name = "limit"
            ctrl.Value = "={100}"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As ParameterCollection)
            ' Both paging values go into AutoLoadParams, which apply to the store's automatic
            ' first load rather than to every request.
            Dim startParameter As Parameter = __BuildControl__control4()
            __ctrl.Add(startParameter)
            Dim limitParameter As Parameter = __BuildControl__control5()
            __ctrl.Add(limitParameter)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Parameter
            Dim ctrl As New Parameter()
            ctrl.Name = "data"
            ' Raw mode writes the value unquoted, so the browser evaluates
            ' $n().Reports.page.currentId when the request is made instead of sending the literal
            ' text.
            ctrl.Mode = ParameterMode.Raw
            ctrl.Value = "$n().Reports.page.currentId"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As Parameter
            Dim ctrl As New Parameter()
            ctrl.Name = "configure"
            ctrl.Mode = ParameterMode.Raw
            ' Also raw, so getConfigure() is called on the client at request time and its result
            ' is what the server receives as "configure".
            ctrl.Value = "$n().Reports.page.getConfigure()"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As Parameter
            Dim ctrl As New Parameter()
            ctrl.Name = "filter"
            ctrl.Mode = ParameterMode.Raw
            ' The filter sent to the server is whatever getFilterValue() returns in the browser at
            ' the moment of the request.
            ctrl.Value = "$n().Reports.page.getFilterValue()"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As ParameterCollection)
            Dim dataParameter As Parameter = __BuildControl__control7()
            __ctrl.Add(dataParameter)
            Dim configureParameter As Parameter = __BuildControl__control8()
            __ctrl.Add(configureParameter)
            Dim filterParameter As Parameter = __BuildControl__control9()
            __ctrl.Add(filterParameter)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As DataSourceProxy
            Dim ctrl As New DataSourceProxy()
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As ProxyCollection)
            ' The proxy is added with no settings of its own here.
            Dim proxy As DataSourceProxy = __BuildControl__control11()
            __ctrl.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As JsonReader
            Dim ctrl As New JsonReader()
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As ReaderCollection)
            ' The reader is added without field definitions in this code, and IgnoreExtraFields is
            ' False on the store.
            Dim reader As JsonReader = __BuildControl__control13()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As SortInfo
            Dim ctrl As New SortInfo()
            ctrl.Field = "Timestamp"
            ctrl.Direction = SortDirection.ASC
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstore() As Store
            Dim ctrl As New Store()
            ' Stored in the store member before configuration so other members can reach this
            ' exact instance.
            store = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "store"
            ' The store does not load when rendered; a load has to be triggered, and the first one
            ' then uses the start/limit AutoLoadParams.
            ctrl.AutoLoad = False
            ' Sorting and grouping are both remote, so changing a sort column or a group field
            ' sends a new request with the base parameters instead of reordering loaded rows.
            ctrl.RemoteSort = True
            ctrl.RemoteGroup = True
            ctrl.ShowWarningOnFailure = False
            ctrl.IgnoreExtraFields = False
            ' The builders fill the store's existing sub-collections in place: timeout, auto-load
            ' params, base params, proxy, then reader.
            __BuildControl__control2(ctrl.AjaxEventConfig)
            __BuildControl__control3(ctrl.AutoLoadParams)
            __BuildControl__control6(ctrl.BaseParams)
            __BuildControl__control10(ctrl.Proxy)
            __BuildControl__control12(ctrl.Reader)
            Dim sort As SortInfo = __BuildControl__control14()
            ctrl.SortInfo = sort
            ' Removing before adding keeps StoreOnRefreshData attached exactly once; RemoveHandler
            ' on a handler that is not attached does nothing, so the first call is harmless.
            RemoveHandler ctrl.RefreshData, AddressOf MyBase.StoreOnRefreshData
            AddHandler ctrl.RefreshData, AddressOf MyBase.StoreOnRefreshData
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Static markup for the chart body: a drill-down indicator div with a tooltip and an
            ' empty reportsChartContent div; both have fixed ids, so anything that looks them up
            ' by id depends on these names.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div id=""reportsDrillDownIndicator"" class=""iconDrillDown"" qtip=""Chart drilldown is possible"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div id=""reportsChartContent"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchartPanel() As Panel
            Dim ctrl As New Panel()
            chartPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The body is a compiled template whose builder is __BuildControl__control21, so the
            ' two divs are produced when the panel instantiates its body.
            ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control21))
            ctrl.ID = "chartPanel"
            ' Fixed 100-pixel height; inside the center region the layout may size it differently.
            ctrl.Height = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ctrl.Border = False
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(ByVal __ctrl As ItemsCollection(Of Component))
            ' The chart panel is the only item in the center region.
            Dim item As Panel = __BuildControlchartPanel()
            __ctrl.Add(item)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As BorderLayoutRegion)
            __BuildControl__control20(__ctrl.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control27(ByVal __ctrl As ColumnModel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As GroupingView
            ' Grouped column is hidden, columns are stretched to fit the width, groups start
            ' expanded, and group headers show only the group's text value via "{text}".
            Dim ctrl As New GroupingView()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.HideGroupedColumn = True
            ctrl.ForceFit = True
            ctrl.StartCollapsed = False
            ctrl.GroupTextTpl = "{text}"
            ' Row bodies are enabled, allowing an extra content area beneath each row.
            ctrl.EnableRowBody = True
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As GridViewCollection)
            Dim view As GroupingView = __BuildControl__control29()
            __ctrl.Add(view)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As GenericPlugin
            Dim ctrl As New GenericPlugin()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' InstanceOf names a client-side class that the page's scripts have to define for the
            ' plugin to be created.
            ctrl.InstanceOf = "Ext.ux.GridToolTipPlugin"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As GenericPlugin
            Dim ctrl As New GenericPlugin()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' Second grid plugin, added after the tooltip plugin; both are created from
            ' client-side class names.
            ctrl.InstanceOf = "Ext.ux.CustomGroupSummary"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim toolTipPlugin As GenericPlugin = __BuildControl__control31()
            __ctrl.Add(toolTipPlugin)
            Dim groupSummaryPlugin As GenericPlugin = __BuildControl__control32()
            __ctrl.Add(groupSummaryPlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As RowSelectionModel
            Dim ctrl As New RowSelectionModel()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As SelectionModelCollection)
            ' A single row selection model is added to the grid's selection collection.
            Dim selectionModel As RowSelectionModel = __BuildControl__control34()
            __ctrl.Add(selectionModel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As LoadMask)
            ' The grid shows a loading mask while the store is fetching.
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As ConfigItem
            Dim ctrl As New ConfigItem()
            ' Passed to the page-size plugin through its CustomConfig as fix with value "true".
            ctrl.Name = "fix"
            ctrl.Value = "true"
            ctrl.Mode = ParameterMode.Value
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control40(ByVal __ctrl As ConfigItemCollection)
            Dim configItem As ConfigItem = __BuildControl__control41()
            __ctrl.Add(configItem)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As GenericPlugin
            Dim ctrl As New GenericPlugin()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The page-size plugin receives the fix setting built by __BuildControl__control40.
            ctrl.InstanceOf = "Ext.ux.PageSize"
            __BuildControl__control40(ctrl.CustomConfig)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control38(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim pageSizePlugin As GenericPlugin = __BuildControl__control39()
            __ctrl.Add(pageSizePlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As PagingToolbar
            Dim ctrl As New PagingToolbar()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' PageSize 100 agrees with the limit of 100 in the store's AutoLoadParams.
            ctrl.PageSize = 100
            ' Binds by ID, so the store must keep the ID "store" for paging to work.
            ctrl.StoreID = "store"
            __BuildControl__control38(ctrl.Plugins)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control36(ByVal __ctrl As ToolbarCollection)
            Dim toolbar As PagingToolbar = __BuildControl__control37()
            __ctrl.Add(toolbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrid() As GridPanel
            Dim ctrl As New GridPanel()
            ' The grid member is set before the grid's sub-collections are filled.
            grid = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.ID = "grid"
            ' Same ID binding as the paging toolbar: renaming the store breaks both.
            ctrl.StoreID = "store"
            ctrl.StripeRows = True
            ctrl.Height = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ctrl.Border = False
            ' Fills the column model, view, plugins, selection model, load mask and bottom toolbar
            ' in that order.
            __BuildControl__control27(ctrl.ColumnModel)
            __BuildControl__control28(ctrl.View)
            __BuildControl__control30(ctrl.Plugins)
            __BuildControl__control33(ctrl.SelectionModel)
            __BuildControl__control35(ctrl.LoadMask)
            __BuildControl__control36(ctrl.BottomBar)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As ItemsCollection(Of Component))
            Dim item As GridPanel = __BuildControlgrid()
            __ctrl.Add(item)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As FitLayout
            Dim ctrl As New FitLayout()
            ' The layout is given this control as its template control because it is built inside
            ' a panel body template rather than directly under this control.
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ctrl.Hidden = False
            ' The grid is the single item, so the fit layout sizes it to the data panel's body.
            __BuildControl__control26(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control24(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' Whitespace literals on either side of the layout keep the rendered markup indented;
            ' they carry no behavior.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim layout As FitLayout = __BuildControl__control25()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As GenericPlugin
            Dim ctrl As New GenericPlugin()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' Client-side plugin class for the collapsed data panel's title.
            ctrl.InstanceOf = "Ext.ux.CollapsedPanelTitlePlugin"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control42(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim titlePlugin As GenericPlugin = __BuildControl__control43()
            __ctrl.Add(titlePlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldataPanel() As Panel
            Dim ctrl As New Panel()
            dataPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The body is a template built by __BuildControl__control24, which wraps the fit
            ' layout around the grid.
            ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control24))
            ctrl.ID = "dataPanel"
            ' 200-pixel height for the south region.
            ctrl.Height = New System.Web.UI.WebControls.Unit(200.0R, System.Web.UI.WebControls.UnitType.Pixel)
            ctrl.Title = "Report Data"
            ctrl.TitleCollapse = False
            ' The user can collapse the panel with its tool, but clicking the title bar does not
            ' collapse it, and it starts expanded.
            ctrl.Collapsible = True
            ctrl.Collapsed = False
            __BuildControl__control42(ctrl.Plugins)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As ItemsCollection(Of Component))
            Dim item As Panel = __BuildControldataPanel()
            __ctrl.Add(item)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(ByVal __ctrl As BorderLayoutRegion)
            ' Split lets the user drag the border between the chart region and this data region.
            __ctrl.Split = True
            __BuildControl__control23(__ctrl.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As BorderLayout
            Dim ctrl As New BorderLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' Center region gets the chart panel and south gets the data panel; both builders fill
            ' regions that the BorderLayout already owns.
            __BuildControl__control19(ctrl.Center)
            __BuildControl__control22(ctrl.South)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
            Dim layout As BorderLayout = __BuildControl__control18()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As Toolbar
            Dim ctrl As New Toolbar()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control44(ByVal __ctrl As ToolbarCollection)
            Dim toolbar As Toolbar = __BuildControl__control45()
            __ctrl.Add(toolbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpanel() As Panel
            Dim ctrl As New Panel()
            panel = ctrl
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The panel body template is __BuildControl__control17, which adds the border layout.
            ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control17))
            ctrl.ID = "panel"
            ctrl.Border = False
            ' An empty toolbar is placed in the top bar.
            __BuildControl__control44(ctrl.TopBar)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(ByVal __ctrl As ItemsCollection(Of Component))
            Dim item As Panel = __BuildControlpanel()
            __ctrl.Add(item)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As FitLayout
            Dim ctrl As New FitLayout()
            ctrl.ApplyStyleSheetSkin(Me.Page)
            ' The outer panel is the only item of the fit layout, so it fills the space given to
            ' this control.
            __BuildControl__control16(ctrl.Items)
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As controls_reports_ascx)
            ' Adds the filter panel, store and outer layout as direct children in that order, with
            ' a newline literal after each.
            Dim filter As controls_filterpanel_ascx = __BuildControlfilterPanel()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(filter)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim reportStore As Store = __BuildControlstore()
            parser.AddParsedSubObject(reportStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim layout As FitLayout = __BuildControl__control15()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' Base initialization runs before the tree is built, so the base class's framework
            ' setup is in place first.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
