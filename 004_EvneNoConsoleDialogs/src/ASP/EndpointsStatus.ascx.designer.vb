Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_endpointsstatus_ascx
        Inherits EvneNo.Console.Controls.EndpointsStatus

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/EndpointsStatus.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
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
        Private Function __BuildControl__control4() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "id"
            param.Value = "$n().Endpoints.Status.current"
            param.Mode = ParameterMode.Raw
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As ParameterCollection)
            Dim param As Parameter = __BuildControl__control4()
            __ctrl.Add(param)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Value"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Category"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(ByVal __ctrl As RecordFieldCollection)
            Dim field1 As RecordField = __BuildControl__control8()
            __ctrl.Add(field1)
            Dim field2 As RecordField = __BuildControl__control9()
            __ctrl.Add(field2)
            Dim field3 As RecordField = __BuildControl__control10()
            __ctrl.Add(field3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As JsonReader
            Dim reader As JsonReader = New JsonReader()
            __BuildControl__control7(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As ReaderCollection)
            Dim reader As JsonReader = __BuildControl__control6()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldetailsStore() As Store
            Dim newStore As Store = New Store()
            detailsStore = newStore
            newStore.ApplyStyleSheetSkin(Me.Page)
            newStore.ID = "detailsStore"
            newStore.AutoLoad = False
            newStore.GroupField = "Category"
            __BuildControl__control2(newStore.AjaxEventConfig)
            __BuildControl__control3(newStore.BaseParams)
            __BuildControl__control5(newStore.Reader)
            RemoveHandler newStore.RefreshData, AddressOf MyBase.DetailsStoreOnRefreshData
            AddHandler newStore.RefreshData, AddressOf MyBase.DetailsStoreOnRefreshData
            Return newStore
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "data"
            param.Mode = ParameterMode.Raw
            param.Value = "$n().Endpoints.getSelectedNodesIds()"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As ParameterCollection)
            Dim param As Parameter = __BuildControl__control13()
            __ctrl.Add(param)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "start"
            param.Value = "={0}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "limit"
            param.Value = "={100}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As ParameterCollection)
            Dim param1 As Parameter = __BuildControl__control15()
            __ctrl.Add(param1)
            Dim param2 As Parameter = __BuildControl__control16()
            __ctrl.Add(param2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As DataSourceProxy
            Dim proxy As DataSourceProxy = New DataSourceProxy()
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(ByVal __ctrl As ProxyCollection)
            Dim proxy As DataSourceProxy = __BuildControl__control18()
            __ctrl.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "EndpointId"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "TaskName"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "TaskType"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "LastRunTime"
            field.Type = RecordFieldType.Date
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "LastRunState"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As RecordFieldCollection)
            Dim field1 As RecordField = __BuildControl__control22()
            __ctrl.Add(field1)
            Dim field2 As RecordField = __BuildControl__control23()
            __ctrl.Add(field2)
            Dim field3 As RecordField = __BuildControl__control24()
            __ctrl.Add(field3)
            Dim field4 As RecordField = __BuildControl__control25()
            __ctrl.Add(field4)
            Dim field5 As RecordField = __BuildControl__control26()
            __ctrl.Add(field5)
            Dim field6 As RecordField = __BuildControl__control27()
            __ctrl.Add(field6)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As JsonReader
            Dim reader As JsonReader = New JsonReader()
            __BuildControl__control21(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As ReaderCollection)
            Dim reader As JsonReader = __BuildControl__control20()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As SortInfo
            Dim sort As SortInfo = New SortInfo()
            sort.Field = "TaskName"
            sort.Direction = SortDirection.ASC
            Return sort
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltasksStore() As Store
            Dim newStore As Store = New Store()
            tasksStore = newStore
            newStore.ApplyStyleSheetSkin(Me.Page)
            newStore.ID = "tasksStore"
            newStore.AutoLoad = False
            newStore.RemoteSort = True
            newStore.ShowWarningOnFailure = False
            __BuildControl__control11(newStore.AjaxEventConfig)
            __BuildControl__control12(newStore.BaseParams)
            __BuildControl__control14(newStore.AutoLoadParams)
            __BuildControl__control17(newStore.Proxy)
            __BuildControl__control19(newStore.Reader)
            Dim sort As SortInfo = __BuildControl__control28()
            newStore.SortInfo = sort
            RemoveHandler newStore.RefreshData, AddressOf MyBase.TasksStoreOnRefreshData
            AddHandler newStore.RefreshData, AddressOf MyBase.TasksStoreOnRefreshData
            Return newStore
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control29(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "data"
            param.Mode = ParameterMode.Raw
            param.Value = "$n().Endpoints.getSelectedNodesIds()"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As ParameterCollection)
            Dim param As Parameter = __BuildControl__control31()
            __ctrl.Add(param)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "start"
            param.Value = "={0}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "limit"
            param.Value = "={100}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As ParameterCollection)
            Dim param1 As Parameter = __BuildControl__control33()
            __ctrl.Add(param1)
            Dim param2 As Parameter = __BuildControl__control34()
            __ctrl.Add(param2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As DataSourceProxy
            Dim proxy As DataSourceProxy = New DataSourceProxy()
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As ProxyCollection)
            Dim proxy As DataSourceProxy = __BuildControl__control36()
            __ctrl.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "EndpointId"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "PolicyName"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "State"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control39(ByVal __ctrl As RecordFieldCollection)
            Dim field1 As RecordField = __BuildControl__control40()
            __ctrl.Add(field1)
            Dim field2 As RecordField = __BuildControl__control41()
            __ctrl.Add(field2)
            Dim field3 As RecordField = __BuildControl__control42()
            __ctrl.Add(field3)
            Dim field4 As RecordField = __BuildControl__control43()
            __ctrl.Add(field4)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As JsonReader
            Dim reader As JsonReader = New JsonReader()
            __BuildControl__control39(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control37(ByVal __ctrl As ReaderCollection)
            Dim reader As JsonReader = __BuildControl__control38()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As SortInfo
            Dim sort As SortInfo = New SortInfo()
            sort.Field = "PolicyName"
            sort.Direction = SortDirection.ASC
            Return sort
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpoliciesStore() As Store
            Dim newStore As Store = New Store()
            policiesStore = newStore
            newStore.ApplyStyleSheetSkin(Me.Page)
            newStore.ID = "policiesStore"
            newStore.AutoLoad = False
            newStore.RemoteSort = True
            newStore.ShowWarningOnFailure = False
            newStore.GroupField = "PolicyName"
            __BuildControl__control29(newStore.AjaxEventConfig)
            __BuildControl__control30(newStore.BaseParams)
            __BuildControl__control32(newStore.AutoLoadParams)
            __BuildControl__control35(newStore.Proxy)
            __BuildControl__control37(newStore.Reader)
            Dim sort As SortInfo = __BuildControl__control44()
            newStore.SortInfo = sort
            RemoveHandler newStore.RefreshData, AddressOf MyBase.PoliciesStoreOnRefreshData
            AddHandler newStore.RefreshData, AddressOf MyBase.PoliciesStoreOnRefreshData
            Return newStore
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control45(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "data"
            param.Mode = ParameterMode.Raw
            param.Value = "$n().Endpoints.getSelectedNodesIds()"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control46(ByVal __ctrl As ParameterCollection)
            Dim param As Parameter = __BuildControl__control47()
            __ctrl.Add(param)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As DataSourceProxy
            Dim proxy As DataSourceProxy = New DataSourceProxy()
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control48(ByVal __ctrl As ProxyCollection)
            Dim proxy As DataSourceProxy = __BuildControl__control49()
            __ctrl.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "start"
            param.Value = "={0}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As Parameter
            Dim param As Parameter = New Parameter()
            param.Name = "limit"
            param.Value = "={100}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control50(ByVal __ctrl As ParameterCollection)
            Dim param1 As Parameter = __BuildControl__control51()
            __ctrl.Add(param1)
            Dim param2 As Parameter = __BuildControl__control52()
            __ctrl.Add(param2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control56() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "EndpointId"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control57() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "Name"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control58() As RecordField
            Dim field As RecordField = New RecordField()
            field.Name = "LastPoll"
            field.Type = RecordFieldType.Date
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control55(ByVal __ctrl As RecordFieldCollection)
            Dim field1 As RecordField = __BuildControl__control56()
            __ctrl.Add(field1)
            Dim field2 As RecordField = __BuildControl__control57()
            __ctrl.Add(field2)
            Dim field3 As RecordField = __BuildControl__control58()
            __ctrl.Add(field3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control54() As JsonReader
            Dim reader As JsonReader = New JsonReader()
            reader.ReaderID = "EndpointId"
            __BuildControl__control55(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control53(ByVal __ctrl As ReaderCollection)
            Dim reader As JsonReader = __BuildControl__control54()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control59() As SortInfo
            Dim sort As SortInfo = New SortInfo()
            sort.Field = "Name"
            sort.Direction = SortDirection.ASC
            Return sort
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsStore() As Store
            Dim newStore As Store = New Store()
            endpointsStore = newStore
            newStore.ApplyStyleSheetSkin(Me.Page)
            newStore.ID = "endpointsStore"
            newStore.AutoLoad = False
            newStore.RemoteSort = True
            newStore.ShowWarningOnFailure = False
            __BuildControl__control45(newStore.AjaxEventConfig)
            __BuildControl__control46(newStore.BaseParams)
            __BuildControl__control48(newStore.Proxy)
            __BuildControl__control50(newStore.AutoLoadParams)
            __BuildControl__control53(newStore.Reader)
            Dim sort As SortInfo = __BuildControl__control59()
            newStore.SortInfo = sort
            RemoveHandler newStore.RefreshData, AddressOf MyBase.EndpointsStoreOnRefreshData
            AddHandler newStore.RefreshData, AddressOf MyBase.EndpointsStoreOnRefreshData
            Return newStore
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control73() As Column
            Dim col As Column = New Column()
            col.DataIndex = "Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Groupable = False
            col.Align = Alignment.Center
            col.Sortable = False
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control74() As Column
            Dim col As Column = New Column()
            col.ColumnID = "Value"
            col.DataIndex = "Value"
            col.Width = New System.Web.UI.WebControls.Unit(200.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Groupable = False
            col.Align = Alignment.Center
            col.Sortable = False
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control75() As Column
            Dim col As Column = New Column()
            col.DataIndex = "Category"
            col.Header = "Category"
            col.Width = New System.Web.UI.WebControls.Unit(10.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control72(ByVal __ctrl As ColumnCollection)
            Dim col1 As Column = __BuildControl__control73()
            __ctrl.Add(col1)
            Dim col2 As Column = __BuildControl__control74()
            __ctrl.Add(col2)
            Dim col3 As Column = __BuildControl__control75()
            __ctrl.Add(col3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control71(ByVal __ctrl As ColumnModel)
            __BuildControl__control72(__ctrl.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control77() As RowSelectionModel
            Dim selection As RowSelectionModel = New RowSelectionModel()
            selection.ApplyStyleSheetSkin(Me.Page)
            selection.SingleSelect = True
            Return selection
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control76(ByVal __ctrl As SelectionModelCollection)
            Dim selection As RowSelectionModel = __BuildControl__control77()
            __ctrl.Add(selection)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control79() As GroupingView
            Dim grouping As GroupingView = New GroupingView()
            grouping.ApplyStyleSheetSkin(Me.Page)
            grouping.GroupTextTpl = "{[values.rs[0].data.Category]}"
            grouping.HideGroupedColumn = True
            grouping.ForceFit = True
            grouping.StartCollapsed = False
            grouping.EnableRowBody = True
            Return grouping
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control78(ByVal __ctrl As GridViewCollection)
            Dim grouping As GroupingView = __BuildControl__control79()
            __ctrl.Add(grouping)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control80(ByVal __ctrl As LoadMask)
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldetailsGrid() As GridPanel
            Dim grid As GridPanel = New GridPanel()
            detailsGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "detailsGrid"
            grid.StoreID = "detailsStore"
            grid.StripeRows = True
            grid.TrackMouseOver = True
            grid.AutoWidth = True
            grid.HideHeaders = True
            grid.Border = True
            grid.EnableHdMenu = False
            grid.Title = "Endpoint Details"
            grid.AutoExpandColumn = "Value"
            __BuildControl__control71(grid.ColumnModel)
            __BuildControl__control76(grid.SelectionModel)
            __BuildControl__control78(grid.View)
            __BuildControl__control80(grid.LoadMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control70(ByVal __ctrl As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControldetailsGrid()
            __ctrl.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control69() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.TemplateControl = Me
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control70(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control68(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim fit As FitLayout = __BuildControl__control69()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control67() As Panel
            Dim pnl As Panel = New Panel()
            pnl.ApplyStyleSheetSkin(Me.Page)
            pnl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control68))
            pnl.Border = False
            pnl.BodyStyle = "padding:10px"
            pnl.Height = New System.Web.UI.WebControls.Unit(240.0, System.Web.UI.WebControls.UnitType.Pixel)
            Return pnl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control66(ByVal __ctrl As ItemsCollection(Of Component))
            Dim pnl As Panel = __BuildControl__control67()
            __ctrl.Add(pnl)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control65(ByVal __ctrl As BorderLayoutRegion)
            __ctrl.MinHeight = New System.Web.UI.WebControls.Unit(120.0, System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.Split = True
            __BuildControl__control66(__ctrl.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control94() As Column
            Dim col As Column = New Column()
            col.ColumnID = "TaskName"
            col.DataIndex = "TaskName"
            col.Header = "Task Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control95() As Column
            Dim col As Column = New Column()
            col.DataIndex = "Name"
            col.Header = "Endpoint Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control96() As Column
            Dim col As Column = New Column()
            col.DataIndex = "TaskType"
            col.Header = "Search Type"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = False
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control98() As Renderer
            Dim dateRenderer As Renderer = New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control97() As Column
            Dim col As Column = New Column()
            col.DataIndex = "LastRunTime"
            col.Header = "Last Run"
            col.Width = New System.Web.UI.WebControls.Unit(150.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            col.Align = Alignment.Center
            Dim dateRenderer As Renderer = __BuildControl__control98()
            col.Renderer = dateRenderer
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control99() As Column
            Dim col As Column = New Column()
            col.DataIndex = "LastRunState"
            col.Header = "Last Run State"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = False
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control93(ByVal __ctrl As ColumnCollection)
            Dim col1 As Column = __BuildControl__control94()
            __ctrl.Add(col1)
            Dim col2 As Column = __BuildControl__control95()
            __ctrl.Add(col2)
            Dim col3 As Column = __BuildControl__control96()
            __ctrl.Add(col3)
            Dim col4 As Column = __BuildControl__control97()
            __ctrl.Add(col4)
            Dim col5 As Column = __BuildControl__control99()
            __ctrl.Add(col5)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control92(ByVal __ctrl As ColumnModel)
            __BuildControl__control93(__ctrl.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control101() As RowSelectionModel
            Dim selection As RowSelectionModel = New RowSelectionModel()
            selection.ApplyStyleSheetSkin(Me.Page)
            selection.SingleSelect = True
            Return selection
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control100(ByVal __ctrl As SelectionModelCollection)
            Dim selection As RowSelectionModel = __BuildControl__control101()
            __ctrl.Add(selection)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control105() As GenericPlugin
            Dim pageSizePlugin As GenericPlugin = New GenericPlugin()
            pageSizePlugin.ApplyStyleSheetSkin(Me.Page)
            pageSizePlugin.InstanceOf = "Ext.ux.PageSize"
            Return pageSizePlugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control104(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim pageSizePlugin As GenericPlugin = __BuildControl__control105()
            __ctrl.Add(pageSizePlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control103() As PagingToolbar
            Dim pager As PagingToolbar = New PagingToolbar()
            pager.ApplyStyleSheetSkin(Me.Page)
            pager.PageSize = 100
            pager.StoreID = "tasksStore"
            __BuildControl__control104(pager.Plugins)
            Return pager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control102(ByVal __ctrl As ToolbarCollection)
            Dim pager As PagingToolbar = __BuildControl__control103()
            __ctrl.Add(pager)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control106(ByVal __ctrl As LoadMask)
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltasksGrid() As GridPanel
            Dim grid As GridPanel = New GridPanel()
            tasksGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "tasksGrid"
            grid.StoreID = "tasksStore"
            grid.StripeRows = True
            grid.AutoExpandColumn = "TaskName"
            grid.EnableHdMenu = False
            __BuildControl__control92(grid.ColumnModel)
            __BuildControl__control100(grid.SelectionModel)
            __BuildControl__control102(grid.BottomBar)
            __BuildControl__control106(grid.LoadMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control91(ByVal __ctrl As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControltasksGrid()
            __ctrl.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control90() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.TemplateControl = Me
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control91(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control89(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim fit As FitLayout = __BuildControl__control90()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltasksTab() As Tab
            Dim tabItem As Tab = New Tab()
            tasksTab = tabItem
            tabItem.ApplyStyleSheetSkin(Me.Page)
            tabItem.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control89))
            tabItem.ID = "tasksTab"
            tabItem.Title = "Tasks"
            Return tabItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control112() As Column
            Dim col As Column = New Column()
            col.ColumnID = "PolicyName"
            col.DataIndex = "PolicyName"
            col.Header = "Policy Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control113() As Column
            Dim col As Column = New Column()
            col.DataIndex = "Name"
            col.Header = "Endpoint Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control114() As Column
            Dim col As Column = New Column()
            col.DataIndex = "State"
            col.Header = "State"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control111(ByVal __ctrl As ColumnCollection)
            Dim col1 As Column = __BuildControl__control112()
            __ctrl.Add(col1)
            Dim col2 As Column = __BuildControl__control113()
            __ctrl.Add(col2)
            Dim col3 As Column = __BuildControl__control114()
            __ctrl.Add(col3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control110(ByVal __ctrl As ColumnModel)
            __BuildControl__control111(__ctrl.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control116() As RowSelectionModel
            Dim selection As RowSelectionModel = New RowSelectionModel()
            selection.ApplyStyleSheetSkin(Me.Page)
            selection.SingleSelect = True
            Return selection
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control115(ByVal __ctrl As SelectionModelCollection)
            Dim selection As RowSelectionModel = __BuildControl__control116()
            __ctrl.Add(selection)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control120() As GenericPlugin
            Dim pageSizePlugin As GenericPlugin = New GenericPlugin()
            pageSizePlugin.ApplyStyleSheetSkin(Me.Page)
            pageSizePlugin.InstanceOf = "Ext.ux.PageSize"
            Return pageSizePlugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control119(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim pageSizePlugin As GenericPlugin = __BuildControl__control120()
            __ctrl.Add(pageSizePlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control118() As PagingToolbar
            Dim pager As PagingToolbar = New PagingToolbar()
            pager.ApplyStyleSheetSkin(Me.Page)
            pager.PageSize = 100
            pager.StoreID = "policiesStore"
            __BuildControl__control119(pager.Plugins)
            Return pager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control117(ByVal __ctrl As ToolbarCollection)
            Dim pager As PagingToolbar = __BuildControl__control118()
            __ctrl.Add(pager)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control122() As GroupingView
            Dim grouping As GroupingView = New GroupingView()
            grouping.ApplyStyleSheetSkin(Me.Page)
            grouping.GroupTextTpl = "{[values.rs[0].data.PolicyName]}"
            grouping.HideGroupedColumn = True
            grouping.ForceFit = True
            grouping.StartCollapsed = False
            grouping.EnableRowBody = True
            Return grouping
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control121(ByVal __ctrl As GridViewCollection)
            Dim grouping As GroupingView = __BuildControl__control122()
            __ctrl.Add(grouping)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control123(ByVal __ctrl As LoadMask)
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpoliciesGrid() As GridPanel
            Dim grid As GridPanel = New GridPanel()
            policiesGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "policiesGrid"
            grid.StoreID = "policiesStore"
            grid.AutoExpandColumn = "PolicyName"
            grid.EnableHdMenu = False
            __BuildControl__control110(grid.ColumnModel)
            __BuildControl__control115(grid.SelectionModel)
            __BuildControl__control117(grid.BottomBar)
            __BuildControl__control121(grid.View)
            __BuildControl__control123(grid.LoadMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control109(ByVal __ctrl As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControlpoliciesGrid()
            __ctrl.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control108() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.TemplateControl = Me
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control109(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control107(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim fit As FitLayout = __BuildControl__control108()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpoliciesTab() As Tab
            Dim tabItem As Tab = New Tab()
            policiesTab = tabItem
            tabItem.ApplyStyleSheetSkin(Me.Page)
            tabItem.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control107))
            tabItem.ID = "policiesTab"
            tabItem.Title = "Policies"
            Return tabItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control129() As Column
            Dim col As Column = New Column()
            col.ColumnID = "Name"
            col.DataIndex = "Name"
            col.Header = "Endpoint Name"
            col.Width = New System.Web.UI.WebControls.Unit(100.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control131() As Renderer
            Dim dateRenderer As Renderer = New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control130() As Column
            Dim col As Column = New Column()
            col.DataIndex = "LastPoll"
            col.Header = "Last Poll"
            col.Width = New System.Web.UI.WebControls.Unit(150.0, System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            col.Align = Alignment.Center
            Dim dateRenderer As Renderer = __BuildControl__control131()
            col.Renderer = dateRenderer
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control128(ByVal __ctrl As ColumnCollection)
            Dim col1 As Column = __BuildControl__control129()
            __ctrl.Add(col1)
            Dim col2 As Column = __BuildControl__control130()
            __ctrl.Add(col2)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control127(ByVal __ctrl As ColumnModel)
            __BuildControl__control128(__ctrl.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control133() As RowSelectionModel
            Dim selection As RowSelectionModel = New RowSelectionModel()
            selection.ApplyStyleSheetSkin(Me.Page)
            selection.SingleSelect = True
            Return selection
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control132(ByVal __ctrl As SelectionModelCollection)
            Dim selection As RowSelectionModel = __BuildControl__control133()
            __ctrl.Add(selection)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control137() As GenericPlugin
            Dim pageSizePlugin As GenericPlugin = New GenericPlugin()
            pageSizePlugin.ApplyStyleSheetSkin(Me.Page)
            pageSizePlugin.InstanceOf = "Ext.ux.PageSize"
            Return pageSizePlugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control136(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim pageSizePlugin As GenericPlugin = __BuildControl__control137()
            __ctrl.Add(pageSizePlugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control135() As PagingToolbar
            Dim pager As PagingToolbar = New PagingToolbar()
            pager.ApplyStyleSheetSkin(Me.Page)
            pager.PageSize = 100
            pager.StoreID = "endpointsStore"
            __BuildControl__control136(pager.Plugins)
            Return pager
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control134(ByVal __ctrl As ToolbarCollection)
            Dim pager As PagingToolbar = __BuildControl__control135()
            __ctrl.Add(pager)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control138(ByVal __ctrl As LoadMask)
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsGrid() As GridPanel
            Dim grid As GridPanel = New GridPanel()
            endpointsGrid = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "endpointsGrid"
            grid.StoreID = "endpointsStore"
            grid.AutoExpandColumn = "Name"
            grid.EnableHdMenu = False
            __BuildControl__control127(grid.ColumnModel)
            __BuildControl__control132(grid.SelectionModel)
            __BuildControl__control134(grid.BottomBar)
            __BuildControl__control138(grid.LoadMask)
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control126(ByVal __ctrl As ItemsCollection(Of Component))
            Dim grid As GridPanel = __BuildControlendpointsGrid()
            __ctrl.Add(grid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control125() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.TemplateControl = Me
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control126(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control124(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim fit As FitLayout = __BuildControl__control125()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsTab() As Tab
            Dim tabItem As Tab = New Tab()
            endpointsTab = tabItem
            tabItem.ApplyStyleSheetSkin(Me.Page)
            tabItem.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control124))
            tabItem.ID = "endpointsTab"
            tabItem.Title = "Endpoints"
            Return tabItem
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control88(ByVal __ctrl As ItemsCollection(Of Tab))
            Dim tab1 As Tab = __BuildControltasksTab()
            __ctrl.Add(tab1)
            Dim tab2 As Tab = __BuildControlpoliciesTab()
            __ctrl.Add(tab2)
            Dim tab3 As Tab = __BuildControlendpointsTab()
            __ctrl.Add(tab3)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control87() As TabPanel
            Dim tabs As TabPanel = New TabPanel()
            tabs.ApplyStyleSheetSkin(Me.Page)
            tabs.Border = False
            tabs.ActiveTabIndex = 0
            tabs.DeferredRender = False
            __BuildControl__control88(tabs.Tabs)
            Return tabs
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control86(ByVal __ctrl As ItemsCollection(Of Component))
            Dim tabs As TabPanel = __BuildControl__control87()
            __ctrl.Add(tabs)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control85() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.TemplateControl = Me
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control86(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control84(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim fit As FitLayout = __BuildControl__control85()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control83() As Panel
            Dim pnl As Panel = New Panel()
            pnl.ApplyStyleSheetSkin(Me.Page)
            pnl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control84))
            pnl.Border = False
            Return pnl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control82(ByVal __ctrl As ItemsCollection(Of Component))
            Dim pnl As Panel = __BuildControl__control83()
            __ctrl.Add(pnl)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control81(ByVal __ctrl As BorderLayoutRegion)
            __BuildControl__control82(__ctrl.Items)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control64() As BorderLayout
            Dim border As BorderLayout = New BorderLayout()
            border.TemplateControl = Me
            border.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control65(border.North)
            __BuildControl__control81(border.Center)
            Return border
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control63(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
            Dim border As BorderLayout = __BuildControl__control64()
            parser.AddParsedSubObject(border)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control62() As Panel
            Dim pnl As Panel = New Panel()
            pnl.ApplyStyleSheetSkin(Me.Page)
            pnl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control63))
            Return pnl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control61(ByVal __ctrl As ItemsCollection(Of Component))
            Dim pnl As Panel = __BuildControl__control62()
            __ctrl.Add(pnl)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As FitLayout
            Dim fit As FitLayout = New FitLayout()
            fit.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control61(fit.Items)
            Return fit
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As controls_endpointsstatus_ascx)
            Dim store1 As Store = __BuildControldetailsStore()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(store1)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim store2 As Store = __BuildControltasksStore()
            parser.AddParsedSubObject(store2)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim store3 As Store = __BuildControlpoliciesStore()
            parser.AddParsedSubObject(store3)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim store4 As Store = __BuildControlendpointsStore()
            parser.AddParsedSubObject(store4)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim fit As FitLayout = __BuildControl__control60()
            parser.AddParsedSubObject(fit)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub

    End Class
End Namespace
