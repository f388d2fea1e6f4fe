Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_settingsroles_ascx
    Inherits Global.EvneNo.Console.Controls.SettingsRoles

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/SettingsRoles.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    Protected ReadOnly Property Profile As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As DataSourceProxy
        Dim proxy As New DataSourceProxy()
        Return proxy
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControl__control4()
        __ctrl.Add(proxy)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As RecordField
        Dim field As New RecordField()
        field.Name = "Name"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As RecordField
        Dim field As New RecordField()
        field.Name = "IsAdmin"
        field.Type = RecordFieldType.Boolean
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As RecordFieldCollection)
        Dim nameField As RecordField = __BuildControl__control8()
        __ctrl.Add(nameField)
        Dim isAdminField As RecordField = __BuildControl__control9()
        __ctrl.Add(isAdminField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControl__control7(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control6()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As SortInfo
        Dim sort As New SortInfo()
        sort.Field = "Name"
        sort.Direction = SortDirection.ASC
        Return sort
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrolesStore() As Store
        Dim store As New Store()
        rolesStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "rolesStore"
        store.RemoteSort = False
        store.AutoLoad = False
        store.RefreshAfterSaving = RefreshAfterSavingMode.Always
        store.ShowWarningOnFailure = False
        __BuildControl__control2(store.AjaxEventConfig)
        __BuildControl__control3(store.Proxy)
        __BuildControl__control5(store.Reader)
        Dim sort As SortInfo = __BuildControl__control10()
        store.SortInfo = sort
        RemoveHandler store.RefreshData, AddressOf MyBase.StoreOnRefreshData
        AddHandler store.RefreshData, AddressOf MyBase.StoreOnRefreshData
        RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
        AddHandler store.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Parameter
        Dim param As New Parameter()
        param.Name = "id"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Settings.Roles.getSelectedRowId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As ParameterCollection)
        Dim param As Parameter = __BuildControl__control13()
        __ctrl.Add(param)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As Parameter
        Dim param As New Parameter()
        param.Name = "id"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Settings.Roles.getSelectedRowId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As ParameterCollection)
        Dim param As Parameter = __BuildControl__control15()
        __ctrl.Add(param)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As DataSourceProxy
        Dim proxy As New DataSourceProxy()
        Return proxy
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControl__control17()
        __ctrl.Add(proxy)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As RecordField
        Dim field As New RecordField()
        field.Name = "Name"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As RecordField
        Dim field As New RecordField()
        field.Name = "Category"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As RecordField
        Dim field As New RecordField()
        field.Name = "Value"
        field.Type = RecordFieldType.Boolean
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As RecordFieldCollection)
        Dim nameField As RecordField = __BuildControl__control21()
        __ctrl.Add(nameField)
        Dim categoryField As RecordField = __BuildControl__control22()
        __ctrl.Add(categoryField)
        Dim valueField As RecordField = __BuildControl__control23()
        __ctrl.Add(valueField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControl__control20(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control19()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As SortInfo
        Dim sort As New SortInfo()
        sort.Field = "Name"
        sort.Direction = SortDirection.ASC
        Return sort
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpermissionsStore() As Store
        Dim store As New Store()
        permissionsStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "permissionsStore"
        store.RemoteSort = False
        store.AutoLoad = False
        store.GroupField = "Category"
        store.ShowWarningOnFailure = False
        __BuildControl__control11(store.AjaxEventConfig)
        __BuildControl__control12(store.BaseParams)
        __BuildControl__control14(store.WriteBaseParams)
        __BuildControl__control16(store.Proxy)
        __BuildControl__control18(store.Reader)
        Dim sort As SortInfo = __BuildControl__control24()
        store.SortInfo = sort
        RemoveHandler store.RefreshData, AddressOf MyBase.PermissionsStoreOnRefreshData
        AddHandler store.RefreshData, AddressOf MyBase.PermissionsStoreOnRefreshData
        RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.PermissionsStoreOnBeforeChanged
        AddHandler store.BeforeStoreChanged, AddressOf MyBase.PermissionsStoreOnBeforeChanged
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control25(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As Parameter
        Dim param As New Parameter()
        param.Name = "id"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Settings.Roles.getSelectedRowId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As ParameterCollection)
        Dim param As Parameter = __BuildControl__control27()
        __ctrl.Add(param)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As Parameter
        Dim param As New Parameter()
        param.Name = "id"
        param.Mode = ParameterMode.Raw
        param.Value = "$n().Settings.Roles.getSelectedRowId()"
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As ParameterCollection)
        Dim param As Parameter = __BuildControl__control29()
        __ctrl.Add(param)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As DataSourceProxy
        Dim proxy As New DataSourceProxy()
        Return proxy
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControl__control31()
        __ctrl.Add(proxy)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As RecordField
        Dim field As New RecordField()
        field.Name = "Name"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control36() As RecordField
        Dim field As New RecordField()
        field.Name = "Value"
        field.Type = RecordFieldType.Int
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As RecordFieldCollection)
        Dim nameField As RecordField = __BuildControl__control35()
        __ctrl.Add(nameField)
        Dim valueField As RecordField = __BuildControl__control36()
        __ctrl.Add(valueField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "Id"
        __BuildControl__control34(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control33()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As SortInfo
        Dim sort As New SortInfo()
        sort.Field = "Name"
        sort.Direction = SortDirection.ASC
        Return sort
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltagsStore() As Store
        Dim store As New Store()
        tagsStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "tagsStore"
        store.RemoteSort = False
        store.AutoLoad = False
        store.ShowWarningOnFailure = False
        __BuildControl__control25(store.AjaxEventConfig)
        __BuildControl__control26(store.BaseParams)
        __BuildControl__control28(store.WriteBaseParams)
        __BuildControl__control30(store.Proxy)
        __BuildControl__control32(store.Reader)
        Dim sort As SortInfo = __BuildControl__control37()
        store.SortInfo = sort
        RemoveHandler store.RefreshData, AddressOf MyBase.TagsStoreOnRefreshData
        AddHandler store.RefreshData, AddressOf MyBase.TagsStoreOnRefreshData
        RemoveHandler store.BeforeStoreChanged, AddressOf MyBase.TagsStoreOnBeforeChanged
        AddHandler store.BeforeStoreChanged, AddressOf MyBase.TagsStoreOnBeforeChanged
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control41() As RecordField
        Dim field As New RecordField()
        field.Name = "First"
        field.Type = RecordFieldType.Int
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As RecordField
        Dim field As New RecordField()
        field.Name = "Second"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control40(ByVal __ctrl As RecordFieldCollection)
        Dim firstField As RecordField = __BuildControl__control41()
        __ctrl.Add(firstField)
        Dim secondField As RecordField = __BuildControl__control42()
        __ctrl.Add(secondField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As JsonReader
        Dim reader As New JsonReader()
        reader.ReaderID = "First"
        __BuildControl__control40(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control39()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcomboStore() As Store
        Dim store As New Store()
        comboStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "comboStore"
        __BuildControl__control38(store.Reader)
        Return store
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As Renderer
        Dim renderer As New Renderer()
        renderer.Fn = "Melviza.GridController.iconRenderer('iconRole')"
        Return renderer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As Column
        Dim column As New Column()
        column.ColumnID = "Name"
        column.DataIndex = "Name"
        column.Header = "Role Name"
        column.Sortable = True
        Dim renderer As Renderer = __BuildControl__control53()
        column.Renderer = renderer
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal __ctrl As ColumnCollection)
        Dim column As Column = __BuildControl__control52()
        __ctrl.Add(column)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As ColumnModel)
        __BuildControl__control51(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As RowSelectionModel
        Dim selection As New RowSelectionModel()
        selection.ApplyStyleSheetSkin(Me.Page)
        selection.SingleSelect = True
        Return selection
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As SelectionModelCollection)
        Dim selection As RowSelectionModel = __BuildControl__control55()
        __ctrl.Add(selection)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control56(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control57(ByVal __ctrl As SaveMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control59() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control58(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control59()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrolesGrid() As GridPanel
        Dim grid As New GridPanel()
        rolesGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "rolesGrid"
        grid.StoreID = "rolesStore"
        grid.StripeRows = True
        grid.AutoExpandColumn = "Name"
        grid.AutoWidth = True
        grid.Border = False
        grid.Header = False
        grid.EnableHdMenu = False
        __BuildControl__control50(grid.ColumnModel)
        __BuildControl__control54(grid.SelectionModel)
        __BuildControl__control56(grid.LoadMask)
        __BuildControl__control57(grid.SaveMask)
        __BuildControl__control58(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control49(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlrolesGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control49(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control47(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control48()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As Panel
        Dim panel As New Panel()
        panel.ApplyStyleSheetSkin(Me.Page)
        panel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control47))
        Return panel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As ItemsCollection(Of Component))
        Dim panel As Panel = __BuildControl__control46()
        __ctrl.Add(panel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As BorderLayoutRegion)
        __ctrl.MinWidth = New System.Web.UI.WebControls.Unit(100.0R, System.Web.UI.WebControls.UnitType.Pixel)
        __BuildControl__control45(__ctrl.Items)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control70() As Column
        Dim column As New Column()
        column.DataIndex = "Category"
        column.Sortable = True
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control73() As TextField
        Dim editor As New TextField()
        editor.ApplyStyleSheetSkin(Me.Page)
        Return editor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control72(ByVal __ctrl As EditorCollection)
        Dim editor As TextField = __BuildControl__control73()
        __ctrl.Add(editor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control71() As Column
        Dim column As New Column()
        column.ColumnID = "Name"
        column.DataIndex = "Name"
        column.Sortable = True
        __BuildControl__control72(column.Editor)
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control74() As CheckColumn
        Dim column As New CheckColumn()
        column.DataIndex = "Value"
        column.Editable = True
        column.Width = New System.Web.UI.WebControls.Unit(40.0R, System.Web.UI.WebControls.UnitType.Pixel)
        column.Sortable = False
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control69(ByVal __ctrl As ColumnCollection)
        Dim categoryColumn As Column = __BuildControl__control70()
        __ctrl.Add(categoryColumn)
        Dim nameColumn As Column = __BuildControl__control71()
        __ctrl.Add(nameColumn)
        Dim valueColumn As CheckColumn = __BuildControl__control74()
        __ctrl.Add(valueColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control68(ByVal __ctrl As ColumnModel)
        __BuildControl__control69(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control76() As RowSelectionModel
        Dim selection As New RowSelectionModel()
        selection.ApplyStyleSheetSkin(Me.Page)
        selection.SingleSelect = True
        Return selection
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control75(ByVal __ctrl As SelectionModelCollection)
        Dim selection As RowSelectionModel = __BuildControl__control76()
        __ctrl.Add(selection)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control77(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control78(ByVal __ctrl As SaveMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control80() As GroupingView
        Dim view As New GroupingView()
        view.ApplyStyleSheetSkin(Me.Page)
        view.HideGroupedColumn = True
        view.ForceFit = True
        view.StartCollapsed = False
        view.EnableRowBody = True
        view.ShowGroupName = False
        Return view
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control79(ByVal __ctrl As GridViewCollection)
        Dim view As GroupingView = __BuildControl__control80()
        __ctrl.Add(view)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control82() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control81(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control82()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpermissionsGrid() As GridPanel
        Dim grid As New GridPanel()
        permissionsGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "permissionsGrid"
        grid.StoreID = "permissionsStore"
        grid.StripeRows = True
        grid.AutoExpandColumn = "Name"
        grid.AutoWidth = True
        grid.Border = False
        grid.Header = False
        grid.ClicksToEdit = 1
        grid.EnableHdMenu = False
        __BuildControl__control68(grid.ColumnModel)
        __BuildControl__control75(grid.SelectionModel)
        __BuildControl__control77(grid.LoadMask)
        __BuildControl__control78(grid.SaveMask)
        __BuildControl__control79(grid.View)
        __BuildControl__control81(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control67(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlpermissionsGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control66() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control67(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control65(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control66()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control64() As Tab
        Dim tab As New Tab()
        tab.ApplyStyleSheetSkin(Me.Page)
        tab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control65))
        tab.Title = "General Permissions"
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control91() As TextField
        Dim editor As New TextField()
        editor.ApplyStyleSheetSkin(Me.Page)
        Return editor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control90(ByVal __ctrl As EditorCollection)
        Dim editor As TextField = __BuildControl__control91()
        __ctrl.Add(editor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control89() As Column
        Dim column As New Column()
        column.ColumnID = "Name"
        column.DataIndex = "Name"
        column.Sortable = True
        __BuildControl__control90(column.Editor)
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control93() As Renderer
        Dim renderer As New Renderer()
        renderer.Fn = "Melviza.SettingsRolesPage.tagValueRenderer"
        Return renderer
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlnodesValues() As ComboBox
        Dim combo As New ComboBox()
        nodesValues = combo
        combo.ApplyStyleSheetSkin(Me.Page)
        combo.ID = "nodesValues"
        combo.StoreID = "comboStore"
        combo.DisplayField = "Second"
        combo.ValueField = "First"
        combo.Editable = False
        Return combo
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control94(ByVal __ctrl As EditorCollection)
        Dim combo As ComboBox = __BuildControlnodesValues()
        __ctrl.Add(combo)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control92() As Column
        Dim column As New Column()
        column.DataIndex = "Value"
        column.Sortable = False
        Dim renderer As Renderer = __BuildControl__control93()
        column.Renderer = renderer
        __BuildControl__control94(column.Editor)
        Return column
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control88(ByVal __ctrl As ColumnCollection)
        Dim nameColumn As Column = __BuildControl__control89()
        __ctrl.Add(nameColumn)
        Dim valueColumn As Column = __BuildControl__control92()
        __ctrl.Add(valueColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control87(ByVal __ctrl As ColumnModel)
        __BuildControl__control88(__ctrl.Columns)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control96() As RowSelectionModel
        Dim selection As New RowSelectionModel()
        selection.ApplyStyleSheetSkin(Me.Page)
        selection.SingleSelect = True
        Return selection
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control95(ByVal __ctrl As SelectionModelCollection)
        Dim selection As RowSelectionModel = __BuildControl__control96()
        __ctrl.Add(selection)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control97(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control98(ByVal __ctrl As SaveMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control100() As Toolbar
        Dim bar As New Toolbar()
        bar.ApplyStyleSheetSkin(Me.Page)
        Return bar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control99(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControl__control100()
        __ctrl.Add(bar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltagsGrid() As GridPanel
        Dim grid As New GridPanel()
        tagsGrid = grid
        grid.ApplyStyleSheetSkin(Me.Page)
        grid.ID = "tagsGrid"
        grid.StoreID = "tagsStore"
        grid.StripeRows = True
        grid.AutoExpandColumn = "Name"
        grid.AutoWidth = True
        grid.Border = False
        grid.Header = False
        grid.ClicksToEdit = 1
        grid.EnableHdMenu = False
        __BuildControl__control87(grid.ColumnModel)
        __BuildControl__control95(grid.SelectionModel)
        __BuildControl__control97(grid.LoadMask)
        __BuildControl__control98(grid.SaveMask)
        __BuildControl__control99(grid.BottomBar)
        Return grid
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control86(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControltagsGrid()
        __ctrl.Add(grid)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control85() As FitLayout
        Dim layout As New FitLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control86(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control84(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control85()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control83() As Tab
        Dim tab As New Tab()
        tab.ApplyStyleSheetSkin(Me.Page)
        tab.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control84))
        tab.Title = "Tags Permissions"
        Return tab
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As ItemsCollection(Of Tab))
        Dim generalTab As Tab = __BuildControl__control64()
        __ctrl.Add(generalTab)
        Dim tagsTab As Tab = __BuildControl__control83()
        __ctrl.Add(tagsTab)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As TabPanel
        Dim tabs As New TabPanel()
        tabs.ApplyStyleSheetSkin(Me.Page)
        tabs.Width = New System.Web.UI.WebControls.Unit(300.0R, System.Web.UI.WebControls.UnitType.Pixel)
        tabs.DeferredRender = False
        __BuildControl__control63(tabs.Tabs)
        Return tabs
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control61(ByVal __ctrl As ItemsCollection(Of Component))
        Dim tabs As TabPanel = __BuildControl__control62()
        __ctrl.Add(tabs)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control60(ByVal __ctrl As BorderLayoutRegion)
        __ctrl.MinWidth = New System.Web.UI.WebControls.Unit(150.0R, System.Web.UI.WebControls.UnitType.Pixel)
        __ctrl.Split = True
        __BuildControl__control61(__ctrl.Items)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As BorderLayout
        Dim layout As New BorderLayout()
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control44(layout.Center)
        __BuildControl__control60(layout.East)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_settingsroles_ascx)
        Dim rolesStoreControl As Store = __BuildControlrolesStore()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(rolesStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim permissionsStoreControl As Store = __BuildControlpermissionsStore()
        parser.AddParsedSubObject(permissionsStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim tagsStoreControl As Store = __BuildControltagsStore()
        parser.AddParsedSubObject(tagsStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim comboStoreControl As Store = __BuildControlcomboStore()
        parser.AddParsedSubObject(comboStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim layout As BorderLayout = __BuildControl__control43()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
