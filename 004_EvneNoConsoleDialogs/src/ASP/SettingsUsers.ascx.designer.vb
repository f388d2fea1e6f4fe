Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_settingsusers_ascx
    Inherits Global.EvneNo.Console.Controls.SettingsUsers

    Private Shared __initialized As Boolean

    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/SettingsUsers.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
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

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "start"
        ctrl.Value = "={0}"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "limit"
        ctrl.Value = "={100}"
        Return ctrl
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
        Dim ctrl As New Parameter()
        ctrl.Name = "filter"
        ctrl.Mode = ParameterMode.Raw
        ctrl.Value = "$n().Settings.Users.getFilterValue()"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As ParameterCollection)
        Dim filterParameter As Parameter = __BuildControl__control7()
        __ctrl.Add(filterParameter)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As DataSourceProxy
        Dim ctrl As New DataSourceProxy()
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControl__control9()
        __ctrl.Add(proxy)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As RecordField
        Dim ctrl As New RecordField()
        ctrl.Name = "Name"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As RecordField
        Dim ctrl As New RecordField()
        ctrl.Name = "IsAdmin"
        ctrl.Type = RecordFieldType.Boolean
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As RecordField
        Dim ctrl As New RecordField()
        ctrl.Name = "IsLocked"
        ctrl.Type = RecordFieldType.Boolean
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As RecordFieldCollection)
        Dim nameField As RecordField = __BuildControl__control13()
        __ctrl.Add(nameField)
        Dim isAdminField As RecordField = __BuildControl__control14()
        __ctrl.Add(isAdminField)
        Dim isLockedField As RecordField = __BuildControl__control15()
        __ctrl.Add(isLockedField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As JsonReader
        Dim ctrl As New JsonReader()
        ctrl.ReaderID = "Name"
        __BuildControl__control12(ctrl.Fields)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control11()
        __ctrl.Add(reader)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As SortInfo
        Dim ctrl As New SortInfo()
        ctrl.Field = "Name"
        ctrl.Direction = SortDirection.ASC
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlusersStore() As Store
        Dim ctrl As New Store()
        usersStore = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "usersStore"
        ctrl.RemoteSort = True
        ctrl.AutoLoad = False
        ctrl.RefreshAfterSaving = RefreshAfterSavingMode.Auto
        ctrl.ShowWarningOnFailure = False
        __BuildControl__control2(ctrl.AjaxEventConfig)
        __BuildControl__control3(ctrl.AutoLoadParams)
        __BuildControl__control6(ctrl.BaseParams)
        __BuildControl__control8(ctrl.Proxy)
        __BuildControl__control10(ctrl.Reader)
        Dim sort As SortInfo = __BuildControl__control16()
        ctrl.SortInfo = sort
        RemoveHandler ctrl.RefreshData, AddressOf MyBase.UsersStoreOnRefreshData
        AddHandler ctrl.RefreshData, AddressOf MyBase.UsersStoreOnRefreshData
        RemoveHandler ctrl.BeforeStoreChanged, AddressOf MyBase.UsersStoreOnBeforeChanged
        AddHandler ctrl.BeforeStoreChanged, AddressOf MyBase.UsersStoreOnBeforeChanged
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As DataSourceProxy
        Dim ctrl As New DataSourceProxy()
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As ProxyCollection)
        Dim proxy As DataSourceProxy = __BuildControl__control19()
        __ctrl.Add(proxy)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As RecordField
        Dim ctrl As New RecordField()
        ctrl.Name = "Name"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control24() As RecordField
        Dim ctrl As New RecordField()
        ctrl.Name = "IsAdmin"
        ctrl.Type = RecordFieldType.Boolean
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As RecordFieldCollection)
        Dim nameField As RecordField = __BuildControl__control23()
        __ctrl.Add(nameField)
        Dim isAdminField As RecordField = __BuildControl__control24()
        __ctrl.Add(isAdminField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As JsonReader
        Dim ctrl As New JsonReader()
        ctrl.ReaderID = "Name"
        __BuildControl__control22(ctrl.Fields)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control21()
        __ctrl.Add(reader)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As SortInfo
        Dim ctrl As New SortInfo()
        ctrl.Field = "Name"
        ctrl.Direction = SortDirection.ASC
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlrolesStore() As Store
        Dim ctrl As New Store()
        rolesStore = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rolesStore"
        ctrl.RemoteSort = False
        ctrl.AutoLoad = False
        ctrl.ShowWarningOnFailure = False
        __BuildControl__control17(ctrl.AjaxEventConfig)
        __BuildControl__control18(ctrl.Proxy)
        __BuildControl__control20(ctrl.Reader)
        Dim sort As SortInfo = __BuildControl__control25()
        ctrl.SortInfo = sort
        RemoveHandler ctrl.RefreshData, AddressOf MyBase.RolesStoreOnRefreshData
        AddHandler ctrl.RefreshData, AddressOf MyBase.RolesStoreOnRefreshData
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As JFunction)
        __ctrl.Fn = "Melviza.SettingsUsersPage.getUsersGridRowClass"
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As GridView
        Dim ctrl As New GridView()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control34(ctrl.GetRowClass)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As GridViewCollection)
        Dim view As GridView = __BuildControl__control33()
        __ctrl.Add(view)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As Renderer
        Dim ctrl As New Renderer()
        ctrl.Fn = "Melviza.GridController.iconRenderer('iconUser')"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As Column
        Dim ctrl As New Column()
        ctrl.ColumnID = "Name"
        ctrl.DataIndex = "Name"
        ctrl.Header = "User Name"
        ctrl.Sortable = True
        Dim columnRenderer As Renderer = __BuildControl__control38()
        ctrl.Renderer = columnRenderer
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As Renderer
        Dim ctrl As New Renderer()
        ctrl.Fn = "Ext.util.Format.BoolRenderer"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control39() As Column
        Dim ctrl As New Column()
        ctrl.DataIndex = "IsLocked"
        ctrl.Header = "Locked"
        ctrl.Sortable = False
        Dim columnRenderer As Renderer = __BuildControl__control40()
        ctrl.Renderer = columnRenderer
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As ColumnCollection)
        Dim nameColumn As Column = __BuildControl__control37()
        __ctrl.Add(nameColumn)
        Dim lockedColumn As Column = __BuildControl__control39()
        __ctrl.Add(lockedColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control35(ByVal __ctrl As ColumnModel)
        __BuildControl__control36(__ctrl.Columns)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As RowSelectionModel
        Dim ctrl As New RowSelectionModel()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.SingleSelect = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As SelectionModelCollection)
        Dim selection As RowSelectionModel = __BuildControl__control42()
        __ctrl.Add(selection)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control43(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As SaveMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control50() As ConfigItem
        Dim ctrl As New ConfigItem()
        ctrl.Name = "fix"
        ctrl.Value = "true"
        ctrl.Mode = ParameterMode.Value
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control49(ByVal __ctrl As ConfigItemCollection)
        Dim item As ConfigItem = __BuildControl__control50()
        __ctrl.Add(item)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control48() As GenericPlugin
        Dim ctrl As New GenericPlugin()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.InstanceOf = "Ext.ux.PageSize"
        __BuildControl__control49(ctrl.CustomConfig)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control47(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim pagePlugin As GenericPlugin = __BuildControl__control48()
        __ctrl.Add(pagePlugin)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As ToolbarSeparator
        Dim ctrl As New ToolbarSeparator()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlfilterTextField() As TextField
        Dim ctrl As New TextField()
        filterTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "filterTextField"
        ctrl.Text = ""
        ctrl.EnableKeyEvents = True
        ctrl.EmptyText = System.Convert.ToString(MyBase.GetGlobalResourceObject("Messages", "EmptyFilterString"), System.Globalization.CultureInfo.CurrentCulture)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal __ctrl As ItemsCollection(Of Observable))
        Dim separator As ToolbarSeparator = __BuildControl__control52()
        __ctrl.Add(separator)
        Dim filterField As TextField = __BuildControlfilterTextField()
        __ctrl.Add(filterField)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As PagingToolbar
        Dim ctrl As New PagingToolbar()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.PageSize = 100
        ctrl.StoreID = "usersStore"
        ctrl.DisplayInfo = False
        __BuildControl__control47(ctrl.Plugins)
        __BuildControl__control51(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As ToolbarCollection)
        Dim pager As PagingToolbar = __BuildControl__control46()
        __ctrl.Add(pager)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlusersGrid() As GridPanel
        Dim ctrl As New GridPanel()
        usersGrid = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "usersGrid"
        ctrl.StoreID = "usersStore"
        ctrl.StripeRows = True
        ctrl.AutoExpandColumn = "Name"
        ctrl.AutoWidth = True
        ctrl.Border = False
        ctrl.Header = False
        ctrl.EnableHdMenu = False
        __BuildControl__control32(ctrl.View)
        __BuildControl__control35(ctrl.ColumnModel)
        __BuildControl__control41(ctrl.SelectionModel)
        __BuildControl__control43(ctrl.LoadMask)
        __BuildControl__control44(ctrl.SaveMask)
        __BuildControl__control45(ctrl.BottomBar)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control31(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlusersGrid()
        __ctrl.Add(grid)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control30() As FitLayout
        Dim ctrl As New FitLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control31(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control30()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control56() As ToolTip
        Dim ctrl As New ToolTip()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Title = "Add User"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control55(ByVal __ctrl As ItemsCollection(Of ToolTip))
        Dim tip As ToolTip = __BuildControl__control56()
        __ctrl.Add(tip)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control58(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "addUser_dialog.show()"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control57(ByVal __ctrl As ButtonListeners)
        __BuildControl__control58(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControladdUserButton() As Button
        Dim ctrl As New Button()
        addUserButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "addUserButton"
        ctrl.IconCls = "iconUserAdd"
        __BuildControl__control55(ctrl.ToolTips)
        __BuildControl__control57(ctrl.Listeners)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As ToolTip
        Dim ctrl As New ToolTip()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Title = "Remove User"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control59(ByVal __ctrl As ItemsCollection(Of ToolTip))
        Dim tip As ToolTip = __BuildControl__control60()
        __ctrl.Add(tip)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control62(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Users.onRemoveUser()"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control61(ByVal __ctrl As ButtonListeners)
        __BuildControl__control62(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlremoveUserButton() As Button
        Dim ctrl As New Button()
        removeUserButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "removeUserButton"
        ctrl.IconCls = "iconDeleteUser"
        DirectCast(ctrl, System.Web.UI.WebControls.WebControl).Enabled = False
        __BuildControl__control59(ctrl.ToolTips)
        __BuildControl__control61(ctrl.Listeners)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control64() As ToolTip
        Dim ctrl As New ToolTip()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Title = "Change Password"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As ItemsCollection(Of ToolTip))
        Dim tip As ToolTip = __BuildControl__control64()
        __ctrl.Add(tip)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control66(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "changePassword_dialog.show()"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control65(ByVal __ctrl As ButtonListeners)
        __BuildControl__control66(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlchangePasswordButton() As Button
        Dim ctrl As New Button()
        changePasswordButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "changePasswordButton"
        ctrl.IconCls = "iconChangePassword"
        DirectCast(ctrl, System.Web.UI.WebControls.WebControl).Enabled = False
        __BuildControl__control63(ctrl.ToolTips)
        __BuildControl__control65(ctrl.Listeners)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control68() As ToolTip
        Dim ctrl As New ToolTip()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Title = "Unlock User"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control67(ByVal __ctrl As ItemsCollection(Of ToolTip))
        Dim tip As ToolTip = __BuildControl__control68()
        __ctrl.Add(tip)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control72() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "user"
        ctrl.Value = "$n().Settings.Users.getSelectedData().Name"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control71(ByVal __ctrl As ParameterCollection)
        Dim userParameter As Parameter = __BuildControl__control72()
        __ctrl.Add(userParameter)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control70(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Success = "$n().Settings.Users.onUserUnlocked()"
        __ctrl.Failure = "showAjaxError(result)"
        __BuildControl__control71(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.UnlockUserButtonOnClick
        AddHandler __ctrl.[Event], AddressOf MyBase.UnlockUserButtonOnClick
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control69(ByVal __ctrl As ButtonAjaxEvents)
        __BuildControl__control70(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlunlockUserButton() As Button
        Dim ctrl As New Button()
        unlockUserButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "unlockUserButton"
        ctrl.IconCls = "iconUnlockUser"
        DirectCast(ctrl, System.Web.UI.WebControls.WebControl).Enabled = False
        __BuildControl__control67(ctrl.ToolTips)
        __BuildControl__control69(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As ItemsCollection(Of Observable))
        Dim addButton As Button = __BuildControladdUserButton()
        __ctrl.Add(addButton)
        Dim removeButton As Button = __BuildControlremoveUserButton()
        __ctrl.Add(removeButton)
        Dim passwordButton As Button = __BuildControlchangePasswordButton()
        __ctrl.Add(passwordButton)
        Dim unlockButton As Button = __BuildControlunlockUserButton()
        __ctrl.Add(unlockButton)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlusersToolbar() As Toolbar
        Dim ctrl As New Toolbar()
        usersToolbar = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "usersToolbar"
        __BuildControl__control54(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control53(ByVal __ctrl As ToolbarCollection)
        Dim bar As Toolbar = __BuildControlusersToolbar()
        __ctrl.Add(bar)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlctl184() As Panel
        Dim ctrl As New Panel()
        ctl184 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control29))
        ctrl.ID = "ctl184"
        __BuildControl__control53(ctrl.BottomBar)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As ItemsCollection(Of Component))
        Dim usersPanel As Panel = __BuildControlctl184()
        __ctrl.Add(usersPanel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As BorderLayoutRegion)
        __ctrl.MinWidth = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
        __BuildControl__control28(__ctrl.Items)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control81() As Renderer
        Dim ctrl As New Renderer()
        ctrl.Fn = "Melviza.GridController.iconRenderer('iconRole')"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control80() As Column
        Dim ctrl As New Column()
        ctrl.ColumnID = "Name"
        ctrl.DataIndex = "Name"
        ctrl.Header = "Role Name"
        ctrl.Sortable = True
        Dim columnRenderer As Renderer = __BuildControl__control81()
        ctrl.Renderer = columnRenderer
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control79(ByVal __ctrl As ColumnCollection)
        Dim nameColumn As Column = __BuildControl__control80()
        __ctrl.Add(nameColumn)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control78(ByVal __ctrl As ColumnModel)
        __BuildControl__control79(__ctrl.Columns)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control83() As CheckboxSelectionModel
        Dim ctrl As New CheckboxSelectionModel()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.HideCheckAll = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control82(ByVal __ctrl As SelectionModelCollection)
        Dim selection As CheckboxSelectionModel = __BuildControl__control83()
        __ctrl.Add(selection)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control84(ByVal __ctrl As LoadMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlrolesGrid() As GridPanel
        Dim ctrl As New GridPanel()
        rolesGrid = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rolesGrid"
        ctrl.StoreID = "rolesStore"
        ctrl.StripeRows = True
        ctrl.AutoExpandColumn = "Name"
        ctrl.AutoWidth = True
        ctrl.Border = False
        ctrl.Header = False
        ctrl.EnableHdMenu = False
        __BuildControl__control78(ctrl.ColumnModel)
        __BuildControl__control82(ctrl.SelectionModel)
        __BuildControl__control84(ctrl.LoadMask)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control77(ByVal __ctrl As ItemsCollection(Of Component))
        Dim grid As GridPanel = __BuildControlrolesGrid()
        __ctrl.Add(grid)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control76() As FitLayout
        Dim ctrl As New FitLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control77(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control75(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FitLayout = __BuildControl__control76()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlctl179() As Panel
        Dim ctrl As New Panel()
        ctl179 = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control75))
        ctrl.Width = New System.Web.UI.WebControls.Unit(300.0, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.ID = "ctl179"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control74(ByVal __ctrl As ItemsCollection(Of Component))
        Dim rolesPanel As Panel = __BuildControlctl179()
        __ctrl.Add(rolesPanel)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control73(ByVal __ctrl As BorderLayoutRegion)
        __ctrl.MinWidth = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
        __ctrl.Split = True
        __BuildControl__control74(__ctrl.Items)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control26() As BorderLayout
        Dim ctrl As New BorderLayout()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control27(ctrl.Center)
        __BuildControl__control73(ctrl.East)
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_settingsusers_ascx)
        Dim usersStoreControl As Store = __BuildControlusersStore()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(usersStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim rolesStoreControl As Store = __BuildControlrolesStore()
        parser.AddParsedSubObject(rolesStoreControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim layout As BorderLayout = __BuildControl__control26()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
