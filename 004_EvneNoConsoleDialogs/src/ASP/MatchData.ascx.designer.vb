Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP

<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_matchdata_ascx
    Inherits Global.EvneNo.Console.Controls.MatchData

    Private Shared __initialized As Boolean

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/MatchData.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function __BuildControlfilterPanel() As controls_filterpanel_ascx
        Dim panel As controls_filterpanel_ascx = New controls_filterpanel_ascx()
        filterPanel = panel
        panel.InitializeAsUserControl(Me.Page)
        panel.ID = "filterPanel"
        panel.RequiresNodes = True
        Return panel
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Parameter
        Dim newParameter As Parameter = New Parameter()
        newParameter.Name = "start"
        newParameter.Value = "={0}"
        Return newParameter
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Parameter
        Dim newParameter As Parameter = New Parameter()
        newParameter.Name = "limit"
        newParameter.Value = "={100}"
        Return newParameter
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As ParameterCollection)
        Dim startParameter As Parameter = __BuildControl__control4()
        __ctrl.Add(startParameter)
        Dim limitParameter As Parameter = __BuildControl__control5()
        __ctrl.Add(limitParameter)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Parameter
        Dim newParameter As Parameter = New Parameter()
        newParameter.Name = "data"
        newParameter.Mode = ParameterMode.Raw
        newParameter.Value = "$n().Endpoints.getSelectedNodesIds()"
        Return newParameter
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As Parameter
        Dim newParameter As Parameter = New Parameter()
        newParameter.Name = "filter"
        newParameter.Mode = ParameterMode.Raw
        newParameter.Value = "$n().Endpoints.MatchData.getFilterValue()"
        Return newParameter
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As ParameterCollection)
        Dim dataParameter As Parameter = __BuildControl__control7()
        __ctrl.Add(dataParameter)
        Dim filterParameter As Parameter = __BuildControl__control8()
        __ctrl.Add(filterParameter)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As DataSourceProxy
        Dim newProxy As DataSourceProxy = New DataSourceProxy()
        Return newProxy
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As ProxyCollection)
        Dim newProxy As DataSourceProxy = __BuildControl__control10()
        __ctrl.Add(newProxy)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "Timestamp"
        newField.Type = RecordFieldType.Date
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "Endpoint"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "FileOwner"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "User"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "Match"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "MatchType"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "Count"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "Location"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "LocationType"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "ActionName"
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "ActionColor"
        newField.Type = RecordFieldType.Int
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As RecordField
        Dim newField As RecordField = New RecordField()
        newField.Name = "MatchTypeId"
        newField.Type = RecordFieldType.Int
        Return newField
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As RecordFieldCollection)
        Dim timestampField As RecordField = __BuildControl__control14()
        __ctrl.Add(timestampField)
        Dim endpointField As RecordField = __BuildControl__control15()
        __ctrl.Add(endpointField)
        Dim fileOwnerField As RecordField = __BuildControl__control16()
        __ctrl.Add(fileOwnerField)
        Dim userField As RecordField = __BuildControl__control17()
        __ctrl.Add(userField)
        Dim matchField As RecordField = __BuildControl__control18()
        __ctrl.Add(matchField)
        Dim matchTypeField As RecordField = __BuildControl__control19()
        __ctrl.Add(matchTypeField)
        Dim countField As RecordField = __BuildControl__control20()
        __ctrl.Add(countField)
        Dim locationField As RecordField = __BuildControl__control21()
        __ctrl.Add(locationField)
        Dim locationTypeField As RecordField = __BuildControl__control22()
        __ctrl.Add(locationTypeField)
        Dim actionNameField As RecordField = __BuildControl__control23()
        __ctrl.Add(actionNameField)
        Dim actionColorField As RecordField = __BuildControl__control24()
        __ctrl.Add(actionColorField)
        Dim matchTypeIdField As RecordField = __BuildControl__control25()
        __ctrl.Add(matchTypeIdField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As JsonReader
        Dim newReader As JsonReader = New JsonReader()
        newReader.ReaderID = "Id"
        __BuildControl__control13(newReader.Fields)
        Return newReader
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As ReaderCollection)
        Dim newReader As JsonReader = __BuildControl__control12()
        __ctrl.Add(newReader)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As SortInfo
        Dim sorting As SortInfo = New SortInfo()
        sorting.Field = "Timestamp"
        sorting.Direction = SortDirection.ASC
        Return sorting
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlstore() As Store
        Dim newStore As Store = New Store()
        store = newStore
        newStore.ApplyStyleSheetSkin(Me.Page)
        newStore.ID = "store"
        newStore.AutoLoad = False
        newStore.RemoteSort = True
        newStore.ShowWarningOnFailure = False
        newStore.RemoteGroup = True
        __BuildControl__control2(newStore.AjaxEventConfig)
        __BuildControl__control3(newStore.AutoLoadParams)
        __BuildControl__control6(newStore.BaseParams)
        __BuildControl__control9(newStore.Proxy)
        __BuildControl__control11(newStore.Reader)
        Dim sorting As SortInfo = __BuildControl__control26()
        newStore.SortInfo = sorting
        RemoveHandler newStore.RefreshData, AddressOf MyBase.StoreOnRefreshData
        AddHandler newStore.RefreshData, AddressOf MyBase.StoreOnRefreshData
        RemoveHandler newStore.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
        AddHandler newStore.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
        Return newStore
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As Renderer
        Dim newRenderer As Renderer = New Renderer()
        newRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
        Return newRenderer
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "Timestamp"
        newColumn.Header = "Time"
        newColumn.Width = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
        newColumn.Sortable = True
        newColumn.Groupable = False
        Dim dateRenderer As Renderer = __BuildControl__control32()
        newColumn.Renderer = dateRenderer
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "Endpoint"
        newColumn.Header = "Endpoint"
        newColumn.Sortable = True
        newColumn.Width = New System.Web.UI.WebControls.Unit(75.0, System.Web.UI.WebControls.UnitType.Pixel)
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "FileOwner"
        newColumn.Header = "Owner"
        newColumn.Sortable = True
        newColumn.Width = New System.Web.UI.WebControls.Unit(60.0, System.Web.UI.WebControls.UnitType.Pixel)
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "User"
        newColumn.Header = "User"
        newColumn.Sortable = True
        newColumn.Width = New System.Web.UI.WebControls.Unit(60.0, System.Web.UI.WebControls.UnitType.Pixel)
        newColumn.Hidden = True
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As Renderer
        Dim newRenderer As Renderer = New Renderer()
        newRenderer.Fn = "Melviza.MatchDataPage.matchTypeIconRenderer"
        Return newRenderer
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "MatchType"
        newColumn.Header = "Type"
        newColumn.Sortable = True
        newColumn.Width = New System.Web.UI.WebControls.Unit(50.0, System.Web.UI.WebControls.UnitType.Pixel)
        newColumn.Tooltip = "Identity Type"
        Dim iconRenderer As Renderer = __BuildControl__control37()
        newColumn.Renderer = iconRenderer
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As Column
        Dim newColumn As Column = New Column()
        newColumn.ColumnID = "Match"
        newColumn.DataIndex = "Match"
        newColumn.Header = "Match"
        newColumn.Sortable = True
        newColumn.Groupable = False
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As GroupingSummaryColumn
        Dim newColumn As GroupingSummaryColumn = New GroupingSummaryColumn()
        newColumn.ColumnID = "Count"
        newColumn.DataIndex = "Count"
        newColumn.Header = "Count"
        newColumn.Sortable = True
        newColumn.Align = Alignment.Right
        newColumn.Width = New System.Web.UI.WebControls.Unit(45.0, System.Web.UI.WebControls.UnitType.Pixel)
        newColumn.Groupable = False
        newColumn.SummaryType = SummaryType.Sum
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As Column
        Dim newColumn As Column = New Column()
        newColumn.ColumnID = "Location"
        newColumn.DataIndex = "Location"
        newColumn.Header = "Location"
        newColumn.Sortable = True
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "LocationType"
        newColumn.Header = "Location Type"
        newColumn.Sortable = True
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As Column
        Dim newColumn As Column = New Column()
        newColumn.DataIndex = "ActionName"
        newColumn.Header = "Last Action"
        newColumn.Sortable = True
        Return newColumn
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As ColumnCollection)
        Dim timeColumn As Column = __BuildControl__control31()
        __ctrl.Add(timeColumn)
        Dim endpointColumn As Column = __BuildControl__control33()
        __ctrl.Add(endpointColumn)
        Dim ownerColumn As Column = __BuildControl__control34()
        __ctrl.Add(ownerColumn)
        Dim userColumn As Column = __BuildControl__control35()
        __ctrl.Add(userColumn)
        Dim typeColumn As Column = __BuildControl__control36()
        __ctrl.Add(typeColumn)
        Dim matchColumn As Column = __BuildControl__control38()
        __ctrl.Add(matchColumn)
        Dim countColumn As GroupingSummaryColumn = __BuildControl__control39()
        __ctrl.Add(countColumn)
        Dim locationColumn As Column = __BuildControl__control40()
        __ctrl.Add(locationColumn)
        Dim locationTypeColumn As Column = __BuildControl__control41()
        __ctrl.Add(locationTypeColumn)
        Dim lastActionColumn As Column = __BuildControl__control42()
        __ctrl.Add(lastActionColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As ColumnModel)
        __BuildControl__control30(__ctrl.Columns)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As JFunction)
        __ctrl.Fn = "Melviza.MatchDataPage.getGridRowClass"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control44() As GroupingView
        Dim newView As GroupingView = New GroupingView()
        newView.ApplyStyleSheetSkin(Me.Page)
        newView.HideGroupedColumn = True
        newView.ForceFit = True
        newView.StartCollapsed = False
        newView.GroupTextTpl = "{text}"
        newView.EnableRowBody = True
        __BuildControl__control45(newView.GetRowClass)
        Return newView
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control43(ByVal __ctrl As GridViewCollection)
        Dim newView As GroupingView = __BuildControl__control44()
        __ctrl.Add(newView)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As GenericPlugin
        Dim newPlugin As GenericPlugin = New GenericPlugin()
        newPlugin.ApplyStyleSheetSkin(Me.Page)
        newPlugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
        Return newPlugin
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As GenericPlugin
        Dim newPlugin As GenericPlugin = New GenericPlugin()
        newPlugin.ApplyStyleSheetSkin(Me.Page)
        newPlugin.InstanceOf = "Ext.ux.CustomGroupSummary"
        Return newPlugin
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim toolTipPlugin As GenericPlugin = __BuildControl__control47()
        __ctrl.Add(toolTipPlugin)
        Dim groupSummaryPlugin As GenericPlugin = __BuildControl__control48()
        __ctrl.Add(groupSummaryPlugin)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control50() As RowSelectionModel
        Dim newSelectionModel As RowSelectionModel = New RowSelectionModel()
        newSelectionModel.ApplyStyleSheetSkin(Me.Page)
        Return newSelectionModel
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control49(ByVal __ctrl As SelectionModelCollection)
        Dim newSelectionModel As RowSelectionModel = __BuildControl__control50()
        __ctrl.Add(newSelectionModel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As GenericPlugin
        Dim newPlugin As GenericPlugin = New GenericPlugin()
        newPlugin.ApplyStyleSheetSkin(Me.Page)
        newPlugin.InstanceOf = "Ext.ux.PageSize"
        Return newPlugin
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim pageSizePlugin As GenericPlugin = __BuildControl__control55()
        __ctrl.Add(pageSizePlugin)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As PagingToolbar
        Dim newToolbar As PagingToolbar = New PagingToolbar()
        newToolbar.ApplyStyleSheetSkin(Me.Page)
        newToolbar.PageSize = 100
        newToolbar.StoreID = "store"
        __BuildControl__control54(newToolbar.Plugins)
        Return newToolbar
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control52(ByVal __ctrl As ToolbarCollection)
        Dim newToolbar As PagingToolbar = __BuildControl__control53()
        __ctrl.Add(newToolbar)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgrid() As GridPanel
        Dim newGrid As GridPanel = New GridPanel()
        grid = newGrid
        newGrid.ApplyStyleSheetSkin(Me.Page)
        newGrid.ID = "grid"
        newGrid.StoreID = "store"
        newGrid.StripeRows = True
        newGrid.Height = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
        newGrid.AutoExpandColumn = "Location"
        newGrid.Border = False
        __BuildControl__control29(newGrid.ColumnModel)
        __BuildControl__control43(newGrid.View)
        __BuildControl__control46(newGrid.Plugins)
        __BuildControl__control49(newGrid.SelectionModel)
        __BuildControl__control51(newGrid.LoadMask)
        __BuildControl__control52(newGrid.BottomBar)
        Return newGrid
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As ItemsCollection(Of Component))
        Dim newGrid As GridPanel = __BuildControlgrid()
        __ctrl.Add(newGrid)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As FitLayout
        Dim newLayout As FitLayout = New FitLayout()
        newLayout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control28(newLayout.Items)
        Return newLayout
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_matchdata_ascx)
        Dim panel As controls_filterpanel_ascx = __BuildControlfilterPanel()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim storeControl As Store = __BuildControlstore()
        parser.AddParsedSubObject(storeControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim layoutControl As FitLayout = __BuildControl__control27()
        parser.AddParsedSubObject(layoutControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
