Imports EvneNo.Console.Dialogs
Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_settingsmappings_ascx
        Inherits Global.EvneNo.Console.Controls.SettingsMappings

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/SettingsMappings.ascx"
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

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocationRecordField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Location"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointNameRecordField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "EndpointName"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointRecordField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Endpoint"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildRemapRecordField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Remap"
            field.Type = Coolite.Ext.Web.RecordFieldType.Boolean
            field.DefaultValue = "false"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsReaderFields(ByVal fields As Coolite.Ext.Web.RecordFieldCollection)
            Dim locationField As Coolite.Ext.Web.RecordField = BuildLocationRecordField()
            fields.Add(locationField)
            Dim endpointNameField As Coolite.Ext.Web.RecordField = BuildEndpointNameRecordField()
            fields.Add(endpointNameField)
            Dim endpointField As Coolite.Ext.Web.RecordField = BuildEndpointRecordField()
            fields.Add(endpointField)
            Dim remapField As Coolite.Ext.Web.RecordField = BuildRemapRecordField()
            fields.Add(remapField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsReader() As Coolite.Ext.Web.JsonReader
            Dim reader As New Coolite.Ext.Web.JsonReader()
            reader.ReaderID = "Id"
            BuildEndpointsReaderFields(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsReaders(ByVal readers As Coolite.Ext.Web.ReaderCollection)
            Dim reader As Coolite.Ext.Web.JsonReader = BuildEndpointsReader()
            readers.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildSortParameter() As Coolite.Ext.Web.Parameter
            Dim param As New Coolite.Ext.Web.Parameter()
            param.Name = "sort"
            param.Value = ""
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildDirParameter() As Coolite.Ext.Web.Parameter
            Dim param As New Coolite.Ext.Web.Parameter()
            param.Name = "dir"
            param.Value = ""
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsBaseParams(ByVal parameters As Coolite.Ext.Web.ParameterCollection)
            Dim sortParam As Coolite.Ext.Web.Parameter = BuildSortParameter()
            parameters.Add(sortParam)
            Dim dirParam As Coolite.Ext.Web.Parameter = BuildDirParameter()
            parameters.Add(dirParam)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsSortInfo() As Coolite.Ext.Web.SortInfo
            Dim info As New Coolite.Ext.Web.SortInfo()
            info.Field = "Location"
            info.Direction = Coolite.Ext.Web.SortDirection.ASC
            Return info
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsMapStore() As Coolite.Ext.Web.Store
            Dim store As New Coolite.Ext.Web.Store()
            endpointsMapStore = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "endpointsMapStore"
            store.AutoLoad = False
            store.RemoteSort = True
            store.UseIdConfirmation = True
            store.RefreshAfterSaving = Coolite.Ext.Web.RefreshAfterSavingMode.None
            store.ShowWarningOnFailure = False
            BuildEndpointsReaders(store.Reader)
            BuildEndpointsBaseParams(store.BaseParams)
            Dim info As Coolite.Ext.Web.SortInfo = BuildEndpointsSortInfo()
            store.SortInfo = info
            RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.EndpointsStoreOnBeforeChanged
            AddHandler store.BeforeStoreChanged, AddressOf MyBase.EndpointsStoreOnBeforeChanged
            RemoveHandler store.RefreshData, AddressOf MyBase.EndpointsStoreOnRefreshData
            AddHandler store.RefreshData, AddressOf MyBase.EndpointsStoreOnRefreshData
            Return store
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToProxy() As Coolite.Ext.Web.DataSourceProxy
            Dim proxy As New Coolite.Ext.Web.DataSourceProxy()
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToProxies(ByVal proxies As Coolite.Ext.Web.ProxyCollection)
            Dim proxy As Coolite.Ext.Web.DataSourceProxy = BuildLocMapToProxy()
            proxies.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToIdField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Id"
            field.Type = Coolite.Ext.Web.RecordFieldType.Int
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToNameField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToReaderFields(ByVal fields As Coolite.Ext.Web.RecordFieldCollection)
            Dim idField As Coolite.Ext.Web.RecordField = BuildLocMapToIdField()
            fields.Add(idField)
            Dim nameField As Coolite.Ext.Web.RecordField = BuildLocMapToNameField()
            fields.Add(nameField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToReader() As Coolite.Ext.Web.JsonReader
            Dim reader As New Coolite.Ext.Web.JsonReader()
            reader.ReaderID = "Id"
            BuildLocMapToReaderFields(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToReaders(ByVal readers As Coolite.Ext.Web.ReaderCollection)
            Dim reader As Coolite.Ext.Web.JsonReader = BuildLocMapToReader()
            readers.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToSortInfo() As Coolite.Ext.Web.SortInfo
            Dim info As New Coolite.Ext.Web.SortInfo()
            info.Field = "Name"
            info.Direction = Coolite.Ext.Web.SortDirection.ASC
            Return info
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllocMapToStore() As Coolite.Ext.Web.Store
            Dim store As New Coolite.Ext.Web.Store()
            locMapToStore = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "locMapToStore"
            store.AutoLoad = False
            store.RemoteSort = False
            store.ShowWarningOnFailure = False
            BuildLocMapToProxies(store.Proxy)
            BuildLocMapToReaders(store.Reader)
            Dim info As Coolite.Ext.Web.SortInfo = BuildLocMapToSortInfo()
            store.SortInfo = info
            RemoveHandler store.RefreshData, AddressOf MyBase.LocMapToStoreOnRefreshData
            AddHandler store.RefreshData, AddressOf MyBase.LocMapToStoreOnRefreshData
            Return store
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapIdField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Id"
            field.Type = Coolite.Ext.Web.RecordFieldType.Int
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapNameField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapActiveField() As Coolite.Ext.Web.RecordField
            Dim field As New Coolite.Ext.Web.RecordField()
            field.Name = "Active"
            field.Type = Coolite.Ext.Web.RecordFieldType.Boolean
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapReaderFields(ByVal fields As Coolite.Ext.Web.RecordFieldCollection)
            Dim idField As Coolite.Ext.Web.RecordField = BuildLocMapIdField()
            fields.Add(idField)
            Dim nameField As Coolite.Ext.Web.RecordField = BuildLocMapNameField()
            fields.Add(nameField)
            Dim activeField As Coolite.Ext.Web.RecordField = BuildLocMapActiveField()
            fields.Add(activeField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapReader() As Coolite.Ext.Web.JsonReader
            Dim reader As New Coolite.Ext.Web.JsonReader()
            reader.ReaderID = "Id"
            BuildLocMapReaderFields(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapReaders(ByVal readers As Coolite.Ext.Web.ReaderCollection)
            Dim reader As Coolite.Ext.Web.JsonReader = BuildLocMapReader()
            readers.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapSortInfo() As Coolite.Ext.Web.SortInfo
            Dim info As New Coolite.Ext.Web.SortInfo()
            info.Field = "Name"
            info.Direction = Coolite.Ext.Web.SortDirection.ASC
            Return info
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllocMapStore() As Coolite.Ext.Web.Store
            Dim store As New Coolite.Ext.Web.Store()
            locMapStore = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "locMapStore"
            store.AutoLoad = False
            store.RemoteSort = False
            store.RefreshAfterSaving = Coolite.Ext.Web.RefreshAfterSavingMode.None
            store.UseIdConfirmation = True
            store.ShowWarningOnFailure = False
            BuildLocMapReaders(store.Reader)
            Dim info As Coolite.Ext.Web.SortInfo = BuildLocMapSortInfo()
            store.SortInfo = info
            RemoveHandler store.RefreshData, AddressOf MyBase.LocMapStoreOnRefreshData
            AddHandler store.RefreshData, AddressOf MyBase.LocMapStoreOnRefreshData
            RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.LocMapStoreOnBeforeChanged
            AddHandler store.BeforeStoreChanged, AddressOf MyBase.LocMapStoreOnBeforeChanged
            Return store
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocationEditor() As Coolite.Ext.Web.TextField
            Dim editor As New Coolite.Ext.Web.TextField()
            editor.ApplyStyleSheetSkin(Me.Page)
            Return editor
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocationEditors(ByVal editors As Coolite.Ext.Web.EditorCollection)
            Dim editor As Coolite.Ext.Web.TextField = BuildLocationEditor()
            editors.Add(editor)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocationColumn() As Coolite.Ext.Web.Column
            Dim column As New Coolite.Ext.Web.Column()
            column.ColumnID = "Location"
            column.DataIndex = "Location"
            column.Header = "Location"
            column.Sortable = True
            BuildLocationEditors(column.Editor)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointNameEditor() As Coolite.Ext.Web.TextField
            Dim editor As New Coolite.Ext.Web.TextField()
            editor.ApplyStyleSheetSkin(Me.Page)
            Return editor
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointNameEditors(ByVal editors As Coolite.Ext.Web.EditorCollection)
            Dim editor As Coolite.Ext.Web.TextField = BuildEndpointNameEditor()
            editors.Add(editor)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointNameColumn() As Coolite.Ext.Web.Column
            Dim column As New Coolite.Ext.Web.Column()
            column.DataIndex = "EndpointName"
            column.Header = "Endpoint Name"
            column.Sortable = True
            BuildEndpointNameEditors(column.Editor)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointEditor() As Coolite.Ext.Web.TextField
            Dim editor As New Coolite.Ext.Web.TextField()
            editor.ApplyStyleSheetSkin(Me.Page)
            Return editor
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointEditors(ByVal editors As Coolite.Ext.Web.EditorCollection)
            Dim editor As Coolite.Ext.Web.TextField = BuildEndpointEditor()
            editors.Add(editor)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointColumn() As Coolite.Ext.Web.Column
            Dim column As New Coolite.Ext.Web.Column()
            column.DataIndex = "Endpoint"
            column.Header = "Endpoint"
            column.Sortable = False
            BuildEndpointEditors(column.Editor)
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildRemapColumn() As Coolite.Ext.Web.CheckColumn
            Dim column As New Coolite.Ext.Web.CheckColumn()
            column.DataIndex = "Remap"
            column.Header = "Remap"
            column.Sortable = True
            column.Editable = True
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsColumns(ByVal columns As Coolite.Ext.Web.ColumnCollection)
            Dim locationColumn As Coolite.Ext.Web.Column = BuildLocationColumn()
            columns.Add(locationColumn)
            Dim endpointNameColumn As Coolite.Ext.Web.Column = BuildEndpointNameColumn()
            columns.Add(endpointNameColumn)
            Dim endpointColumn As Coolite.Ext.Web.Column = BuildEndpointColumn()
            columns.Add(endpointColumn)
            Dim remapColumn As Coolite.Ext.Web.CheckColumn = BuildRemapColumn()
            columns.Add(remapColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsColumnModel(ByVal columnModel As Coolite.Ext.Web.ColumnModel)
            BuildEndpointsColumns(columnModel.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildToolTipPlugin() As Coolite.Ext.Web.GenericPlugin
            Dim plugin As New Coolite.Ext.Web.GenericPlugin()
            plugin.ApplyStyleSheetSkin(Me.Page)
            plugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
            Return plugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsPlugins(ByVal plugins As Coolite.Ext.Web.PluginsCollection(Of Coolite.Ext.Web.Plugin))
            Dim plugin As Coolite.Ext.Web.GenericPlugin = BuildToolTipPlugin()
            plugins.Add(plugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsSelectionModel() As Coolite.Ext.Web.RowSelectionModel
            Dim selectionModel As New Coolite.Ext.Web.RowSelectionModel()
            selectionModel.ApplyStyleSheetSkin(Me.Page)
            Return selectionModel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsSelectionModels(ByVal selectionModels As Coolite.Ext.Web.SelectionModelCollection)
            Dim selectionModel As Coolite.Ext.Web.RowSelectionModel = BuildEndpointsSelectionModel()
            selectionModels.Add(selectionModel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsLoadMask(ByVal mask As Coolite.Ext.Web.LoadMask)
            mask.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsSaveMask(ByVal mask As Coolite.Ext.Web.SaveMask)
            mask.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsToolbar() As Coolite.Ext.Web.Toolbar
            Dim toolbar As New Coolite.Ext.Web.Toolbar()
            toolbar.ApplyStyleSheetSkin(Me.Page)
            Return toolbar
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsBottomBar(ByVal toolbars As Coolite.Ext.Web.ToolbarCollection)
            Dim toolbar As Coolite.Ext.Web.Toolbar = BuildEndpointsToolbar()
            toolbars.Add(toolbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsGrid() As Coolite.Ext.Web.GridPanel
            Dim grid As New Coolite.Ext.Web.GridPanel()
            endpointsGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "endpointsGrid"
            grid.StoreID = "endpointsMapStore"
            grid.StripeRows = True
            grid.AutoExpandColumn = "Location"
            grid.Border = False
            grid.ClicksToEdit = 1
            BuildEndpointsColumnModel(grid.ColumnModel)
            BuildEndpointsPlugins(grid.Plugins)
            BuildEndpointsSelectionModels(grid.SelectionModel)
            BuildEndpointsLoadMask(grid.LoadMask)
            BuildEndpointsSaveMask(grid.SaveMask)
            BuildEndpointsBottomBar(grid.BottomBar)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsLayoutItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim grid As Coolite.Ext.Web.GridPanel = __BuildControlendpointsGrid()
            items.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsLayout() As Coolite.Ext.Web.FitLayout
            Dim layout As New Coolite.Ext.Web.FitLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildEndpointsLayoutItems(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEndpointsTabBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim layout As Coolite.Ext.Web.FitLayout = BuildEndpointsLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEndpointsTab() As Coolite.Ext.Web.Tab
            Dim tab As New Coolite.Ext.Web.Tab()
            tab.ApplyStyleSheetSkin(Me.Page)
            tab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildEndpointsTabBody))
            tab.Title = "Endpoints"
            Return tab
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildMappedLocationColumn() As Coolite.Ext.Web.Column
            Dim column As New Coolite.Ext.Web.Column()
            column.ColumnID = "Name"
            column.DataIndex = "Name"
            column.Header = "Mapped Location"
            column.Sortable = True
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToColumns(ByVal columns As Coolite.Ext.Web.ColumnCollection)
            Dim column As Coolite.Ext.Web.Column = BuildMappedLocationColumn()
            columns.Add(column)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToColumnModel(ByVal columnModel As Coolite.Ext.Web.ColumnModel)
            BuildLocMapToColumns(columnModel.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToSelectionModel() As Coolite.Ext.Web.RowSelectionModel
            Dim selectionModel As New Coolite.Ext.Web.RowSelectionModel()
            selectionModel.ApplyStyleSheetSkin(Me.Page)
            selectionModel.SingleSelect = True
            Return selectionModel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToSelectionModels(ByVal selectionModels As Coolite.Ext.Web.SelectionModelCollection)
            Dim selectionModel As Coolite.Ext.Web.RowSelectionModel = BuildLocMapToSelectionModel()
            selectionModels.Add(selectionModel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToLoadMask(ByVal mask As Coolite.Ext.Web.LoadMask)
            mask.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllocMapToGrid() As Coolite.Ext.Web.GridPanel
            Dim grid As New Coolite.Ext.Web.GridPanel()
            locMapToGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "locMapToGrid"
            grid.StoreID = "locMapToStore"
            grid.StripeRows = True
            grid.AutoExpandColumn = "Name"
            grid.Border = False
            grid.ClicksToEdit = 1
            BuildLocMapToColumnModel(grid.ColumnModel)
            BuildLocMapToSelectionModels(grid.SelectionModel)
            BuildLocMapToLoadMask(grid.LoadMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapToLayoutItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim grid As Coolite.Ext.Web.GridPanel = __BuildControllocMapToGrid()
            items.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapToLayout() As Coolite.Ext.Web.FitLayout
            Dim layout As New Coolite.Ext.Web.FitLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildLocMapToLayoutItems(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildCenterPanelBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim layout As Coolite.Ext.Web.FitLayout = BuildLocMapToLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildCenterPanel() As Coolite.Ext.Web.Panel
            Dim panel As New Coolite.Ext.Web.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildCenterPanelBody))
            panel.Border = False
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildCenterItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = BuildCenterPanel()
            items.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildCenterRegion(ByVal region As Coolite.Ext.Web.BorderLayoutRegion)
            BuildCenterItems(region.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildActiveColumn() As Coolite.Ext.Web.CheckColumn
            Dim column As New Coolite.Ext.Web.CheckColumn()
            column.Editable = True
            column.DataIndex = "Active"
            column.Width = New System.Web.UI.WebControls.Unit(20.0, System.Web.UI.WebControls.UnitType.Pixel)
            column.Sortable = False
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildOriginalLocationColumn() As Coolite.Ext.Web.Column
            Dim column As New Coolite.Ext.Web.Column()
            column.ColumnID = "Name"
            column.DataIndex = "Name"
            column.Header = "Original Location"
            column.Sortable = True
            Return column
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapColumns(ByVal columns As Coolite.Ext.Web.ColumnCollection)
            Dim activeColumn As Coolite.Ext.Web.CheckColumn = BuildActiveColumn()
            columns.Add(activeColumn)
            Dim nameColumn As Coolite.Ext.Web.Column = BuildOriginalLocationColumn()
            columns.Add(nameColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapColumnModel(ByVal columnModel As Coolite.Ext.Web.ColumnModel)
            BuildLocMapColumns(columnModel.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapLoadMask(ByVal mask As Coolite.Ext.Web.LoadMask)
            mask.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapSaveMask(ByVal mask As Coolite.Ext.Web.SaveMask)
            mask.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllocMapGrid() As Coolite.Ext.Web.GridPanel
            Dim grid As New Coolite.Ext.Web.GridPanel()
            locMapGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "locMapGrid"
            grid.StoreID = "locMapStore"
            grid.StripeRows = True
            grid.AutoExpandColumn = "Name"
            grid.Border = False
            grid.ClicksToEdit = 1
            BuildLocMapColumnModel(grid.ColumnModel)
            BuildLocMapLoadMask(grid.LoadMask)
            BuildLocMapSaveMask(grid.SaveMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocMapLayoutItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim grid As Coolite.Ext.Web.GridPanel = __BuildControllocMapGrid()
            items.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocMapLayout() As Coolite.Ext.Web.FitLayout
            Dim layout As New Coolite.Ext.Web.FitLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildLocMapLayoutItems(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEastPanelBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim layout As Coolite.Ext.Web.FitLayout = BuildLocMapLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildEastPanel() As Coolite.Ext.Web.Panel
            Dim panel As New Coolite.Ext.Web.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildEastPanelBody))
            panel.Border = False
            panel.Width = New System.Web.UI.WebControls.Unit(250.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEastItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = BuildEastPanel()
            items.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildEastRegion(ByVal region As Coolite.Ext.Web.BorderLayoutRegion)
            region.MinWidth = New System.Web.UI.WebControls.Unit(200.0, System.Web.UI.WebControls.UnitType.Pixel)
            region.Split = True
            BuildEastItems(region.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocationTypesLayout() As Coolite.Ext.Web.BorderLayout
            Dim layout As New Coolite.Ext.Web.BorderLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildCenterRegion(layout.Center)
            BuildEastRegion(layout.East)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildLocationTypesTabBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim layout As Coolite.Ext.Web.BorderLayout = BuildLocationTypesLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildLocationTypesTab() As Coolite.Ext.Web.Tab
            Dim tab As New Coolite.Ext.Web.Tab()
            tab.ApplyStyleSheetSkin(Me.Page)
            tab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildLocationTypesTabBody))
            tab.Title = "Location Types"
            Return tab
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildTabs(ByVal tabs As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Tab))
            Dim endpointsTab As Coolite.Ext.Web.Tab = BuildEndpointsTab()
            tabs.Add(endpointsTab)
            Dim locationTypesTab As Coolite.Ext.Web.Tab = BuildLocationTypesTab()
            tabs.Add(locationTypesTab)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildTabPanel() As Coolite.Ext.Web.TabPanel
            Dim tabPanel As New Coolite.Ext.Web.TabPanel()
            tabPanel.ApplyStyleSheetSkin(Me.Page)
            tabPanel.DeferredRender = False
            BuildTabs(tabPanel.Tabs)
            Return tabPanel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub BuildRootLayoutItems(ByVal items As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim tabPanel As Coolite.Ext.Web.TabPanel = BuildTabPanel()
            items.Add(tabPanel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function BuildRootLayout() As Coolite.Ext.Web.FitLayout
            Dim layout As New Coolite.Ext.Web.FitLayout()
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildRootLayoutItems(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal ctrl As controls_settingsmappings_ascx)
            Dim endpointsStore As Coolite.Ext.Web.Store = __BuildControlendpointsMapStore()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(endpointsStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim mapToStore As Coolite.Ext.Web.Store = __BuildControllocMapToStore()
            parser.AddParsedSubObject(mapToStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim mapStore As Coolite.Ext.Web.Store = __BuildControllocMapStore()
            parser.AddParsedSubObject(mapStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim rootLayout As Coolite.Ext.Web.FitLayout = BuildRootLayout()
            parser.AddParsedSubObject(rootLayout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
