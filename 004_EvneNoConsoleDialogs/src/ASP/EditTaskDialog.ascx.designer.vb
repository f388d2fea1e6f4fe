Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports Ext = Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_edittaskdialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.EditTaskDialog

    Private Shared __initialized As Boolean

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/EditTaskDialog.ascx"
        If Not dialogs_edittaskdialog_ascx.__initialized Then
            dialogs_edittaskdialog_ascx.__initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property

    <DebuggerNonUserCode()> _
    Private Function __BuildControlnameTextField() As Ext.TextField
        Dim textField As New Ext.TextField()
        nameTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "nameTextField"
        textField.AllowBlank = False
        textField.FieldLabel = "Name"
        Return textField
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
        Dim textField As Ext.TextField = __BuildControlnameTextField()
        __ctrl.Add(textField)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Ext.Anchor
        Dim anchor As New Ext.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control6(anchor.Items)
        Return anchor
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlschedule() As dialogs_schedulecontrol_ascx
        Dim scheduleControl As New dialogs_schedulecontrol_ascx()
        schedule = scheduleControl
        scheduleControl.InitializeAsUserControl(Me.Page)
        scheduleControl.ID = "schedule"
        scheduleControl.ParentJsPage = "$n().Management.Tasks"
        Return scheduleControl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim scheduleControl As dialogs_schedulecontrol_ascx = __BuildControlschedule()
        parser.AddParsedSubObject(scheduleControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As Ext.Panel
        Dim panel As New Ext.Panel()
        panel.ApplyStyleSheetSkin(Me.Page)
        panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control10))
        panel.Border = False
        Return panel
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
        Dim panel As Ext.Panel = __BuildControl__control9()
        __ctrl.Add(panel)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As Ext.Anchor
        Dim anchor As New Ext.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control8(anchor.Items)
        Return anchor
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltaskSettings() As dialogs_tasksettings_ascx
        Dim settingsControl As New dialogs_tasksettings_ascx()
        taskSettings = settingsControl
        settingsControl.InitializeAsUserControl(Me.Page)
        settingsControl.ID = "taskSettings"
        Return settingsControl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim settingsControl As dialogs_tasksettings_ascx = __BuildControltaskSettings()
        parser.AddParsedSubObject(settingsControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As Ext.Panel
        Dim panel As New Ext.Panel()
        panel.ApplyStyleSheetSkin(Me.Page)
        panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control14))
        panel.Border = False
        Return panel
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
        Dim panel As Ext.Panel = __BuildControl__control13()
        __ctrl.Add(panel)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As Ext.Anchor
        Dim anchor As New Ext.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control12(anchor.Items)
        Return anchor
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Ext.AnchorCollection)
        Dim nameAnchor As Ext.Anchor = __BuildControl__control5()
        __ctrl.Add(nameAnchor)
        Dim scheduleAnchor As Ext.Anchor = __BuildControl__control7()
        __ctrl.Add(scheduleAnchor)
        Dim settingsAnchor As Ext.Anchor = __BuildControl__control11()
        __ctrl.Add(settingsAnchor)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Ext.FormLayout
        Dim layout As New Ext.FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        layout.LabelWidth = 60
        __BuildControl__control4(layout.Anchors)
        Return layout
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Ext.FormLayout = __BuildControl__control3()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As Ext.GenericPlugin
        Dim plugin As New Ext.GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Ext.PluginsCollection(Of Ext.Plugin))
        Dim plugin As Ext.GenericPlugin = __BuildControl__control16()
        __ctrl.Add(plugin)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As Ext.Parameter
        Dim parameter As New Ext.Parameter()
        parameter.Name = "editId"
        parameter.Value = "$n().Management.Tasks.editId"
        parameter.Mode = Ext.ParameterMode.Raw
        Return parameter
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Ext.ParameterCollection)
        Dim parameter As Ext.Parameter = __BuildControl__control20()
        __ctrl.Add(parameter)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control21(ByVal __ctrl As Ext.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Ext.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __BuildControl__control19(__ctrl.ExtraParams)
        __BuildControl__control21(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Ext.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
        AddHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Ext.WindowAjaxEvents)
        __BuildControl__control18(__ctrl.BeforeShow)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As Ext.Parameter
        Dim parameter As New Ext.Parameter()
        parameter.Name = "editId"
        parameter.Value = "$n().Management.Tasks.editId"
        parameter.Mode = Ext.ParameterMode.Raw
        Return parameter
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As Ext.Parameter
        Dim parameter As New Ext.Parameter()
        parameter.Name = "draft"
        parameter.Value = "$n().Management.isDraftMode()"
        parameter.Mode = Ext.ParameterMode.Raw
        Return parameter
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control25(ByVal __ctrl As Ext.ParameterCollection)
        Dim editIdParameter As Ext.Parameter = __BuildControl__control26()
        __ctrl.Add(editIdParameter)
        Dim draftParameter As Ext.Parameter = __BuildControl__control27()
        __ctrl.Add(draftParameter)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control28(ByVal __ctrl As Ext.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Ext.ComponentAjaxEvent)
        __ctrl.Success = "$n().Management.Tasks.onEditTaskDone(result, true)"
        __ctrl.Failure = "$n().Management.Tasks.onEditTaskDone(result, false)"
        __BuildControl__control25(__ctrl.ExtraParams)
        __BuildControl__control28(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Ext.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Ext.ButtonAjaxEvents)
        __BuildControl__control24(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control30(ByVal __ctrl As Ext.ComponentListener)
        __ctrl.Handler = "return $n().Management.Tasks.onValidateEditTask();"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control29(ByVal __ctrl As Ext.ButtonListeners)
        __BuildControl__control30(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlokButton() As Ext.Button
        Dim button As New Ext.Button()
        okButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "okButton"
        __BuildControl__control23(button.AjaxEvents)
        __BuildControl__control29(button.Listeners)
        Return button
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control33(ByVal __ctrl As Ext.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control32(ByVal __ctrl As Ext.ButtonListeners)
        __BuildControl__control33(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As Ext.Button
        Dim button As New Ext.Button()
        button.ApplyStyleSheetSkin(Me.Page)
        button.Text = "Cancel"
        __BuildControl__control32(button.Listeners)
        Return button
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Ext.ItemsCollection(Of Ext.ButtonBase))
        Dim okButtonControl As Ext.Button = __BuildControlokButton()
        __ctrl.Add(okButtonControl)
        Dim cancelButton As Ext.Button = __BuildControl__control31()
        __ctrl.Add(cancelButton)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControldialog() As Ext.Window
        Dim window As New Ext.Window()
        dialog = window
        window.ApplyStyleSheetSkin(Me.Page)
        window.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control2))
        window.ID = "dialog"
        window.Title = ""
        window.Width = New WebControls.Unit(350.0R, WebControls.UnitType.Pixel)
        window.AutoHeight = True
        window.CenterOnLoad = True
        window.ShowOnLoad = False
        window.Modal = True
        window.BodyStyle = "padding:10px"
        window.ButtonAlign = Ext.Alignment.Center
        window.Minimizable = False
        window.IconCls = "iconScheduleEdit"
        window.DefaultButton = "#{okButton}"
        __BuildControl__control15(window.Plugins)
        __BuildControl__control17(window.AjaxEvents)
        __BuildControl__control22(window.Buttons)
        Return window
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlmode() As Ext.Hidden
        Dim hidden As New Ext.Hidden()
        mode = hidden
        hidden.ApplyStyleSheetSkin(Me.Page)
        hidden.ID = "mode"
        Return hidden
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_edittaskdialog_ascx)
        Dim window As Ext.Window = __BuildControldialog()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(window)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        Dim hidden As Ext.Hidden = __BuildControlmode()
        parser.AddParsedSubObject(hidden)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
