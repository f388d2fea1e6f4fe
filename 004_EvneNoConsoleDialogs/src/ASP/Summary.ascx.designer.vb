Imports EvneNo.Console.Dialogs
Imports Ext = Coolite.Ext.Web

Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class controls_summary_ascx
        Inherits Global.EvneNo.Console.Controls.Summary

        Private Shared initialized As Boolean

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Controls/Summary.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        '''<summary>
        '''Profile Property.
        '''</summary>
        Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
            Get
                Return DirectCast(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
            End Get
        End Property

        '''<summary>
        '''ApplicationInstance Property.
        '''</summary>
        Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
            Get
                Return DirectCast(Me.Context.ApplicationInstance, Global.ASP.global_asax)
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Sub BuildStore1AjaxEventConfig(ByVal ctrl As Ext.BaseAjaxEvent)
            ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Ext.BaseAjaxEvent), "Timeout"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore1FactNameField() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "FactName"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildStore1FactValueField() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "FactValue"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStore1Fields(ByVal ctrl As Ext.RecordFieldCollection)
            Dim nameField As Ext.RecordField = BuildStore1FactNameField()
            ctrl.Add(nameField)
            Dim valueField As Ext.RecordField = BuildStore1FactValueField()
            ctrl.Add(valueField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore1JsonReader() As Ext.JsonReader
            Dim reader As New Ext.JsonReader()
            BuildStore1Fields(reader.Fields)
            Return reader
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStore1Reader(ByVal ctrl As Ext.ReaderCollection)
            Dim reader As Ext.JsonReader = BuildStore1JsonReader()
            ctrl.Add(reader)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore1() As Ext.Store
            Dim store As New Ext.Store()
            store1 = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "store1"
            BuildStore1AjaxEventConfig(store.AjaxEventConfig)
            BuildStore1Reader(store.Reader)
            Return store
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStore2AjaxEventConfig(ByVal ctrl As Ext.BaseAjaxEvent)
            ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Ext.BaseAjaxEvent), "Timeout"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore2FactNameField() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "FactName"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildStore2FactValueField() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "FactValue"
            field.Type = Ext.RecordFieldType.Date
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStore2Fields(ByVal ctrl As Ext.RecordFieldCollection)
            Dim nameField As Ext.RecordField = BuildStore2FactNameField()
            ctrl.Add(nameField)
            Dim valueField As Ext.RecordField = BuildStore2FactValueField()
            ctrl.Add(valueField)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore2JsonReader() As Ext.JsonReader
            Dim reader As New Ext.JsonReader()
            BuildStore2Fields(reader.Fields)
            Return reader
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStore2Reader(ByVal ctrl As Ext.ReaderCollection)
            Dim reader As Ext.JsonReader = BuildStore2JsonReader()
            ctrl.Add(reader)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStore2() As Ext.Store
            Dim store As New Ext.Store()
            store2 = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "store2"
            BuildStore2AjaxEventConfig(store.AjaxEventConfig)
            BuildStore2Reader(store.Reader)
            Return store
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrid1FactNameColumn() As Ext.Column
            Dim column As New Ext.Column()
            column.ColumnID = "FactName"
            column.DataIndex = "FactName"
            column.Header = "Name"
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrid1FactValueColumn() As Ext.Column
            Dim column As New Ext.Column()
            column.DataIndex = "FactValue"
            column.Header = "Value"
            column.Width = New System.Web.UI.WebControls.Unit(45.0R, System.Web.UI.WebControls.UnitType.Pixel)
            column.Align = Ext.Alignment.Left
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid1Columns(ByVal ctrl As Ext.ColumnCollection)
            Dim nameColumn As Ext.Column = BuildGrid1FactNameColumn()
            ctrl.Add(nameColumn)
            Dim valueColumn As Ext.Column = BuildGrid1FactValueColumn()
            ctrl.Add(valueColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGrid1ColumnModel(ByVal ctrl As Ext.ColumnModel)
            BuildGrid1Columns(ctrl.Columns)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid1RowSelectionModel() As Ext.RowSelectionModel
            Dim model As New Ext.RowSelectionModel()
            model.ApplyStyleSheetSkin(Me.Page)
            model.SingleSelect = True
            Return model
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid1SelectionModel(ByVal ctrl As Ext.SelectionModelCollection)
            Dim model As Ext.RowSelectionModel = BuildGrid1RowSelectionModel()
            ctrl.Add(model)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid1GridView() As Ext.GridView
            Dim view As New Ext.GridView()
            view.ApplyStyleSheetSkin(Me.Page)
            view.ForceFit = True
            view.ScrollOffset = 0
            Return view
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid1View(ByVal ctrl As Ext.GridViewCollection)
            Dim view As Ext.GridView = BuildGrid1GridView()
            ctrl.Add(view)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid1() As Ext.GridPanel
            Dim grid As New Ext.GridPanel()
            grid1 = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "grid1"
            grid.StoreID = "store1"
            grid.StripeRows = True
            grid.TrackMouseOver = True
            grid.AutoWidth = True
            grid.Height = New System.Web.UI.WebControls.Unit(148.0R, System.Web.UI.WebControls.UnitType.Pixel)
            grid.HideHeaders = True
            grid.Border = False
            grid.AutoExpandColumn = "FactName"
            grid.EnableHdMenu = False
            grid.BodyStyle = "padding:0"
            grid.AutoScroll = False
            BuildGrid1ColumnModel(grid.ColumnModel)
            BuildGrid1SelectionModel(grid.SelectionModel)
            BuildGrid1View(grid.View)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid1LayoutItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim grid As Ext.GridPanel = BuildGrid1()
            ctrl.Add(grid)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid1Layout() As Ext.FitLayout
            Dim layout As New Ext.FitLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildGrid1LayoutItems(layout.Items)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPortletGrid1Body(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 11)))
            Dim layout As Ext.FitLayout = BuildGrid1Layout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 10)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildPortletGrid1() As Ext.Portlet
            Dim portlet As New Ext.Portlet()
            portletGrid1 = portlet
            portlet.ApplyStyleSheetSkin(Me.Page)
            portlet.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildPortletGrid1Body))
            portlet.ID = "portletGrid1"
            portlet.Title = "Statistics"
            portlet.Hidden = True
            portlet.BodyStyle = "padding:0"
            Return portlet
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildStatisticsAnchorItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim portlet As Ext.Portlet = BuildPortletGrid1()
            ctrl.Add(portlet)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildStatisticsAnchor() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            BuildStatisticsAnchorItems(anchor.Items)
            Return anchor
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildChartWrapperBody(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 13) & "<div id=""summaryChartContent"">" & vbCrLf & New String(ControlChars.Tab, 13) & "</div>" & vbCrLf & New String(ControlChars.Tab, 12)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildChartWrapper() As Ext.Panel
            Dim panel As New Ext.Panel()
            chartWrapper = panel
            panel.TemplateControl = Me
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildChartWrapperBody))
            panel.ID = "chartWrapper"
            panel.Border = False
            panel.BodyStyle = "padding:0"
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPortletChartBody(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 11)))
            Dim panel As Ext.Panel = BuildChartWrapper()
            parser.AddParsedSubObject(panel)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 10)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildPortletChart() As Ext.Portlet
            Dim portlet As New Ext.Portlet()
            portletChart = portlet
            portlet.ApplyStyleSheetSkin(Me.Page)
            portlet.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildPortletChartBody))
            portlet.ID = "portletChart"
            portlet.Title = "Identity Match Types"
            portlet.Hidden = True
            portlet.BodyStyle = "padding:0"
            Return portlet
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildChartAnchorItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim portlet As Ext.Portlet = BuildPortletChart()
            ctrl.Add(portlet)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildChartAnchor() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            BuildChartAnchorItems(anchor.Items)
            Return anchor
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLeftAnchors(ByVal ctrl As Ext.AnchorCollection)
            Dim statisticsAnchor As Ext.Anchor = BuildStatisticsAnchor()
            ctrl.Add(statisticsAnchor)
            Dim chartAnchor As Ext.Anchor = BuildChartAnchor()
            ctrl.Add(chartAnchor)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLeftAnchorLayout() As Ext.AnchorLayout
            Dim layout As New Ext.AnchorLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildLeftAnchors(layout.Anchors)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLeftPortalColumnBody(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 7)))
            Dim layout As Ext.AnchorLayout = BuildLeftAnchorLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 6)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLeftPortalColumn() As Ext.PortalColumn
            Dim column As New Ext.PortalColumn()
            column.ApplyStyleSheetSkin(Me.Page)
            column.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildLeftPortalColumnBody))
            column.StyleSpec = "padding:8px 0 8px 8px"
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLeftLayoutColumnItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim column As Ext.PortalColumn = BuildLeftPortalColumn()
            ctrl.Add(column)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLeftLayoutColumn() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.50D
            BuildLeftLayoutColumnItems(column.Items)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrid2FactNameColumn() As Ext.Column
            Dim column As New Ext.Column()
            column.ColumnID = "FactName"
            column.DataIndex = "FactName"
            column.Header = "Endpoint Name"
            column.Width = New System.Web.UI.WebControls.Unit(50.0R, System.Web.UI.WebControls.UnitType.Pixel)
            column.Sortable = True
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrid2DateRenderer() As Ext.Renderer
            Dim renderer As New Ext.Renderer()
            renderer.Fn = "Ext.util.Format.DefaultDateRenderer"
            Return renderer
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildGrid2FactValueColumn() As Ext.Column
            Dim column As New Ext.Column()
            column.DataIndex = "FactValue"
            column.Header = "Last Searched"
            column.Width = New System.Web.UI.WebControls.Unit(150.0R, System.Web.UI.WebControls.UnitType.Pixel)
            column.Sortable = True
            column.Align = Ext.Alignment.Right
            Dim renderer As Ext.Renderer = BuildGrid2DateRenderer()
            column.Renderer = renderer
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid2Columns(ByVal ctrl As Ext.ColumnCollection)
            Dim nameColumn As Ext.Column = BuildGrid2FactNameColumn()
            ctrl.Add(nameColumn)
            Dim valueColumn As Ext.Column = BuildGrid2FactValueColumn()
            ctrl.Add(valueColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildGrid2ColumnModel(ByVal ctrl As Ext.ColumnModel)
            BuildGrid2Columns(ctrl.Columns)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid2RowSelectionModel() As Ext.RowSelectionModel
            Dim model As New Ext.RowSelectionModel()
            model.ApplyStyleSheetSkin(Me.Page)
            model.SingleSelect = True
            Return model
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid2SelectionModel(ByVal ctrl As Ext.SelectionModelCollection)
            Dim model As Ext.RowSelectionModel = BuildGrid2RowSelectionModel()
            ctrl.Add(model)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid2() As Ext.GridPanel
            Dim grid As New Ext.GridPanel()
            grid2 = grid
            grid.ApplyStyleSheetSkin(Me.Page)
            grid.ID = "grid2"
            grid.StoreID = "store2"
            grid.StripeRows = True
            grid.TrackMouseOver = True
            grid.AutoWidth = True
            grid.HideHeaders = False
            grid.Border = False
            grid.AutoExpandColumn = "FactName"
            grid.AutoScroll = True
            grid.EnableHdMenu = False
            grid.AutoHeight = False
            grid.BodyStyle = "padding:0"
            BuildGrid2ColumnModel(grid.ColumnModel)
            BuildGrid2SelectionModel(grid.SelectionModel)
            Return grid
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildGrid2LayoutItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim grid As Ext.GridPanel = BuildGrid2()
            ctrl.Add(grid)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildGrid2Layout() As Ext.FitLayout
            Dim layout As New Ext.FitLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildGrid2LayoutItems(layout.Items)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPortletGrid2Body(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 11)))
            Dim layout As Ext.FitLayout = BuildGrid2Layout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 10)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildPortletGrid2() As Ext.Portlet
            Dim portlet As New Ext.Portlet()
            portletGrid2 = portlet
            portlet.ApplyStyleSheetSkin(Me.Page)
            portlet.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildPortletGrid2Body))
            portlet.ID = "portletGrid2"
            portlet.Title = "Last Searched Time"
            portlet.Hidden = True
            portlet.BodyStyle = "padding:0"
            Return portlet
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLastSearchedAnchorItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim portlet As Ext.Portlet = BuildPortletGrid2()
            ctrl.Add(portlet)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildLastSearchedAnchor() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            BuildLastSearchedAnchorItems(anchor.Items)
            Return anchor
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRightAnchors(ByVal ctrl As Ext.AnchorCollection)
            Dim anchor As Ext.Anchor = BuildLastSearchedAnchor()
            ctrl.Add(anchor)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRightAnchorLayout() As Ext.AnchorLayout
            Dim layout As New Ext.AnchorLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildRightAnchors(layout.Anchors)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRightPortalColumnBody(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 7)))
            Dim layout As Ext.AnchorLayout = BuildRightAnchorLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 6)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRightPortalColumn() As Ext.PortalColumn
            Dim column As New Ext.PortalColumn()
            column.ApplyStyleSheetSkin(Me.Page)
            column.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildRightPortalColumnBody))
            column.StyleSpec = "padding:8px 8px 8px 8px"
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildRightLayoutColumnItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim column As Ext.PortalColumn = BuildRightPortalColumn()
            ctrl.Add(column)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildRightLayoutColumn() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.50D
            BuildRightLayoutColumnItems(column.Items)
            Return column
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildLayoutColumns(ByVal ctrl As Ext.LayoutColumnCollection)
            Dim leftColumn As Ext.LayoutColumn = BuildLeftLayoutColumn()
            ctrl.Add(leftColumn)
            Dim rightColumn As Ext.LayoutColumn = BuildRightLayoutColumn()
            ctrl.Add(rightColumn)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildColumnLayout() As Ext.ColumnLayout
            Dim layout As New Ext.ColumnLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildLayoutColumns(layout.Columns)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPortalBody(ByVal ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 3)))
            Dim layout As Ext.ColumnLayout = BuildColumnLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & New String(ControlChars.Tab, 2)))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildPortal() As Ext.Portal
            Dim portal As New Ext.Portal()
            portal.ApplyStyleSheetSkin(Me.Page)
            portal.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf BuildPortalBody))
            portal.Border = False
            Return portal
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildMainLayoutItems(ByVal ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim portal As Ext.Portal = BuildPortal()
            ctrl.Add(portal)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildMainLayout() As Ext.FitLayout
            Dim layout As New Ext.FitLayout()
            layout.ApplyStyleSheetSkin(Me.Page)
            BuildMainLayoutItems(layout.Items)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As controls_summary_ascx)
            Dim firstStore As Ext.Store = BuildStore1()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(firstStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim secondStore As Ext.Store = BuildStore2()
            parser.AddParsedSubObject(secondStore)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim layout As Ext.FitLayout = BuildMainLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
