Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_settingsdata_ascx
    Inherits Global.EvneNo.Console.Controls.SettingsData

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Controls/SettingsData.ascx"
        If Not __initialized Then
            __initialized = True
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
    Private Function __BuildControlpurgeMatchData() As controls_filterpanel_ascx
        Dim filterPanel As New controls_filterpanel_ascx()
        purgeMatchData = filterPanel
        filterPanel.InitializeAsUserControl(Me.Page)
        filterPanel.ID = "purgeMatchData"
        Return filterPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpurgeLogData() As controls_filterpanel_ascx
        Dim filterPanel As New controls_filterpanel_ascx()
        purgeLogData = filterPanel
        filterPanel.InitializeAsUserControl(Me.Page)
        filterPanel.ID = "purgeLogData"
        Return filterPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As RecordField
        Dim field As New RecordField()
        field.Name = "Match"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As RecordField
        Dim field As New RecordField()
        field.Name = "MatchTypes"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As RecordField
        Dim field As New RecordField()
        field.Name = "Location"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As RecordField
        Dim field As New RecordField()
        field.Name = "LocationTypes"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As RecordField
        Dim field As New RecordField()
        field.Name = "LocationProcessed"
        field.Type = RecordFieldType.Boolean
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As RecordFieldCollection)
        Dim matchField As RecordField = __BuildControl__control6()
        __ctrl.Add(matchField)
        Dim matchTypesField As RecordField = __BuildControl__control7()
        __ctrl.Add(matchTypesField)
        Dim locationField As RecordField = __BuildControl__control8()
        __ctrl.Add(locationField)
        Dim locationTypesField As RecordField = __BuildControl__control9()
        __ctrl.Add(locationTypesField)
        Dim locationProcessedField As RecordField = __BuildControl__control10()
        __ctrl.Add(locationProcessedField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControl__control5(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control4()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmatchesExcludesStore() As Store
        Dim store As New Store()
        matchesExcludesStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "matchesExcludesStore"
        store.AutoLoad = False
        store.RefreshAfterSaving = RefreshAfterSavingMode.None
        store.ShowWarningOnFailure = False
        __BuildControl__control2(store.AjaxEventConfig)
        __BuildControl__control3(store.Reader)
        RemoveHandler store.RefreshData, AddressOf MyBase.MatchesStoreOnRefreshData
        AddHandler store.RefreshData, AddressOf MyBase.MatchesStoreOnRefreshData
        RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.MatchesStoreOnBeforeChanged
        AddHandler store.BeforeStoreChanged, AddressOf MyBase.MatchesStoreOnBeforeChanged
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As RecordField
        Dim field As New RecordField()
        field.Name = "Message"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As RecordFieldCollection)
        Dim messageField As RecordField = __BuildControl__control15()
        __ctrl.Add(messageField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControl__control14(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control13()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllogsExcludesStore() As Store
        Dim store As New Store()
        logsExcludesStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "logsExcludesStore"
        store.AutoLoad = False
        store.RefreshAfterSaving = RefreshAfterSavingMode.None
        store.ShowWarningOnFailure = False
        __BuildControl__control11(store.AjaxEventConfig)
        __BuildControl__control12(store.Reader)
        RemoveHandler store.RefreshData, AddressOf MyBase.LogsStoreOnRefreshData
        AddHandler store.RefreshData, AddressOf MyBase.LogsStoreOnRefreshData
        RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.LogsStoreOnBeforeChanged
        AddHandler store.BeforeStoreChanged, AddressOf MyBase.LogsStoreOnBeforeChanged
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As Column
        Dim col As New Column()
        col.ColumnID = "Match"
        col.DataIndex = "Match"
        col.Header = "Match"
        col.Sortable = True
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As Column
        Dim col As New Column()
        col.DataIndex = "LocationTypes"
        col.Header = "Location Types"
        col.Sortable = False
        col.Width = New System.Web.UI.WebControls.Unit(120.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As Column
        Dim col As New Column()
        col.DataIndex = "Location"
        col.Header = "Location"
        col.Sortable = True
        col.Width = New System.Web.UI.WebControls.Unit(200.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control32() As CheckColumn
        Dim col As New CheckColumn()
        col.DataIndex = "LocationProcessed"
        col.Header = "Location Processed"
        col.Sortable = True
        col.Width = New System.Web.UI.WebControls.Unit(130.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As Column
        Dim col As New Column()
        col.DataIndex = "MatchTypes"
        col.Header = "Match Types"
        col.Sortable = False
        col.Width = New System.Web.UI.WebControls.Unit(120.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As ColumnCollection)
        Dim matchColumn As Column = __BuildControl__control29()
        __ctrl.Add(matchColumn)
        Dim locationTypesColumn As Column = __BuildControl__control30()
        __ctrl.Add(locationTypesColumn)
        Dim locationColumn As Column = __BuildControl__control31()
        __ctrl.Add(locationColumn)
        Dim locationProcessedColumn As CheckColumn = __BuildControl__control32()
        __ctrl.Add(locationProcessedColumn)
        Dim matchTypesColumn As Column = __BuildControl__control33()
        __ctrl.Add(matchTypesColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As ColumnModel)
        __BuildControl__control28(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As GenericPlugin
        Dim plugin As New GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
        Return plugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim plugin As GenericPlugin = __BuildControl__control35()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As RowSelectionModel
        Dim selectionModel As New RowSelectionModel()
        selectionModel.ApplyStyleSheetSkin(Me.Page)
        Return selectionModel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As SelectionModelCollection)
        Dim selectionModel As RowSelectionModel = __BuildControl__control37()
        __ctrl.Add(selectionModel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control40()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmatchesExcludesGrid() As GridPanel
        Dim grid As New GridPanel()
        matchesExcludesGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "matchesExcludesGrid"
        grid.StripeRows = True
        grid.AutoExpandColumn = "Match"
        grid.AutoWidth = True
        grid.Border = False
        grid.Title = "Match Data Import Exclude Definitions"
        grid.StoreID = "matchesExcludesStore"
        __BuildControl__control27(grid.ColumnModel)
        __BuildControl__control34(grid.Plugins)
        __BuildControl__control36(grid.SelectionModel)
        __BuildControl__control38(grid.LoadMask)
        __BuildControl__control39(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlmatchesExcludesGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control26(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control25()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As Panel
        Dim innerPanel As New Panel()
        innerPanel.ApplyStyleSheetSkin(Me.Page)
        innerPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control24))
        innerPanel.Border = False
        innerPanel.Header = False
        Return innerPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As ItemsCollection(Of Component))
        Dim innerPanel As Panel = __BuildControl__control23()
        __ctrl.Add(innerPanel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As LayoutRow
        Dim row As New LayoutRow()
        row.RowHeight = 0.5D
        __BuildControl__control22(row.Items)
        Return row
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As Column
        Dim col As New Column()
        col.ColumnID = "Message"
        col.DataIndex = "Message"
        col.Header = "Message"
        col.Sortable = True
        Return col
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control48(ByVal __ctrl As ColumnCollection)
        Dim messageColumn As Column = __BuildControl__control49()
        __ctrl.Add(messageColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control47(ByVal __ctrl As ColumnModel)
        __BuildControl__control48(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As GenericPlugin
        Dim plugin As New GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
        Return plugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim plugin As GenericPlugin = __BuildControl__control51()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As RowSelectionModel
        Dim selectionModel As New RowSelectionModel()
        selectionModel.ApplyStyleSheetSkin(Me.Page)
        Return selectionModel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control52(ByVal __ctrl As SelectionModelCollection)
        Dim selectionModel As RowSelectionModel = __BuildControl__control53()
        __ctrl.Add(selectionModel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control55(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control56()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllogsExcludesGrid() As GridPanel
        Dim grid As New GridPanel()
        logsExcludesGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "logsExcludesGrid"
        grid.StripeRows = True
        grid.AutoExpandColumn = "Message"
        grid.AutoWidth = True
        grid.Border = False
        grid.Title = "Log Data Import Exclude Definitions"
        grid.StoreID = "logsExcludesStore"
        __BuildControl__control47(grid.ColumnModel)
        __BuildControl__control50(grid.Plugins)
        __BuildControl__control52(grid.SelectionModel)
        __BuildControl__control54(grid.LoadMask)
        __BuildControl__control55(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControllogsExcludesGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control46(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control45()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As Panel
        Dim innerPanel As New Panel()
        innerPanel.ApplyStyleSheetSkin(Me.Page)
        innerPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control44))
        innerPanel.Border = False
        innerPanel.Header = False
        Return innerPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(ByVal __ctrl As ItemsCollection(Of Component))
        Dim innerPanel As Panel = __BuildControl__control43()
        __ctrl.Add(innerPanel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As LayoutRow
        Dim row As New LayoutRow()
        row.RowHeight = 0.5D
        __BuildControl__control42(row.Items)
        Return row
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As LayoutRowCollection)
        Dim matchesRow As LayoutRow = __BuildControl__control21()
        __ctrl.Add(matchesRow)
        Dim logsRow As LayoutRow = __BuildControl__control41()
        __ctrl.Add(logsRow)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As RowLayout
        Dim layout As New RowLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control20(layout.Rows)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        Dim layout As RowLayout = __BuildControl__control19()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control61(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "settingsData_purgeMatchData.click()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control60(ByVal __ctrl As ButtonListeners)
        __BuildControl__control61(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpurgeMatchDataToolbarButton() As ToolbarButton
        Dim button As New ToolbarButton()
        purgeMatchDataToolbarButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "purgeMatchDataToolbarButton"
        button.Text = "Purge Match Data..."
        button.Icon = Icon.ApplicationDelete
        __BuildControl__control60(button.Listeners)
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As ToolbarSeparator
        Dim separator As New ToolbarSeparator()
        separator.ApplyStyleSheetSkin(Me.Page)
        Return separator
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control64(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "settingsData_purgeLogData.click()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As ButtonListeners)
        __BuildControl__control64(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpurgeLogDataToolbarButton() As ToolbarButton
        Dim button As New ToolbarButton()
        purgeLogDataToolbarButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "purgeLogDataToolbarButton"
        button.Text = "Purge Log Data..."
        button.Icon = Icon.ApplicationDelete
        __BuildControl__control63(button.Listeners)
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control59(ByVal __ctrl As ItemsCollection(Of Observable))
        Dim matchButton As ToolbarButton = __BuildControlpurgeMatchDataToolbarButton()
        __ctrl.Add(matchButton)
        Dim separator As ToolbarSeparator = __BuildControl__control62()
        __ctrl.Add(separator)
        Dim logButton As ToolbarButton = __BuildControlpurgeLogDataToolbarButton()
        __ctrl.Add(logButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control58() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control59(bar.Items)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control57(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control58()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpanel() As Panel
        Dim mainPanel As New Panel()
        panel = mainPanel
        mainPanel.ApplyStyleSheetSkin(Me.Page)
        mainPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control18))
        mainPanel.ID = "panel"
        mainPanel.Border = True
        __BuildControl__control57(mainPanel.TopBar)
        Return mainPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As ItemsCollection(Of Component))
        Dim mainPanel As Panel = __BuildControlpanel()
        __ctrl.Add(mainPanel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As FitLayout
        Dim layout As New FitLayout()
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control17(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_settingsdata_ascx)
        Dim purgeMatchDataPanel As controls_filterpanel_ascx = __BuildControlpurgeMatchData()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(purgeMatchDataPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim purgeLogDataPanel As controls_filterpanel_ascx = __BuildControlpurgeLogData()
        parser.AddParsedSubObject(purgeLogDataPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim matchesStore As Store = __BuildControlmatchesExcludesStore()
        parser.AddParsedSubObject(matchesStore)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim logsStore As Store = __BuildControllogsExcludesStore()
        parser.AddParsedSubObject(logsStore)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim rootLayout As FitLayout = __BuildControl__control16()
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
