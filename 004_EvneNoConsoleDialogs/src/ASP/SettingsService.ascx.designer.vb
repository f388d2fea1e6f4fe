Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class controls_settingsservice_ascx
        Inherits Global.EvneNo.Console.Controls.SettingsService

        Private Shared initialized As Boolean

        <DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/SettingsService.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
            End Get
        End Property

        Protected ReadOnly Property ApplicationInstance() As global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTimestampField() As RecordField
            Dim field As New RecordField()
            field.Name = "Timestamp"
            field.Type = RecordFieldType.Date
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTypeField() As RecordField
            Dim field As New RecordField()
            field.Name = "Type"
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsInfoField() As RecordField
            Dim field As New RecordField()
            field.Name = "Info"
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsFields(ByVal fields As RecordFieldCollection)
            Dim timestampField As RecordField = BuildJobsTimestampField()
            fields.Add(timestampField)
            Dim typeField As RecordField = BuildJobsTypeField()
            fields.Add(typeField)
            Dim infoField As RecordField = BuildJobsInfoField()
            fields.Add(infoField)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsReader() As JsonReader
            Dim reader As New JsonReader()
            reader.ReaderID = "Id"
            BuildJobsFields(reader.Fields)
            Return reader
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsReaders(ByVal readers As ReaderCollection)
            Dim reader As JsonReader = BuildJobsReader()
            readers.Add(reader)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsSortInfo() As SortInfo
            Dim jobsSort As New SortInfo()
            jobsSort.Field = "Timestamp"
            jobsSort.Direction = SortDirection.ASC
            Return jobsSort
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlstoreJobs() As Store
            Dim jobsStore As New Store()
            storeJobs = jobsStore
            jobsStore.ApplyStyleSheetSkin(Me.Page)
            jobsStore.ID = "storeJobs"
            jobsStore.AutoLoad = False
            jobsStore.UseIdConfirmation = True
            jobsStore.RefreshAfterSaving = RefreshAfterSavingMode.Records
            jobsStore.ShowWarningOnFailure = False
            BuildJobsReaders(jobsStore.Reader)
            Dim jobsSort As SortInfo = BuildJobsSortInfo()
            jobsStore.SortInfo = jobsSort
            RemoveHandler jobsStore.BeforeStoreChanged, AddressOf MyBase.JobsStoreOnBeforeChanged
            AddHandler jobsStore.BeforeStoreChanged, AddressOf MyBase.JobsStoreOnBeforeChanged
            RemoveHandler jobsStore.RefreshData, AddressOf MyBase.JobsStoreOnRefreshData
            AddHandler jobsStore.RefreshData, AddressOf MyBase.JobsStoreOnRefreshData
            Return jobsStore
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesTypeField() As RecordField
            Dim field As New RecordField()
            field.Name = "Type"
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesInfoField() As RecordField
            Dim field As New RecordField()
            field.Name = "Info"
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesScheduleField() As RecordField
            Dim field As New RecordField()
            field.Name = "Schedule"
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesLastRunField() As RecordField
            Dim field As New RecordField()
            field.Name = "LastRun"
            field.Type = RecordFieldType.Date
            Return field
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesFields(ByVal fields As RecordFieldCollection)
            Dim typeField As RecordField = BuildSchedulesTypeField()
            fields.Add(typeField)
            Dim infoField As RecordField = BuildSchedulesInfoField()
            fields.Add(infoField)
            Dim scheduleField As RecordField = BuildSchedulesScheduleField()
            fields.Add(scheduleField)
            Dim lastRunField As RecordField = BuildSchedulesLastRunField()
            fields.Add(lastRunField)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesReader() As JsonReader
            Dim reader As New JsonReader()
            reader.ReaderID = "Id"
            BuildSchedulesFields(reader.Fields)
            Return reader
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesReaders(ByVal readers As ReaderCollection)
            Dim reader As JsonReader = BuildSchedulesReader()
            readers.Add(reader)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesSortInfo() As SortInfo
            Dim schedulesSort As New SortInfo()
            schedulesSort.Field = "Type"
            schedulesSort.Direction = SortDirection.ASC
            Return schedulesSort
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlstoreSchedules() As Store
            Dim schedulesStore As New Store()
            storeSchedules = schedulesStore
            schedulesStore.ApplyStyleSheetSkin(Me.Page)
            schedulesStore.ID = "storeSchedules"
            schedulesStore.AutoLoad = False
            schedulesStore.UseIdConfirmation = True
            schedulesStore.RefreshAfterSaving = RefreshAfterSavingMode.Records
            schedulesStore.ShowWarningOnFailure = False
            BuildSchedulesReaders(schedulesStore.Reader)
            Dim schedulesSort As SortInfo = BuildSchedulesSortInfo()
            schedulesStore.SortInfo = schedulesSort
            RemoveHandler schedulesStore.BeforeStoreChanged, AddressOf MyBase.SchedulesStoreOnBeforeChanged
            AddHandler schedulesStore.BeforeStoreChanged, AddressOf MyBase.SchedulesStoreOnBeforeChanged
            RemoveHandler schedulesStore.RefreshData, AddressOf MyBase.SchedulesStoreOnRefreshData
            AddHandler schedulesStore.RefreshData, AddressOf MyBase.SchedulesStoreOnRefreshData
            Return schedulesStore
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTimestampRenderer() As Renderer
            Dim dateRenderer As New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTimestampColumn() As Column
            Dim timestampColumn As New Column()
            timestampColumn.DataIndex = "Timestamp"
            timestampColumn.Header = "Timestamp"
            timestampColumn.Sortable = True
            timestampColumn.Width = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
            Dim dateRenderer As Renderer = BuildJobsTimestampRenderer()
            timestampColumn.Renderer = dateRenderer
            Return timestampColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTypeColumn() As Column
            Dim typeColumn As New Column()
            typeColumn.DataIndex = "Type"
            typeColumn.Header = "Job Type"
            typeColumn.Sortable = True
            typeColumn.Width = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return typeColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildJobsInfoColumn() As Column
            Dim infoColumn As New Column()
            infoColumn.ColumnID = "Info"
            infoColumn.DataIndex = "Info"
            infoColumn.Header = "Information"
            infoColumn.Sortable = False
            Return infoColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsColumns(ByVal columns As ColumnCollection)
            Dim timestampColumn As Column = BuildJobsTimestampColumn()
            columns.Add(timestampColumn)
            Dim typeColumn As Column = BuildJobsTypeColumn()
            columns.Add(typeColumn)
            Dim infoColumn As Column = BuildJobsInfoColumn()
            columns.Add(infoColumn)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsColumnModel(ByVal model As ColumnModel)
            BuildJobsColumns(model.Columns)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsPlugin() As GenericPlugin
            Dim toolTipPlugin As New GenericPlugin()
            toolTipPlugin.ApplyStyleSheetSkin(Me.Page)
            toolTipPlugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
            Return toolTipPlugin
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsPlugins(ByVal plugins As PluginsCollection(Of Plugin))
            Dim toolTipPlugin As GenericPlugin = BuildJobsPlugin()
            plugins.Add(toolTipPlugin)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsSelectionModel() As RowSelectionModel
            Dim rowSelection As New RowSelectionModel()
            rowSelection.ApplyStyleSheetSkin(Me.Page)
            Return rowSelection
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsSelectionModels(ByVal models As SelectionModelCollection)
            Dim rowSelection As RowSelectionModel = BuildJobsSelectionModel()
            models.Add(rowSelection)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsLoadMask(ByVal mask As LoadMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsSaveMask(ByVal mask As SaveMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsToolbar() As Toolbar
            Dim bottomToolbar As New Toolbar()
            bottomToolbar.ApplyStyleSheetSkin(Me.Page)
            Return bottomToolbar
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsBottomBar(ByVal bars As ToolbarCollection)
            Dim bottomToolbar As Toolbar = BuildJobsToolbar()
            bars.Add(bottomToolbar)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlgridJobs() As GridPanel
            Dim grid As New GridPanel()
            gridJobs = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "gridJobs"
            grid.StoreID = "storeJobs"
            grid.StripeRows = True
            grid.AutoExpandColumn = "Info"
            grid.Border = False
            BuildJobsColumnModel(grid.ColumnModel)
            BuildJobsPlugins(grid.Plugins)
            BuildJobsSelectionModels(grid.SelectionModel)
            BuildJobsLoadMask(grid.LoadMask)
            BuildJobsSaveMask(grid.SaveMask)
            BuildJobsBottomBar(grid.BottomBar)
            Return grid
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsLayoutItems(ByVal items As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControlgridJobs()
            items.Add(grid)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsLayout() As FitLayout
            Dim jobsLayout As New FitLayout()
            jobsLayout.TemplateControl = Me
            jobsLayout.ApplyStyleSheetSkin(Me.Page)
            BuildJobsLayoutItems(jobsLayout.Items)
            Return jobsLayout
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildJobsTabBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim jobsLayout As FitLayout = BuildJobsLayout()
            parser.AddParsedSubObject(jobsLayout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildJobsTab() As Tab
            Dim jobsTab As New Tab()
            jobsTab.ApplyStyleSheetSkin(Me.Page)
            jobsTab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildJobsTabBody))
            jobsTab.Title = "Queued Jobs"
            Return jobsTab
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesTypeColumn() As Column
            Dim typeColumn As New Column()
            typeColumn.DataIndex = "Type"
            typeColumn.Header = "Job Type"
            typeColumn.Sortable = True
            typeColumn.Width = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return typeColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesInfoColumn() As Column
            Dim infoColumn As New Column()
            infoColumn.DataIndex = "Info"
            infoColumn.Header = "Information"
            infoColumn.Sortable = False
            infoColumn.Width = New System.Web.UI.WebControls.Unit(150.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return infoColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesScheduleColumn() As Column
            Dim scheduleColumn As New Column()
            scheduleColumn.ColumnID = "Schedule"
            scheduleColumn.DataIndex = "Schedule"
            scheduleColumn.Header = "Schedule"
            scheduleColumn.Sortable = False
            Return scheduleColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesLastRunRenderer() As Renderer
            Dim dateRenderer As New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesLastRunColumn() As Column
            Dim lastRunColumn As New Column()
            lastRunColumn.DataIndex = "LastRun"
            lastRunColumn.Header = "Last Run"
            lastRunColumn.Sortable = True
            lastRunColumn.Width = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
            Dim dateRenderer As Renderer = BuildSchedulesLastRunRenderer()
            lastRunColumn.Renderer = dateRenderer
            Return lastRunColumn
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesColumns(ByVal columns As ColumnCollection)
            Dim typeColumn As Column = BuildSchedulesTypeColumn()
            columns.Add(typeColumn)
            Dim infoColumn As Column = BuildSchedulesInfoColumn()
            columns.Add(infoColumn)
            Dim scheduleColumn As Column = BuildSchedulesScheduleColumn()
            columns.Add(scheduleColumn)
            Dim lastRunColumn As Column = BuildSchedulesLastRunColumn()
            columns.Add(lastRunColumn)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesColumnModel(ByVal model As ColumnModel)
            BuildSchedulesColumns(model.Columns)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesPlugin() As GenericPlugin
            Dim toolTipPlugin As New GenericPlugin()
            toolTipPlugin.ApplyStyleSheetSkin(Me.Page)
            toolTipPlugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
            Return toolTipPlugin
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesPlugins(ByVal plugins As PluginsCollection(Of Plugin))
            Dim toolTipPlugin As GenericPlugin = BuildSchedulesPlugin()
            plugins.Add(toolTipPlugin)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesSelectionModel() As RowSelectionModel
            Dim rowSelection As New RowSelectionModel()
            rowSelection.ApplyStyleSheetSkin(Me.Page)
            Return rowSelection
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesSelectionModels(ByVal models As SelectionModelCollection)
            Dim rowSelection As RowSelectionModel = BuildSchedulesSelectionModel()
            models.Add(rowSelection)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesLoadMask(ByVal mask As LoadMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesSaveMask(ByVal mask As SaveMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesToolbar() As Toolbar
            Dim bottomToolbar As New Toolbar()
            bottomToolbar.ApplyStyleSheetSkin(Me.Page)
            Return bottomToolbar
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesBottomBar(ByVal bars As ToolbarCollection)
            Dim bottomToolbar As Toolbar = BuildSchedulesToolbar()
            bars.Add(bottomToolbar)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlgridSchedules() As GridPanel
            Dim grid As New GridPanel()
            gridSchedules = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "gridSchedules"
            grid.StoreID = "storeSchedules"
            grid.StripeRows = True
            grid.AutoExpandColumn = "Schedule"
            grid.Border = False
            BuildSchedulesColumnModel(grid.ColumnModel)
            BuildSchedulesPlugins(grid.Plugins)
            BuildSchedulesSelectionModels(grid.SelectionModel)
            BuildSchedulesLoadMask(grid.LoadMask)
            BuildSchedulesSaveMask(grid.SaveMask)
            BuildSchedulesBottomBar(grid.BottomBar)
            Return grid
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesLayoutItems(ByVal items As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControlgridSchedules()
            items.Add(grid)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesLayout() As FitLayout
            Dim schedulesLayout As New FitLayout()
            schedulesLayout.TemplateControl = Me
            schedulesLayout.ApplyStyleSheetSkin(Me.Page)
            BuildSchedulesLayoutItems(schedulesLayout.Items)
            Return schedulesLayout
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildSchedulesTabBody(ByVal container As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim schedulesLayout As FitLayout = BuildSchedulesLayout()
            parser.AddParsedSubObject(schedulesLayout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildSchedulesTab() As Tab
            Dim schedulesTab As New Tab()
            schedulesTab.ApplyStyleSheetSkin(Me.Page)
            schedulesTab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildSchedulesTabBody))
            schedulesTab.Title = "Schedules"
            Return schedulesTab
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildTabs(ByVal tabList As ItemsCollection(Of Tab))
            Dim jobsTab As Tab = BuildJobsTab()
            tabList.Add(jobsTab)
            Dim schedulesTab As Tab = BuildSchedulesTab()
            tabList.Add(schedulesTab)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildTabPanel() As TabPanel
            Dim tabHost As New TabPanel()
            tabHost.ApplyStyleSheetSkin(Me.Page)
            tabHost.DeferredRender = False
            BuildTabs(tabHost.Tabs)
            Return tabHost
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildLayoutItems(ByVal items As ItemsCollection(Of Component))
            Dim tabHost As TabPanel = BuildTabPanel()
            items.Add(tabHost)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildLayout() As FitLayout
            Dim mainLayout As New FitLayout()
            mainLayout.ApplyStyleSheetSkin(Me.Page)
            BuildLayoutItems(mainLayout.Items)
            Return mainLayout
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal container As controls_settingsservice_ascx)
            Dim jobsStore As Store = __BuildControlstoreJobs()
            Dim parser As System.Web.UI.IParserAccessor = container
            parser.AddParsedSubObject(jobsStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim schedulesStore As Store = __BuildControlstoreSchedules()
            parser.AddParsedSubObject(schedulesStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim mainLayout As FitLayout = BuildLayout()
            parser.AddParsedSubObject(mainLayout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
