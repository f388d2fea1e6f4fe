Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class controls_policymanagementcontent_ascx
    Inherits EvneNo.Console.Controls.PolicyManagementContent

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/PolicyManagementContent.ascx"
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
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsPolicyIdParam() As Parameter
        Dim param As New Parameter()
        param.Name = "policyId"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.getPolicyId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsPathIndexParam() As Parameter
        Dim param As New Parameter()
        param.Name = "pathIndex"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.getPathIndex()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsBaseParams(ByVal __ctrl As ParameterCollection)
        Dim policyIdParam As Parameter = __BuildControlSettingsPolicyIdParam()
        __ctrl.Add(policyIdParam)
        Dim pathIndexParam As Parameter = __BuildControlSettingsPathIndexParam()
        __ctrl.Add(pathIndexParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsWritePolicyIdParam() As Parameter
        Dim param As New Parameter()
        param.Name = "policyId"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.getPolicyId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsWritePathIndexParam() As Parameter
        Dim param As New Parameter()
        param.Name = "pathIndex"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.Settings.getRowPathIndex()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsWriteDraftParam() As Parameter
        Dim param As New Parameter()
        param.Name = "draft"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.isDraftMode()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsWriteBaseParams(ByVal __ctrl As ParameterCollection)
        Dim policyIdParam As Parameter = __BuildControlSettingsWritePolicyIdParam()
        __ctrl.Add(policyIdParam)
        Dim pathIndexParam As Parameter = __BuildControlSettingsWritePathIndexParam()
        __ctrl.Add(pathIndexParam)
        Dim draftParam As Parameter = __BuildControlSettingsWriteDraftParam()
        __ctrl.Add(draftParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsIsCategoryField() As RecordField
        Dim field As New RecordField()
        field.Name = "IsCategory"
        field.Type = RecordFieldType.Boolean
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsCategoryField() As RecordField
        Dim field As New RecordField()
        field.Name = "Category"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsNameField() As RecordField
        Dim field As New RecordField()
        field.Name = "Name"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsExplanationField() As RecordField
        Dim field As New RecordField()
        field.Name = "Explanation"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsDescriptionField() As RecordField
        Dim field As New RecordField()
        field.Name = "Description"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsValueField() As RecordField
        Dim field As New RecordField()
        field.Name = "Value"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsTypeField() As RecordField
        Dim field As New RecordField()
        field.Name = "Type"
        field.Type = RecordFieldType.Int
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsMultiField() As RecordField
        Dim field As New RecordField()
        field.Name = "Multi"
        field.Type = RecordFieldType.Boolean
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsOptionsField() As RecordField
        Dim field As New RecordField()
        field.Name = "Options"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsFields(ByVal __ctrl As RecordFieldCollection)
        Dim isCategoryField As RecordField = __BuildControlSettingsIsCategoryField()
        __ctrl.Add(isCategoryField)
        Dim categoryField As RecordField = __BuildControlSettingsCategoryField()
        __ctrl.Add(categoryField)
        Dim nameField As RecordField = __BuildControlSettingsNameField()
        __ctrl.Add(nameField)
        Dim explanationField As RecordField = __BuildControlSettingsExplanationField()
        __ctrl.Add(explanationField)
        Dim descriptionField As RecordField = __BuildControlSettingsDescriptionField()
        __ctrl.Add(descriptionField)
        Dim valueField As RecordField = __BuildControlSettingsValueField()
        __ctrl.Add(valueField)
        Dim typeField As RecordField = __BuildControlSettingsTypeField()
        __ctrl.Add(typeField)
        Dim multiField As RecordField = __BuildControlSettingsMultiField()
        __ctrl.Add(multiField)
        Dim optionsField As RecordField = __BuildControlSettingsOptionsField()
        __ctrl.Add(optionsField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsReader() As JsonReader
        Dim reader As New JsonReader()
        __BuildControlSettingsFields(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsReaders(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControlSettingsReader()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsProxy() As DataSourceProxy
        Dim proxy As New DataSourceProxy()
        Return proxy
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsProxies(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControlSettingsProxy()
        __ctrl.Add(proxy)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsSortInfo() As SortInfo
        Dim nameSort As New SortInfo()
        nameSort.Field = "Name"
        nameSort.Direction = SortDirection.ASC
        Return nameSort
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsettingsStore() As Store
        Dim storeControl As New Store()
        settingsStore = storeControl
        storeControl.ApplyStyleSheetSkin(Me.Page)
        storeControl.ID = "settingsStore"
        storeControl.AutoLoad = False
        storeControl.RefreshAfterSaving = RefreshAfterSavingMode.None
        storeControl.ShowWarningOnFailure = False
        storeControl.RemoteSort = True
        __BuildControlSettingsBaseParams(storeControl.BaseParams)
        __BuildControlSettingsWriteBaseParams(storeControl.WriteBaseParams)
        __BuildControlSettingsReaders(storeControl.Reader)
        __BuildControlSettingsProxies(storeControl.Proxy)
        Dim nameSort As SortInfo = __BuildControlSettingsSortInfo()
        storeControl.SortInfo = nameSort
        RemoveHandler storeControl.RefreshData, AddressOf MyBase.SettingsStoreOnRefreshData
        AddHandler storeControl.RefreshData, AddressOf MyBase.SettingsStoreOnRefreshData
        RemoveHandler storeControl.BeforeStoreChanged, AddressOf MyBase.SettingsStoreOnBeforeChanged
        AddHandler storeControl.BeforeStoreChanged, AddressOf MyBase.SettingsStoreOnBeforeChanged
        Return storeControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksPolicyIdParam() As Parameter
        Dim param As New Parameter()
        param.Name = "policyId"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Management.getPolicyId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksBaseParams(ByVal __ctrl As ParameterCollection)
        Dim policyIdParam As Parameter = __BuildControlTasksPolicyIdParam()
        __ctrl.Add(policyIdParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksIdField() As RecordField
        Dim field As New RecordField()
        field.Name = "Id"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksNameField() As RecordField
        Dim field As New RecordField()
        field.Name = "Name"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksScheduleField() As RecordField
        Dim field As New RecordField()
        field.Name = "Schedule"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksBoundariesField() As RecordField
        Dim field As New RecordField()
        field.Name = "Boundaries"
        field.Type = RecordFieldType.String
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksFields(ByVal __ctrl As RecordFieldCollection)
        Dim idField As RecordField = __BuildControlTasksIdField()
        __ctrl.Add(idField)
        Dim nameField As RecordField = __BuildControlTasksNameField()
        __ctrl.Add(nameField)
        Dim scheduleField As RecordField = __BuildControlTasksScheduleField()
        __ctrl.Add(scheduleField)
        Dim boundariesField As RecordField = __BuildControlTasksBoundariesField()
        __ctrl.Add(boundariesField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksReader() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControlTasksFields(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksReaders(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControlTasksReader()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksProxy() As DataSourceProxy
        Dim proxy As New DataSourceProxy()
        Return proxy
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksProxies(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControlTasksProxy()
        __ctrl.Add(proxy)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksSortInfo() As SortInfo
        Dim nameSort As New SortInfo()
        nameSort.Field = "Name"
        nameSort.Direction = SortDirection.ASC
        Return nameSort
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltasksStore() As Store
        Dim storeControl As New Store()
        tasksStore = storeControl
        storeControl.ApplyStyleSheetSkin(Me.Page)
        storeControl.ID = "tasksStore"
        storeControl.AutoLoad = False
        storeControl.ShowWarningOnFailure = False
        __BuildControlTasksBaseParams(storeControl.BaseParams)
        __BuildControlTasksReaders(storeControl.Reader)
        __BuildControlTasksProxies(storeControl.Proxy)
        Dim nameSort As SortInfo = __BuildControlTasksSortInfo()
        storeControl.SortInfo = nameSort
        RemoveHandler storeControl.RefreshData, AddressOf MyBase.TasksStoreOnRefreshData
        AddHandler storeControl.RefreshData, AddressOf MyBase.TasksStoreOnRefreshData
        Return storeControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsGridSelectionModel() As RowSelectionModel
        Dim selectionModel As New RowSelectionModel()
        selectionModel.ApplyStyleSheetSkin(Me.Page)
        selectionModel.SingleSelect = True
        Return selectionModel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsGridSelectionModels(ByVal __ctrl As SelectionModelCollection)
        Dim selectionModel As RowSelectionModel = __BuildControlSettingsGridSelectionModel()
        __ctrl.Add(selectionModel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsIsCategoryColumn() As Column
        Dim isCategoryColumn As New Column()
        isCategoryColumn.DataIndex = "IsCategory"
        isCategoryColumn.Hidden = True
        Return isCategoryColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsCategoryColumn() As Column
        Dim categoryColumn As New Column()
        categoryColumn.DataIndex = "Category"
        categoryColumn.Header = "Category"
        categoryColumn.Hidden = True
        Return categoryColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsNameRenderer() As Renderer
        Dim nameRenderer As New Renderer()
        nameRenderer.Fn = "Melviza.PolicySettingsPage.settingRenderer('iconFolder','iconLeaf')"
        Return nameRenderer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsNameColumn() As Column
        Dim nameColumn As New Column()
        nameColumn.DataIndex = "Name"
        nameColumn.Header = "Setting"
        nameColumn.Sortable = True
        nameColumn.Width = New System.Web.UI.WebControls.Unit(290.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Dim nameRenderer As Renderer = __BuildControlSettingsNameRenderer()
        nameColumn.Renderer = nameRenderer
        Return nameColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsDescriptionColumn() As Column
        Dim descriptionColumn As New Column()
        descriptionColumn.ColumnID = "Description"
        descriptionColumn.DataIndex = "Description"
        descriptionColumn.Header = "Description"
        Return descriptionColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsValueRenderer() As Renderer
        Dim valueRenderer As New Renderer()
        valueRenderer.Fn = "Melviza.PolicySettingsPage.settingValueRenderer()"
        Return valueRenderer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsValueColumn() As Column
        Dim valueColumn As New Column()
        valueColumn.DataIndex = "Value"
        valueColumn.Header = "Value"
        valueColumn.Sortable = True
        valueColumn.Width = New System.Web.UI.WebControls.Unit(200.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Dim valueRenderer As Renderer = __BuildControlSettingsValueRenderer()
        valueColumn.Renderer = valueRenderer
        Return valueColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsGridColumns(ByVal __ctrl As ColumnCollection)
        Dim isCategoryColumn As Column = __BuildControlSettingsIsCategoryColumn()
        __ctrl.Add(isCategoryColumn)
        Dim categoryColumn As Column = __BuildControlSettingsCategoryColumn()
        __ctrl.Add(categoryColumn)
        Dim nameColumn As Column = __BuildControlSettingsNameColumn()
        __ctrl.Add(nameColumn)
        Dim descriptionColumn As Column = __BuildControlSettingsDescriptionColumn()
        __ctrl.Add(descriptionColumn)
        Dim valueColumn As Column = __BuildControlSettingsValueColumn()
        __ctrl.Add(valueColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsGridColumnModel(ByVal __ctrl As ColumnModel)
        __BuildControlSettingsGridColumns(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsGridLoadMask(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsGridSaveMask(ByVal __ctrl As SaveMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsettingsGrid() As GridPanel
        Dim grid As New GridPanel()
        settingsGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "settingsGrid"
        grid.StoreID = "settingsStore"
        grid.AutoWidth = True
        grid.AutoExpandColumn = "Description"
        __BuildControlSettingsGridSelectionModels(grid.SelectionModel)
        __BuildControlSettingsGridColumnModel(grid.ColumnModel)
        __BuildControlSettingsGridLoadMask(grid.LoadMask)
        __BuildControlSettingsGridSaveMask(grid.SaveMask)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsTabLayoutItems(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlsettingsGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSettingsTabLayout() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControlSettingsTabLayoutItems(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlSettingsTabBody(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControlSettingsTabLayout()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsettingsTab() As Tab
        Dim tabControl As New Tab()
        settingsTab = tabControl
        tabControl.ApplyStyleSheetSkin(Me.Page)
        tabControl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlSettingsTabBody))
        tabControl.ID = "settingsTab"
        tabControl.Title = "Settings"
        Return tabControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssocColumnsConfigItem() As ConfigItem
        Dim columnsConfig As New ConfigItem()
        columnsConfig.Name = "columns"
        columnsConfig.Value = "Melviza.PolicyAssociationsPage.ColumnsConfig"
        columnsConfig.Mode = ParameterMode.Raw
        Return columnsConfig
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssocPluginConfig(ByVal __ctrl As ConfigItemCollection)
        Dim columnsConfig As ConfigItem = __BuildControlAssocColumnsConfigItem()
        __ctrl.Add(columnsConfig)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssocColumnTreePlugin() As GenericPlugin
        Dim columnTreePlugin As New GenericPlugin()
        columnTreePlugin.ApplyStyleSheetSkin(Me.Page)
        columnTreePlugin.InstanceOf = "Ext.ux.ColumnTreePlugin"
        __BuildControlAssocPluginConfig(columnTreePlugin.CustomConfig)
        Return columnTreePlugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssocTreePlugins(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim columnTreePlugin As GenericPlugin = __BuildControlAssocColumnTreePlugin()
        __ctrl.Add(columnTreePlugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssocPolicyIdParam() As Parameter
        Dim param As New Parameter()
        param.Name = "policyId"
        param.Value = "$n().Management.getPolicyOriginalId()"
        param.Mode = ParameterMode.Raw
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssocLoaderBaseParams(ByVal __ctrl As ParameterCollection)
        Dim policyIdParam As Parameter = __BuildControlAssocPolicyIdParam()
        __ctrl.Add(policyIdParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssocTreeLoader() As TreeLoader
        Dim loader As New TreeLoader()
        loader.DataUrl = "Controls/PolicyAssocLoader.ashx"
        __BuildControlAssocLoaderBaseParams(loader.BaseParams)
        Return loader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssocTreeLoaders(ByVal __ctrl As TreeLoaderCollection)
        Dim loader As TreeLoader = __BuildControlAssocTreeLoader()
        __ctrl.Add(loader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssocToolbar() As Toolbar
        Dim bottomToolbar As New Toolbar()
        bottomToolbar.ApplyStyleSheetSkin(Me.Page)
        Return bottomToolbar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssocBottomBar(ByVal __ctrl As ToolbarCollection)
        Dim bottomToolbar As Toolbar = __BuildControlAssocToolbar()
        __ctrl.Add(bottomToolbar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlassocTreePanel() As TreePanel
        Dim treePanelControl As New TreePanel()
        assocTreePanel = treePanelControl
        treePanelControl.ApplyStyleSheetSkin(Me.Page)
        treePanelControl.ID = "assocTreePanel"
        treePanelControl.AutoScroll = True
        treePanelControl.Border = False
        treePanelControl.RootVisible = False
        treePanelControl.UseArrows = True
        __BuildControlAssocTreePlugins(treePanelControl.Plugins)
        __BuildControlAssocTreeLoaders(treePanelControl.Loader)
        __BuildControlAssocBottomBar(treePanelControl.BottomBar)
        Return treePanelControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssociationsTabLayoutItems(ByVal __ctrl As ItemsCollection(Of Component))
        Dim treePanelControl As TreePanel = __BuildControlassocTreePanel()
        __ctrl.Add(treePanelControl)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlAssociationsTabLayout() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControlAssociationsTabLayoutItems(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlAssociationsTabBody(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControlAssociationsTabLayout()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlassociationsTab() As Tab
        Dim tabControl As New Tab()
        associationsTab = tabControl
        tabControl.ApplyStyleSheetSkin(Me.Page)
        tabControl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlAssociationsTabBody))
        tabControl.ID = "associationsTab"
        tabControl.Title = "Endpoints"
        Return tabControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksGridSelectionModel() As RowSelectionModel
        Dim selectionModel As New RowSelectionModel()
        selectionModel.ApplyStyleSheetSkin(Me.Page)
        selectionModel.SingleSelect = True
        Return selectionModel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksGridSelectionModels(ByVal __ctrl As SelectionModelCollection)
        Dim selectionModel As RowSelectionModel = __BuildControlTasksGridSelectionModel()
        __ctrl.Add(selectionModel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksNameColumn() As Column
        Dim nameColumn As New Column()
        nameColumn.DataIndex = "Name"
        nameColumn.Header = "Name"
        nameColumn.Sortable = True
        nameColumn.Width = New System.Web.UI.WebControls.Unit(230.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return nameColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksScheduleColumn() As Column
        Dim scheduleColumn As New Column()
        scheduleColumn.ColumnID = "Schedule"
        scheduleColumn.DataIndex = "Schedule"
        scheduleColumn.Header = "Schedule"
        scheduleColumn.Sortable = False
        scheduleColumn.Width = New System.Web.UI.WebControls.Unit(230.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return scheduleColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksBoundariesColumn() As Column
        Dim boundariesColumn As New Column()
        boundariesColumn.DataIndex = "Boundaries"
        boundariesColumn.Header = "Boundaries"
        boundariesColumn.Sortable = False
        boundariesColumn.Width = New System.Web.UI.WebControls.Unit(230.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return boundariesColumn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksGridColumns(ByVal __ctrl As ColumnCollection)
        Dim nameColumn As Column = __BuildControlTasksNameColumn()
        __ctrl.Add(nameColumn)
        Dim scheduleColumn As Column = __BuildControlTasksScheduleColumn()
        __ctrl.Add(scheduleColumn)
        Dim boundariesColumn As Column = __BuildControlTasksBoundariesColumn()
        __ctrl.Add(boundariesColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksGridColumnModel(ByVal __ctrl As ColumnModel)
        __BuildControlTasksGridColumns(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksGridLoadMask(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksToolbar() As Toolbar
        Dim bottomToolbar As New Toolbar()
        bottomToolbar.ApplyStyleSheetSkin(Me.Page)
        Return bottomToolbar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksGridBottomBar(ByVal __ctrl As ToolbarCollection)
        Dim bottomToolbar As Toolbar = __BuildControlTasksToolbar()
        __ctrl.Add(bottomToolbar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltasksGrid() As GridPanel
        Dim grid As New GridPanel()
        tasksGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "tasksGrid"
        grid.StoreID = "tasksStore"
        grid.AutoWidth = True
        grid.AutoExpandColumn = "Schedule"
        __BuildControlTasksGridSelectionModels(grid.SelectionModel)
        __BuildControlTasksGridColumnModel(grid.ColumnModel)
        __BuildControlTasksGridLoadMask(grid.LoadMask)
        __BuildControlTasksGridBottomBar(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksTabLayoutItems(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControltasksGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlTasksTabLayout() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControlTasksTabLayoutItems(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTasksTabBody(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControlTasksTabLayout()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltasksTab() As Tab
        Dim tabControl As New Tab()
        tasksTab = tabControl
        tabControl.ApplyStyleSheetSkin(Me.Page)
        tabControl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlTasksTabBody))
        tabControl.ID = "tasksTab"
        tabControl.Title = "Scheduled Tasks"
        Return tabControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTabPanelTabs(ByVal __ctrl As ItemsCollection(Of Tab))
        Dim settingsTabControl As Tab = __BuildControlsettingsTab()
        __ctrl.Add(settingsTabControl)
        Dim associationsTabControl As Tab = __BuildControlassociationsTab()
        __ctrl.Add(associationsTabControl)
        Dim tasksTabControl As Tab = __BuildControltasksTab()
        __ctrl.Add(tasksTabControl)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControltabPanel() As TabPanel
        Dim panelControl As New TabPanel()
        tabPanel = panelControl
        panelControl.ApplyStyleSheetSkin(Me.Page)
        panelControl.ID = "tabPanel"
        panelControl.Border = False
        __BuildControlTabPanelTabs(panelControl.Tabs)
        Return panelControl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlRootLayoutItems(ByVal __ctrl As ItemsCollection(Of Component))
        Dim panelControl As TabPanel = __BuildControltabPanel()
        __ctrl.Add(panelControl)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRootLayout() As FitLayout
        Dim layout As New FitLayout()
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControlRootLayoutItems(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As controls_policymanagementcontent_ascx)
        Dim settingsStoreControl As Store = __BuildControlsettingsStore()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(settingsStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim tasksStoreControl As Store = __BuildControltasksStore()
        parser.AddParsedSubObject(tasksStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim rootLayout As FitLayout = __BuildControlRootLayout()
        parser.AddParsedSubObject(rootLayout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
