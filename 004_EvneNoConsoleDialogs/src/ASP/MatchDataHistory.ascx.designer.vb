Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports System.Web.Compilation
Imports System.Web.Profile
Imports System.Web.UI
Imports Coolite.Ext.Web
Imports WebControls = System.Web.UI.WebControls

Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_matchdatahistory_ascx
        Inherits EvneNo.Console.Controls.MatchDataHistory

        Private Shared __initialized As Boolean

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/MatchDataHistory.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        Protected ReadOnly Property Profile() As DefaultProfile
            Get
                Return CType(Me.Context.Profile, DefaultProfile)
            End Get
        End Property

        Protected ReadOnly Property ApplicationInstance() As global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAjaxEventConfig(ByVal ajaxEvent As BaseAjaxEvent)
            ajaxEvent.Timeout = CInt(AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlStartParameter() As Parameter
            Dim startParameter As New Parameter()
            startParameter.Name = "start"
            startParameter.Value = "={0}"
            Return startParameter
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlLimitParameter() As Parameter
            Dim limitParameter As New Parameter()
            limitParameter.Name = "limit"
            limitParameter.Value = "={100}"
            Return limitParameter
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlAutoLoadParams(ByVal autoLoadParams As ParameterCollection)
            Dim startParameter As Parameter = __BuildControlStartParameter()
            autoLoadParams.Add(startParameter)
            Dim limitParameter As Parameter = __BuildControlLimitParameter()
            autoLoadParams.Add(limitParameter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlDataParameter() As Parameter
            Dim dataParameter As New Parameter()
            dataParameter.Name = "data"
            dataParameter.Mode = ParameterMode.Raw
            dataParameter.Value = "$n().Endpoints.MatchData.getSelectedRowId()"
            Return dataParameter
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBaseParams(ByVal baseParams As ParameterCollection)
            Dim dataParameter As Parameter = __BuildControlDataParameter()
            baseParams.Add(dataParameter)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlProxy() As DataSourceProxy
            Dim sourceProxy As New DataSourceProxy()
            Return sourceProxy
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlProxies(ByVal proxies As ProxyCollection)
            Dim sourceProxy As DataSourceProxy = __BuildControlProxy()
            proxies.Add(sourceProxy)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlTimestampField() As RecordField
            Dim timestampField As New RecordField()
            timestampField.Name = "Timestamp"
            timestampField.Type = RecordFieldType.Date
            Return timestampField
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionTimeField() As RecordField
            Dim actionTimeField As New RecordField()
            actionTimeField.Name = "ActionTime"
            actionTimeField.Type = RecordFieldType.Date
            Return actionTimeField
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionNameField() As RecordField
            Dim actionNameField As New RecordField()
            actionNameField.Name = "ActionName"
            Return actionNameField
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionColorField() As RecordField
            Dim actionColorField As New RecordField()
            actionColorField.Name = "ActionColor"
            actionColorField.Type = RecordFieldType.Int
            Return actionColorField
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlFields(ByVal fields As RecordFieldCollection)
            Dim timestampField As RecordField = __BuildControlTimestampField()
            fields.Add(timestampField)
            Dim actionTimeField As RecordField = __BuildControlActionTimeField()
            fields.Add(actionTimeField)
            Dim actionNameField As RecordField = __BuildControlActionNameField()
            fields.Add(actionNameField)
            Dim actionColorField As RecordField = __BuildControlActionColorField()
            fields.Add(actionColorField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlReader() As JsonReader
            Dim recordReader As New JsonReader()
            recordReader.ReaderID = "Id"
            __BuildControlFields(recordReader.Fields)
            Return recordReader
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlReaders(ByVal readers As ReaderCollection)
            Dim recordReader As JsonReader = __BuildControlReader()
            readers.Add(recordReader)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlSortInfo() As SortInfo
            Dim sorting As New SortInfo()
            sorting.Field = "Timestamp"
            sorting.Direction = SortDirection.DESC
            Return sorting
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlstore() As Store
            Dim storeControl As New Store()
            store = storeControl
            storeControl.ApplyStyleSheetSkin(Me.Page)
            storeControl.ID = "store"
            storeControl.AutoLoad = False
            storeControl.RemoteSort = True
            storeControl.ShowWarningOnFailure = False
            __BuildControlAjaxEventConfig(storeControl.AjaxEventConfig)
            __BuildControlAutoLoadParams(storeControl.AutoLoadParams)
            __BuildControlBaseParams(storeControl.BaseParams)
            __BuildControlProxies(storeControl.Proxy)
            __BuildControlReaders(storeControl.Reader)
            Dim sorting As SortInfo = __BuildControlSortInfo()
            storeControl.SortInfo = sorting
            RemoveHandler storeControl.RefreshData, AddressOf MyBase.StoreOnRefreshData
            AddHandler storeControl.RefreshData, AddressOf MyBase.StoreOnRefreshData
            Return storeControl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTimestampRenderer() As Renderer
            Dim dateRenderer As New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTimestampColumn() As Column
            Dim timestampColumn As New Column()
            timestampColumn.DataIndex = "Timestamp"
            timestampColumn.Header = "Time"
            timestampColumn.Width = New WebControls.Unit(120.0R, WebControls.UnitType.Pixel)
            timestampColumn.Sortable = True
            Dim dateRenderer As Renderer = __BuildControlTimestampRenderer()
            timestampColumn.Renderer = dateRenderer
            Return timestampColumn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionTimeRenderer() As Renderer
            Dim dateRenderer As New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionTimeColumn() As Column
            Dim actionTimeColumn As New Column()
            actionTimeColumn.DataIndex = "ActionTime"
            actionTimeColumn.Header = "Action Time"
            actionTimeColumn.Width = New WebControls.Unit(120.0R, WebControls.UnitType.Pixel)
            actionTimeColumn.Sortable = True
            Dim dateRenderer As Renderer = __BuildControlActionTimeRenderer()
            actionTimeColumn.Renderer = dateRenderer
            Return actionTimeColumn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlActionNameColumn() As Column
            Dim actionNameColumn As New Column()
            actionNameColumn.ColumnID = "ActionName"
            actionNameColumn.DataIndex = "ActionName"
            actionNameColumn.Header = "Action"
            actionNameColumn.Sortable = True
            Return actionNameColumn
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlColumns(ByVal columns As ColumnCollection)
            Dim timestampColumn As Column = __BuildControlTimestampColumn()
            columns.Add(timestampColumn)
            Dim actionTimeColumn As Column = __BuildControlActionTimeColumn()
            columns.Add(actionTimeColumn)
            Dim actionNameColumn As Column = __BuildControlActionNameColumn()
            columns.Add(actionNameColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlColumnModel(ByVal model As ColumnModel)
            __BuildControlColumns(model.Columns)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlRowClass(ByVal rowClass As JFunction)
            rowClass.Fn = "Melviza.MatchDataPage.getGridRowClass"
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGridView() As GridView
            Dim rowView As New GridView()
            rowView.ApplyStyleSheetSkin(Me.Page)
            rowView.EnableRowBody = True
            __BuildControlRowClass(rowView.GetRowClass)
            Return rowView
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlViews(ByVal views As GridViewCollection)
            Dim rowView As GridView = __BuildControlGridView()
            views.Add(rowView)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlGroupingSummary() As GroupingSummary
            Dim summaryPlugin As New GroupingSummary()
            summaryPlugin.ApplyStyleSheetSkin(Me.Page)
            Return summaryPlugin
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlGridPlugins(ByVal gridPlugins As PluginsCollection(Of Plugin))
            Dim summaryPlugin As GroupingSummary = __BuildControlGroupingSummary()
            gridPlugins.Add(summaryPlugin)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlSelectionModel() As RowSelectionModel
            Dim rowSelection As New RowSelectionModel()
            rowSelection.ApplyStyleSheetSkin(Me.Page)
            rowSelection.SingleSelect = True
            Return rowSelection
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlSelectionModels(ByVal selectionModels As SelectionModelCollection)
            Dim rowSelection As RowSelectionModel = __BuildControlSelectionModel()
            selectionModels.Add(rowSelection)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlLoadMask(ByVal mask As LoadMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlPageSizeConfig() As ConfigItem
            Dim comboConfig As New ConfigItem()
            comboConfig.Name = "comboCfg"
            comboConfig.Value = "{width: 50}"
            comboConfig.Mode = ParameterMode.Raw
            Return comboConfig
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlPageSizeConfigItems(ByVal configItems As ConfigItemCollection)
            Dim comboConfig As ConfigItem = __BuildControlPageSizeConfig()
            configItems.Add(comboConfig)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlPageSizePlugin() As GenericPlugin
            Dim pageSizePlugin As New GenericPlugin()
            pageSizePlugin.ApplyStyleSheetSkin(Me.Page)
            pageSizePlugin.InstanceOf = "Ext.ux.PageSize"
            __BuildControlPageSizeConfigItems(pageSizePlugin.CustomConfig)
            Return pageSizePlugin
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlPagingPlugins(ByVal pagingPlugins As PluginsCollection(Of Plugin))
            Dim pageSizePlugin As GenericPlugin = __BuildControlPageSizePlugin()
            pagingPlugins.Add(pageSizePlugin)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlPagingToolbar() As PagingToolbar
            Dim pagingBar As New PagingToolbar()
            pagingBar.ApplyStyleSheetSkin(Me.Page)
            pagingBar.PageSize = 100
            pagingBar.StoreID = "store"
            __BuildControlPagingPlugins(pagingBar.Plugins)
            Return pagingBar
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlBottomBar(ByVal toolbars As ToolbarCollection)
            Dim pagingBar As PagingToolbar = __BuildControlPagingToolbar()
            toolbars.Add(pagingBar)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlgrid() As GridPanel
            Dim historyGrid As New GridPanel()
            grid = historyGrid
            historyGrid.ApplyStyleSheetSkin(Me.Page)
            historyGrid.ID = "grid"
            historyGrid.StoreID = "store"
            historyGrid.StripeRows = True
            historyGrid.Height = New WebControls.Unit(100.0R, WebControls.UnitType.Pixel)
            historyGrid.AutoExpandColumn = "ActionName"
            historyGrid.Border = False
            __BuildControlColumnModel(historyGrid.ColumnModel)
            __BuildControlViews(historyGrid.View)
            __BuildControlGridPlugins(historyGrid.Plugins)
            __BuildControlSelectionModels(historyGrid.SelectionModel)
            __BuildControlLoadMask(historyGrid.LoadMask)
            __BuildControlBottomBar(historyGrid.BottomBar)
            Return historyGrid
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlLayoutItems(ByVal items As ItemsCollection(Of Component))
            Dim historyGrid As GridPanel = __BuildControlgrid()
            items.Add(historyGrid)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlLayout() As FitLayout
            Dim bodyLayout As New FitLayout()
            bodyLayout.TemplateControl = Me
            bodyLayout.ApplyStyleSheetSkin(Me.Page)
            __BuildControlLayoutItems(bodyLayout.Items)
            Return bodyLayout
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlDialogBody(ByVal container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
            Dim bodyLayout As FitLayout = __BuildControlLayout()
            parser.AddParsedSubObject(bodyLayout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldialog() As Window
            Dim dialogWindow As New Window()
            dialog = dialogWindow
            dialogWindow.ApplyStyleSheetSkin(Me.Page)
            dialogWindow.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlDialogBody))
            dialogWindow.ID = "dialog"
            dialogWindow.Collapsible = True
            dialogWindow.Icon = Icon.Time
            dialogWindow.Title = "Match and Action History"
            dialogWindow.Width = New WebControls.Unit(600.0R, WebControls.UnitType.Pixel)
            dialogWindow.Height = New WebControls.Unit(300.0R, WebControls.UnitType.Pixel)
            dialogWindow.CenterOnLoad = True
            dialogWindow.ShowOnLoad = False
            dialogWindow.Modal = True
            dialogWindow.Minimizable = False
            Return dialogWindow
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal container As controls_matchdatahistory_ascx)
            Dim storeControl As Store = __BuildControlstore()
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(storeControl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            Dim dialogWindow As Window = __BuildControldialog()
            parser.AddParsedSubObject(dialogWindow)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
