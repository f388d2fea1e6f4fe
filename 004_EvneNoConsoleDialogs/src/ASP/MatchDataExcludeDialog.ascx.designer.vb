Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
    <Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dialogs_matchdataexcludedialog_ascx
        Inherits Global.EvneNo.Console.Dialogs.MatchDataExcludeDialog

        Private Shared __initialized As Boolean

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/MatchDataExcludeDialog.ascx"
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

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As RecordField
            Dim __ctrl As RecordField = New RecordField()
            __ctrl.Name = "Name"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As RecordField
            Dim __ctrl As RecordField = New RecordField()
            __ctrl.Name = "Value"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(ByVal __ctrl As RecordFieldCollection)
            Dim __ctrl1 As RecordField = Me.__BuildControl__control6()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As RecordField = Me.__BuildControl__control7()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As JsonReader
            Dim __ctrl As JsonReader = New JsonReader()
            __ctrl.ReaderID = "Value"
            Me.__BuildControl__control5(__ctrl.Fields)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(ByVal __ctrl As ReaderCollection)
            Dim __ctrl1 As JsonReader = Me.__BuildControl__control4()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlmatchTypesStore() As Store
            Dim __ctrl As Store = New Store()
            Me.matchTypesStore = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "matchTypesStore"
            Me.__BuildControl__control2(__ctrl.AjaxEventConfig)
            Me.__BuildControl__control3(__ctrl.Reader)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(ByVal __ctrl As BaseAjaxEvent)
            __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As RecordField
            Dim __ctrl As RecordField = New RecordField()
            __ctrl.Name = "Name"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As RecordField
            Dim __ctrl As RecordField = New RecordField()
            __ctrl.Name = "Value"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(ByVal __ctrl As RecordFieldCollection)
            Dim __ctrl1 As RecordField = Me.__BuildControl__control12()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As RecordField = Me.__BuildControl__control13()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As JsonReader
            Dim __ctrl As JsonReader = New JsonReader()
            __ctrl.ReaderID = "Value"
            Me.__BuildControl__control11(__ctrl.Fields)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As ReaderCollection)
            Dim __ctrl1 As JsonReader = Me.__BuildControl__control10()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControllocationFileTypesStore() As Store
            Dim __ctrl As Store = New Store()
            Me.locationFileTypesStore = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "locationFileTypesStore"
            Me.__BuildControl__control8(__ctrl.AjaxEventConfig)
            Me.__BuildControl__control9(__ctrl.Reader)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Text = "You may exclude the current match or location from future client data as well as all matching rows in the database. Additionally, you may use the asterisk (*) to match on partial match or location."
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As Label = Me.__BuildControl__control17()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As FieldSet
            Dim __ctrl As FieldSet = New FieldSet()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control16))
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlmatchRadio() As Radio
            Dim __ctrl As Radio = New Radio()
            Me.matchRadio = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "matchRadio"
            __ctrl.GroupName = "matchDataExclude"
            __ctrl.BoxLabel = "Match:"
            __ctrl.Checked = True
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control23(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As Radio = Me.__BuildControlmatchRadio()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.15D
            Me.__BuildControl__control23(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlmatchTextField() As TextField
            Dim __ctrl As TextField = New TextField()
            Me.matchTextField = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "matchTextField"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control25(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As TextField = Me.__BuildControlmatchTextField()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.85D
            Me.__BuildControl__control25(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(ByVal __ctrl As LayoutColumnCollection)
            Dim __ctrl1 As LayoutColumn = Me.__BuildControl__control22()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As LayoutColumn = Me.__BuildControl__control24()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As ColumnLayout
            Dim __ctrl As ColumnLayout = New ColumnLayout()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            Me.__BuildControl__control21(__ctrl.Columns)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As ColumnLayout = Me.__BuildControl__control20()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As Panel
            Dim __ctrl As Panel = New Panel()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control19))
            __ctrl.Border = False
            __ctrl.BodyStyle = "padding-bottom:10px"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Text = "Location Types:"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control30(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As Label = Me.__BuildControl__control31()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.2D
            Me.__BuildControl__control30(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllocationFileTypesMultiSelect() As MultiSelect
            Dim __ctrl As MultiSelect = New MultiSelect()
            Me.locationFileTypesMultiSelect = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "locationFileTypesMultiSelect"
            __ctrl.FieldLabel = "Location Types"
            __ctrl.Height = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(357.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.StoreID = "locationFileTypesStore"
            __ctrl.DisplayField = "Name"
            __ctrl.ValueField = "Value"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control33(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As MultiSelect = Me.__BuildControllocationFileTypesMultiSelect()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.8D
            Me.__BuildControl__control33(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control28(ByVal __ctrl As LayoutColumnCollection)
            Dim __ctrl1 As LayoutColumn = Me.__BuildControl__control29()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As LayoutColumn = Me.__BuildControl__control32()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As ColumnLayout
            Dim __ctrl As ColumnLayout = New ColumnLayout()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            Me.__BuildControl__control28(__ctrl.Columns)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control26(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As ColumnLayout = Me.__BuildControl__control27()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControllocationFileTypesPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.locationFileTypesPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control26))
            __ctrl.ID = "locationFileTypesPanel"
            __ctrl.Border = False
            __ctrl.BodyStyle = "padding-left:20px"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllocationRadio() As Radio
            Dim __ctrl As Radio = New Radio()
            Me.locationRadio = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "locationRadio"
            __ctrl.GroupName = "matchDataExclude"
            __ctrl.BoxLabel = "Location:"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control39(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As Radio = Me.__BuildControllocationRadio()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.15D
            Me.__BuildControl__control39(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control43(ByVal __ctrl As ComponentListener)
            __ctrl.Handler = "Melviza.MatchDataPage.ExclCtrl.onLocationChanged(el)"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control42(ByVal __ctrl As TextFieldListeners)
            Me.__BuildControl__control43(__ctrl.Change)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControllocationTextField() As TextField
            Dim __ctrl As TextField = New TextField()
            Me.locationTextField = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "locationTextField"
            Me.__BuildControl__control42(__ctrl.Listeners)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control41(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As TextField = Me.__BuildControllocationTextField()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.85D
            Me.__BuildControl__control41(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control37(ByVal __ctrl As LayoutColumnCollection)
            Dim __ctrl1 As LayoutColumn = Me.__BuildControl__control38()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As LayoutColumn = Me.__BuildControl__control40()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As ColumnLayout
            Dim __ctrl As ColumnLayout = New ColumnLayout()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            Me.__BuildControl__control37(__ctrl.Columns)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control35(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As ColumnLayout = Me.__BuildControl__control36()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As Panel
            Dim __ctrl As Panel = New Panel()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control35))
            __ctrl.Border = False
            __ctrl.BodyStyle = "padding-top:10px;padding-bottom:10px"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllocProcessedCheckbox() As Checkbox
            Dim __ctrl As Checkbox = New Checkbox()
            Me.locProcessedCheckbox = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "locProcessedCheckbox"
            __ctrl.BoxLabel = "Use post-processed location"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As Label
            Dim __ctrl As Label = New Label()
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Text = "Match Types:"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control50(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As Label = Me.__BuildControl__control51()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.2D
            Me.__BuildControl__control50(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlmatchTypesMultiSelect() As MultiSelect
            Dim __ctrl As MultiSelect = New MultiSelect()
            Me.matchTypesMultiSelect = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "matchTypesMultiSelect"
            __ctrl.Height = New Global.System.Web.UI.WebControls.Unit(100.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(357.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.StoreID = "matchTypesStore"
            __ctrl.DisplayField = "Name"
            __ctrl.ValueField = "Value"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control53(ByVal __ctrl As ItemsCollection(Of Component))
            Dim __ctrl1 As MultiSelect = Me.__BuildControlmatchTypesMultiSelect()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As LayoutColumn
            Dim __ctrl As LayoutColumn = New LayoutColumn()
            __ctrl.ColumnWidth = 0.8D
            Me.__BuildControl__control53(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control48(ByVal __ctrl As LayoutColumnCollection)
            Dim __ctrl1 As LayoutColumn = Me.__BuildControl__control49()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As LayoutColumn = Me.__BuildControl__control52()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As ColumnLayout
            Dim __ctrl As ColumnLayout = New ColumnLayout()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            Me.__BuildControl__control48(__ctrl.Columns)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control46(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As ColumnLayout = Me.__BuildControl__control47()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlmatchTypesPanel() As Panel
            Dim __ctrl As Panel = New Panel()
            Me.matchTypesPanel = __ctrl
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control46))
            __ctrl.ID = "matchTypesPanel"
            __ctrl.Border = False
            __ctrl.BodyStyle = "padding-top:10px"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control45(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl1 As Checkbox = Me.__BuildControllocProcessedCheckbox()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim __ctrl2 As Panel = Me.__BuildControlmatchTypesPanel()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As Panel
            Dim __ctrl As Panel = New Panel()
            __ctrl.TemplateControl = Me
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control45))
            __ctrl.Border = False
            __ctrl.BodyStyle = "padding-left:20px"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control14(ByVal __ctrl As Global.System.Web.UI.Control)
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim __ctrl1 As FieldSet = Me.__BuildControl__control15()
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim __ctrl2 As Panel = Me.__BuildControl__control18()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim __ctrl3 As Panel = Me.__BuildControllocationFileTypesPanel()
            __parser.AddParsedSubObject(__ctrl3)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim __ctrl4 As Panel = Me.__BuildControl__control34()
            __parser.AddParsedSubObject(__ctrl4)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim __ctrl5 As Panel = Me.__BuildControl__control44()
            __parser.AddParsedSubObject(__ctrl5)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control55() As GenericPlugin
            Dim __ctrl As GenericPlugin = New GenericPlugin()
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.InstanceOf = "Ext.ux.DefaultButton"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control54(ByVal __ctrl As PluginsCollection(Of Plugin))
            Dim __ctrl1 As GenericPlugin = Me.__BuildControl__control55()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control59() As Parameter
            Dim __ctrl As Parameter = New Parameter()
            __ctrl.Name = "data"
            __ctrl.Value = "Melviza.MatchDataPage.ExclCtrl.getData()"
            __ctrl.Mode = ParameterMode.Raw
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As Parameter
            Dim __ctrl As Parameter = New Parameter()
            __ctrl.Name = "isNew"
            __ctrl.Value = "Melviza.MatchDataPage.ExclCtrl.getIsNew()"
            __ctrl.Mode = ParameterMode.Raw
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control58(ByVal __ctrl As ParameterCollection)
            Dim __ctrl1 As Parameter = Me.__BuildControl__control59()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As Parameter = Me.__BuildControl__control60()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control61(ByVal __ctrl As EventMask)
            __ctrl.ShowMask = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control57(ByVal __ctrl As ComponentAjaxEvent)
            __ctrl.Failure = "showAjaxError(result)"
            __ctrl.Success = "Melviza.MatchDataPage.ExclCtrl.onDialogShown(result)"
            Me.__BuildControl__control58(__ctrl.ExtraParams)
            Me.__BuildControl__control61(__ctrl.EventMask)
            __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
            RemoveHandler __ctrl.[Event], AddressOf MyBase.DialogOnShow
            AddHandler __ctrl.[Event], AddressOf MyBase.DialogOnShow
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control56(ByVal __ctrl As WindowAjaxEvents)
            Me.__BuildControl__control57(__ctrl.BeforeShow)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlremoveCheckbox() As Checkbox
            Dim __ctrl As Checkbox = New Checkbox()
            Me.removeCheckbox = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "removeCheckbox"
            __ctrl.BoxLabel = "Remove existing matching rows from the database"
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control64(ByVal __ctrl As ItemsCollection(Of Observable))
            Dim __ctrl1 As Checkbox = Me.__BuildControlremoveCheckbox()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control63() As Toolbar
            Dim __ctrl As Toolbar = New Toolbar()
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            Me.__BuildControl__control64(__ctrl.Items)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control62(ByVal __ctrl As ToolbarCollection)
            Dim __ctrl1 As Toolbar = Me.__BuildControl__control63()
            __ctrl.Add(__ctrl1)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control69() As Parameter
            Dim __ctrl As Parameter = New Parameter()
            __ctrl.Name = "data"
            __ctrl.Value = "Melviza.MatchDataPage.ExclCtrl.getData()"
            __ctrl.Mode = ParameterMode.Raw
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control70() As Parameter
            Dim __ctrl As Parameter = New Parameter()
            __ctrl.Name = "isNew"
            __ctrl.Value = "Melviza.MatchDataPage.ExclCtrl.getIsNew()"
            __ctrl.Mode = ParameterMode.Raw
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control68(ByVal __ctrl As ParameterCollection)
            Dim __ctrl1 As Parameter = Me.__BuildControl__control69()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As Parameter = Me.__BuildControl__control70()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control71(ByVal __ctrl As EventMask)
            __ctrl.ShowMask = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control67(ByVal __ctrl As ComponentAjaxEvent)
            __ctrl.Success = "Melviza.MatchDataPage.ExclCtrl.onDone(result);"
            __ctrl.Failure = "showAjaxError(result)"
            Me.__BuildControl__control68(__ctrl.ExtraParams)
            Me.__BuildControl__control71(__ctrl.EventMask)
            __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
            RemoveHandler __ctrl.[Event], AddressOf MyBase.OnExclude
            AddHandler __ctrl.[Event], AddressOf MyBase.OnExclude
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control66(ByVal __ctrl As ButtonAjaxEvents)
            Me.__BuildControl__control67(__ctrl.Click)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlokButton() As Button
            Dim __ctrl As Button = New Button()
            Me.okButton = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.ID = "okButton"
            __ctrl.Text = "Exclude"
            Me.__BuildControl__control66(__ctrl.AjaxEvents)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control74(ByVal __ctrl As ComponentListener)
            __ctrl.Handler = "#{dialog}.hide()"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control73(ByVal __ctrl As ButtonListeners)
            Me.__BuildControl__control74(__ctrl.Click)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control72() As Button
            Dim __ctrl As Button = New Button()
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Text = "Cancel"
            Me.__BuildControl__control73(__ctrl.Listeners)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control65(ByVal __ctrl As ItemsCollection(Of ButtonBase))
            Dim __ctrl1 As Button = Me.__BuildControlokButton()
            __ctrl.Add(__ctrl1)
            Dim __ctrl2 As Button = Me.__BuildControl__control72()
            __ctrl.Add(__ctrl2)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControldialog() As Window
            Dim __ctrl As Window = New Window()
            Me.dialog = __ctrl
            __ctrl.ApplyStyleSheetSkin(Me.Page)
            __ctrl.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control14))
            __ctrl.ID = "dialog"
            __ctrl.Collapsible = True
            __ctrl.Icon = CType(482, Global.Coolite.Ext.Web.Icon)
            __ctrl.Title = "Exclude Rows from Import"
            __ctrl.Width = New Global.System.Web.UI.WebControls.Unit(500.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
            __ctrl.AutoHeight = True
            __ctrl.CenterOnLoad = True
            __ctrl.ShowOnLoad = False
            __ctrl.Modal = True
            __ctrl.BodyStyle = "padding:10px"
            __ctrl.ButtonAlign = CType(0, Global.Coolite.Ext.Web.Alignment)
            __ctrl.Minimizable = False
            __ctrl.DefaultButton = "#{okButton}"
            Me.__BuildControl__control54(__ctrl.Plugins)
            Me.__BuildControl__control56(__ctrl.AjaxEvents)
            Me.__BuildControl__control62(__ctrl.BottomBar)
            Me.__BuildControl__control65(__ctrl.Buttons)
            Return __ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As dialogs_matchdataexcludedialog_ascx)
            Dim __ctrl1 As Store = Me.__BuildControlmatchTypesStore()
            Dim __parser As Global.System.Web.UI.IParserAccessor = __ctrl
            __parser.AddParsedSubObject(__ctrl1)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            Dim __ctrl2 As Store = Me.__BuildControllocationFileTypesStore()
            __parser.AddParsedSubObject(__ctrl2)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
            Dim __ctrl3 As Window = Me.__BuildControldialog()
            __parser.AddParsedSubObject(__ctrl3)
            __parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
        End Sub
    End Class
End Namespace
