Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_logdata_ascx
        Inherits Global.EvneNo.Console.Controls.LogData

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/LogData.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        '''<summary>
        '''Profile property.
        '''</summary>
        Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
            End Get
        End Property

        '''<summary>
        '''ApplicationInstance property.
        '''</summary>
        Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlfilterPanel() As controls_filterpanel_ascx
            Dim panel As New controls_filterpanel_ascx()
            filterPanel = panel
            panel.InitializeAsUserControl(Me.Page)
            panel.ID = "filterPanel"
            panel.RequiresNodes = True
            Return panel
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As Parameter
            Dim param As New Parameter()
            param.Name = "start"
            param.Value = "={0}"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As Parameter
            Dim param As New Parameter()
            param.Name = "limit"
            param.Value = "={100}"
            param.Mode = ParameterMode.Raw
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As ParameterCollection)
            Dim startParam As Parameter = __BuildControl__control4()
            __ctrl.Add(startParam)
            Dim limitParam As Parameter = __BuildControl__control5()
            __ctrl.Add(limitParam)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Parameter
            Dim param As New Parameter()
            param.Name = "data"
            param.Mode = ParameterMode.Raw
            param.Value = "$n().Endpoints.getSelectedNodesIds()"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As Parameter
            Dim param As New Parameter()
            param.Name = "filter"
            param.Mode = ParameterMode.Raw
            param.Value = "$n().Endpoints.LogData.getFilterValue()"
            Return param
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(ByVal __ctrl As ParameterCollection)
            Dim dataParam As Parameter = __BuildControl__control7()
            __ctrl.Add(dataParam)
            Dim filterParam As Parameter = __BuildControl__control8()
            __ctrl.Add(filterParam)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As DataSourceProxy
            Dim proxy As New DataSourceProxy()
            Return proxy
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As ProxyCollection)
            Dim proxy As DataSourceProxy = __BuildControl__control10()
            __ctrl.Add(proxy)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As RecordField
            Dim field As New RecordField()
            field.Name = "Timestamp"
            field.Type = RecordFieldType.Date
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As RecordField
            Dim field As New RecordField()
            field.Name = "Endpoint"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As RecordField
            Dim field As New RecordField()
            field.Name = "User"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As RecordField
            Dim field As New RecordField()
            field.Name = "LogType"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As RecordField
            Dim field As New RecordField()
            field.Name = "Message"
            Return field
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(ByVal __ctrl As RecordFieldCollection)
            Dim timestampField As RecordField = __BuildControl__control14()
            __ctrl.Add(timestampField)
            Dim endpointField As RecordField = __BuildControl__control15()
            __ctrl.Add(endpointField)
            Dim userField As RecordField = __BuildControl__control16()
            __ctrl.Add(userField)
            Dim logTypeField As RecordField = __BuildControl__control17()
            __ctrl.Add(logTypeField)
            Dim messageField As RecordField = __BuildControl__control18()
            __ctrl.Add(messageField)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As JsonReader
            Dim reader As New JsonReader()
            reader.ReaderID = "Id"
            __BuildControl__control13(reader.Fields)
            Return reader
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As ReaderCollection)
            Dim reader As JsonReader = __BuildControl__control12()
            __ctrl.Add(reader)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As SortInfo
            Dim sort As New SortInfo()
            sort.Field = "Timestamp"
            sort.Direction = SortDirection.ASC
            Return sort
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstore() As Global.Coolite.Ext.Web.Store
            Dim newStore As New Global.Coolite.Ext.Web.Store()
            store = newStore
            newStore.ApplyStyleSheetSkin(Me.Page)
            newStore.ID = "store"
            newStore.AutoLoad = False
            newStore.RemoteSort = True
            newStore.ShowWarningOnFailure = False
            __BuildControl__control2(newStore.AjaxEventConfig)
            __BuildControl__control3(newStore.AutoLoadParams)
            __BuildControl__control6(newStore.BaseParams)
            __BuildControl__control9(newStore.Proxy)
            __BuildControl__control11(newStore.Reader)
            Dim sort As SortInfo = __BuildControl__control19()
            newStore.SortInfo = sort
            RemoveHandler newStore.RefreshData, AddressOf MyBase.StoreOnRefreshData
            AddHandler newStore.RefreshData, AddressOf MyBase.StoreOnRefreshData
            RemoveHandler newStore.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
            AddHandler newStore.BeforeStoreChanged, AddressOf MyBase.StoreOnBeforeChanged
            Return newStore
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As Renderer
            Dim dateRenderer As New Renderer()
            dateRenderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return dateRenderer
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As Column
            Dim col As New Column()
            col.DataIndex = "Timestamp"
            col.Header = "Time"
            col.Width = New Global.System.Web.UI.WebControls.Unit(120.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            col.Sortable = True
            Dim dateRenderer As Renderer = __BuildControl__control25()
            col.Renderer = dateRenderer
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As Column
            Dim col As New Column()
            col.DataIndex = "Endpoint"
            col.Header = "Endpoint"
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As Column
            Dim col As New Column()
            col.DataIndex = "User"
            col.Header = "User"
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As Column
            Dim col As New Column()
            col.DataIndex = "LogType"
            col.Header = "Message Type"
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As Column
            Dim col As New Column()
            col.ColumnID = "Message"
            col.DataIndex = "Message"
            col.Header = "Message"
            col.Sortable = True
            Return col
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As ColumnCollection)
            Dim timeColumn As Column = __BuildControl__control24()
            __ctrl.Add(timeColumn)
            Dim endpointColumn As Column = __BuildControl__control26()
            __ctrl.Add(endpointColumn)
            Dim userColumn As Column = __BuildControl__control27()
            __ctrl.Add(userColumn)
            Dim logTypeColumn As Column = __BuildControl__control28()
            __ctrl.Add(logTypeColumn)
            Dim messageColumn As Column = __BuildControl__control29()
            __ctrl.Add(messageColumn)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(ByVal __ctrl As ColumnModel)
            __BuildControl__control23(__ctrl.Columns)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As GenericPlugin
            Dim plugin As New GenericPlugin()
            plugin.ApplyStyleSheetSkin(Me.Page)
            plugin.InstanceOf = "Ext.ux.GridToolTipPlugin"
            Return plugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim plugin As GenericPlugin = __BuildControl__control31()
            __ctrl.Add(plugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As RowSelectionModel
            Dim selection As New RowSelectionModel()
            selection.ApplyStyleSheetSkin(Me.Page)
            Return selection
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control32(ByVal __ctrl As SelectionModelCollection)
            Dim selection As RowSelectionModel = __BuildControl__control33()
            __ctrl.Add(selection)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control34(ByVal __ctrl As LoadMask)
            __ctrl.ShowMask = True
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As GenericPlugin
            Dim plugin As New GenericPlugin()
            plugin.ApplyStyleSheetSkin(Me.Page)
            plugin.InstanceOf = "Ext.ux.PageSize"
            Return plugin
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control37(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim plugin As GenericPlugin = __BuildControl__control38()
            __ctrl.Add(plugin)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As PagingToolbar
            Dim toolbar As New PagingToolbar()
            toolbar.ApplyStyleSheetSkin(Me.Page)
            toolbar.PageSize = 100
            toolbar.StoreID = "store"
            __BuildControl__control37(toolbar.Plugins)
            Return toolbar
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As ToolbarCollection)
            Dim toolbar As PagingToolbar = __BuildControl__control36()
            __ctrl.Add(toolbar)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrid() As GridPanel
            Dim newGrid As New GridPanel()
            grid = newGrid
            newGrid.ApplyStyleSheetSkin(Me.Page)
            newGrid.ID = "grid"
            newGrid.StoreID = "store"
            newGrid.StripeRows = True
            newGrid.Height = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            newGrid.AutoExpandColumn = "Message"
            newGrid.Border = False
            __BuildControl__control22(newGrid.ColumnModel)
            __BuildControl__control30(newGrid.Plugins)
            __BuildControl__control32(newGrid.SelectionModel)
            __BuildControl__control34(newGrid.LoadMask)
            __BuildControl__control35(newGrid.BottomBar)
            Return newGrid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As ItemsCollection(Of Component))
            Dim newGrid As GridPanel = __BuildControlgrid()
            __ctrl.Add(newGrid)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As FitLayout
            Dim layout As New FitLayout()
            layout.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control21(layout.Items)
            Return layout
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As controls_logdata_ascx)
            Dim panel As controls_filterpanel_ascx = __BuildControlfilterPanel()
            Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            Dim newStore As Global.Coolite.Ext.Web.Store = __BuildControlstore()
            parser.AddParsedSubObject(newStore)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            Dim layout As FitLayout = __BuildControl__control20()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
