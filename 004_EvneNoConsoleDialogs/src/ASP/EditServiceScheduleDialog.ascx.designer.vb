Imports EvneNo.Console.Dialogs
Imports System.Runtime.CompilerServices
Imports System.Web.UI
Imports Coolite.Ext.Web

Namespace Global.ASP
<CompilerGlobalScope()>
Public Class dialogs_editservicescheduledialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.EditServiceScheduleDialog

    Private Shared initialized As Boolean

    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/Dialogs/EditServiceScheduleDialog.ascx"
        If Not initialized Then
            initialized = True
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
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Function BuildNameRecordField() As RecordField
        Dim c As New RecordField()
        c.Name = "Name"
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildValueRecordField() As RecordField
        Dim c As New RecordField()
        c.Name = "Value"
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildReaderFields(ByVal ctrl As RecordFieldCollection)
        Dim c As RecordField = BuildNameRecordField()
        ctrl.Add(c)
        Dim d As RecordField = BuildValueRecordField()
        ctrl.Add(d)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildJsonReader() As JsonReader
        Dim c As New JsonReader()
        BuildReaderFields(c.Fields)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildStoreReaders(ByVal ctrl As ReaderCollection)
        Dim c As JsonReader = BuildJsonReader()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildJobTypesStore() As Store
        Dim c As New Store()
        jobTypesStore = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "jobTypesStore"
        BuildStoreReaders(c.Reader)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildJobTypeComboBox() As ComboBox
        Dim c As New ComboBox()
        jobTypeComboBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "jobTypeComboBox"
        c.StoreID = "jobTypesStore"
        c.ValueField = "Value"
        c.DisplayField = "Name"
        c.Editable = False
        c.FieldLabel = "Job Type"
        c.AllowBlank = False
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildJobTypeAnchorItems(ByVal ctrl As ItemsCollection(Of Component))
        Dim c As ComboBox = BuildJobTypeComboBox()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildJobTypeAnchor() As Anchor
        Dim c As New Anchor()
        c.Horizontal = "100%"
        BuildJobTypeAnchorItems(c.Items)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildSchedule() As dialogs_schedulecontrol_ascx
        Dim c As New dialogs_schedulecontrol_ascx()
        schedule = c
        c.InitializeAsUserControl(Me.Page)
        c.ID = "schedule"
        c.ParentJsPage = "$n().Settings.Service"
        c.ShowRepetition = True
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildSchedulePanelBody(ByVal ctrl As System.Web.UI.Control)
        Dim c As IParserAccessor = ctrl
        c.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim d As dialogs_schedulecontrol_ascx = BuildSchedule()
        c.AddParsedSubObject(d)
        c.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildSchedulePanel() As Panel
        Dim c As New Panel()
        c.ApplyStyleSheetSkin(Me.Page)
        c.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildSchedulePanelBody))
        c.Border = False
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildScheduleAnchorItems(ByVal ctrl As ItemsCollection(Of Component))
        Dim c As Panel = BuildSchedulePanel()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildScheduleAnchor() As Anchor
        Dim c As New Anchor()
        c.Horizontal = "100%"
        BuildScheduleAnchorItems(c.Items)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildFormAnchors(ByVal ctrl As AnchorCollection)
        Dim c As Anchor = BuildJobTypeAnchor()
        ctrl.Add(c)
        Dim d As Anchor = BuildScheduleAnchor()
        ctrl.Add(d)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildFormLayout() As FormLayout
        Dim c As New FormLayout()
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me.Page)
        c.LabelWidth = 60
        BuildFormAnchors(c.Anchors)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildDialogBody(ByVal ctrl As System.Web.UI.Control)
        Dim c As IParserAccessor = ctrl
        c.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
        Dim d As FormLayout = BuildFormLayout()
        c.AddParsedSubObject(d)
        c.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildDefaultButtonPlugin() As GenericPlugin
        Dim c As New GenericPlugin()
        c.ApplyStyleSheetSkin(Me.Page)
        c.InstanceOf = "Ext.ux.DefaultButton"
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildDialogPlugins(ByVal ctrl As PluginsCollection(Of Plugin))
        Dim c As GenericPlugin = BuildDefaultButtonPlugin()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildBeforeShowEventMask(ByVal ctrl As EventMask)
        ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildBeforeShowIdParameter() As Parameter
        Dim c As New Parameter()
        c.Name = "id"
        c.Value = "$n().Settings.Service.editId"
        c.Mode = ParameterMode.Raw
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildBeforeShowExtraParams(ByVal ctrl As ParameterCollection)
        Dim c As Parameter = BuildBeforeShowIdParameter()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildBeforeShowEvent(ByVal ctrl As ComponentAjaxEvent)
        ctrl.Failure = "showAjaxError(result)"
        BuildBeforeShowEventMask(ctrl.EventMask)
        BuildBeforeShowExtraParams(ctrl.ExtraParams)
        ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
        AddHandler ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildDialogAjaxEvents(ByVal ctrl As WindowAjaxEvents)
        BuildBeforeShowEvent(ctrl.BeforeShow)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildOkClickEventMask(ByVal ctrl As EventMask)
        ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildOkClickIdParameter() As Parameter
        Dim c As New Parameter()
        c.Name = "id"
        c.Value = "$n().Settings.Service.editId"
        c.Mode = ParameterMode.Raw
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildOkClickExtraParams(ByVal ctrl As ParameterCollection)
        Dim c As Parameter = BuildOkClickIdParameter()
        ctrl.Add(c)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildOkClickEvent(ByVal ctrl As ComponentAjaxEvent)
        ctrl.Failure = "$n().Settings.Service.onScheduleEditDone(result, false)"
        ctrl.Success = "$n().Settings.Service.onScheduleEditDone(result, true)"
        BuildOkClickEventMask(ctrl.EventMask)
        BuildOkClickExtraParams(ctrl.ExtraParams)
        ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.[Event], AddressOf MyBase.OkButtonOnClick
        AddHandler ctrl.[Event], AddressOf MyBase.OkButtonOnClick
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildOkButtonAjaxEvents(ByVal ctrl As ButtonAjaxEvents)
        BuildOkClickEvent(ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildOkClickListener(ByVal ctrl As ComponentListener)
        ctrl.Handler = "return $n().Settings.Service.onScheduleValidate();"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildOkButtonListeners(ByVal ctrl As ButtonListeners)
        BuildOkClickListener(ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildOkButton() As Button
        Dim c As New Button()
        okButton = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "okButton"
        c.Text = ""
        BuildOkButtonAjaxEvents(c.AjaxEvents)
        BuildOkButtonListeners(c.Listeners)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildCancelClickListener(ByVal ctrl As ComponentListener)
        ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <DebuggerNonUserCode()>
    Private Sub BuildCancelButtonListeners(ByVal ctrl As ButtonListeners)
        BuildCancelClickListener(ctrl.Click)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildCancelButton() As Button
        Dim c As New Button()
        c.ApplyStyleSheetSkin(Me.Page)
        c.Text = "Cancel"
        BuildCancelButtonListeners(c.Listeners)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildDialogButtons(ByVal ctrl As ItemsCollection(Of ButtonBase))
        Dim c As Button = BuildOkButton()
        ctrl.Add(c)
        Dim d As Button = BuildCancelButton()
        ctrl.Add(d)
    End Sub

    <DebuggerNonUserCode()>
    Private Function BuildDialog() As Window
        Dim c As New Window()
        dialog = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDialogBody))
        c.ID = "dialog"
        c.Title = ""
        c.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
        c.AutoHeight = True
        c.CenterOnLoad = True
        c.ShowOnLoad = False
        c.Modal = True
        c.BodyStyle = "padding:10px"
        c.ButtonAlign = Alignment.Left
        c.Minimizable = False
        c.IconCls = "iconScheduleEdit"
        c.DefaultButton = "#{okButton}"
        BuildDialogPlugins(c.Plugins)
        BuildDialogAjaxEvents(c.AjaxEvents)
        BuildDialogButtons(c.Buttons)
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildMode() As Hidden
        Dim c As New Hidden()
        mode = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "mode"
        Return c
    End Function

    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal ctrl As dialogs_editservicescheduledialog_ascx)
        Dim c As Store = BuildJobTypesStore()
        Dim d As IParserAccessor = ctrl
        d.AddParsedSubObject(c)
        d.AddParsedSubObject(New LiteralControl(vbCrLf))
        Dim e As Window = BuildDialog()
        d.AddParsedSubObject(e)
        d.AddParsedSubObject(New LiteralControl(vbCrLf))
        Dim f As Hidden = BuildMode()
        d.AddParsedSubObject(f)
        d.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
