Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_exportscheduledialog_ascx
    Inherits EvneNo.Console.Dialogs.ExportScheduleDialog

    Private Shared __initialized As Boolean

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/ExportScheduleDialog.ascx"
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

    <DebuggerNonUserCode()> _
    Private Function __BuildControlschedule() As dialogs_schedulecontrol_ascx
        Dim ctrl As New dialogs_schedulecontrol_ascx()
        schedule = ctrl
        ctrl.InitializeAsUserControl(Me.Page)
        ctrl.ID = "schedule"
        ctrl.ParentJsPage = "Melviza.ExportDialog"
        ctrl.ShowRepetition = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim scheduleControl As dialogs_schedulecontrol_ascx = __BuildControlschedule()
        parser.AddParsedSubObject(scheduleControl)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control8))
        ctrl.Border = False
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim ctrl As Coolite.Ext.Web.Panel = __BuildControl__control7()
        __ctrl.Add(ctrl)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Coolite.Ext.Web.Anchor
        Dim ctrl As New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        __BuildControl__control6(ctrl.Items)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim ctrl As Coolite.Ext.Web.Anchor = __BuildControl__control5()
        __ctrl.Add(ctrl)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Coolite.Ext.Web.FormLayout
        Dim ctrl As New Coolite.Ext.Web.FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.LabelWidth = 60
        __BuildControl__control4(ctrl.Anchors)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.FormLayout = __BuildControl__control3()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As Coolite.Ext.Web.GenericPlugin
        Dim ctrl As New Coolite.Ext.Web.GenericPlugin()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.InstanceOf = "Ext.ux.DefaultButton"
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As Coolite.Ext.Web.PluginsCollection(Of Coolite.Ext.Web.Plugin))
        Dim ctrl As Coolite.Ext.Web.GenericPlugin = __BuildControl__control10()
        __ctrl.Add(ctrl)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control13(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As Coolite.Ext.Web.Parameter
        Dim ctrl As New Coolite.Ext.Web.Parameter()
        ctrl.Name = "clear"
        ctrl.Value = "!Melviza.ExportDialog.hasSchedule()"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Coolite.Ext.Web.ParameterCollection)
        Dim ctrl As Coolite.Ext.Web.Parameter = __BuildControl__control15()
        __ctrl.Add(ctrl)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __BuildControl__control13(__ctrl.EventMask)
        __BuildControl__control14(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
        AddHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As Coolite.Ext.Web.WindowAjaxEvents)
        __BuildControl__control12(__ctrl.BeforeShow)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __ctrl.Success = "Melviza.ExportDialog.onSchedule(result)"
        __BuildControl__control19(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
        __BuildControl__control18(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control21(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "return Melviza.ExportDialog.schedule.onValidate();"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control21(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlokButton() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        okButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "okButton"
        ctrl.Text = "Apply"
        __BuildControl__control17(ctrl.AjaxEvents)
        __BuildControl__control20(ctrl.Listeners)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control24(__ctrl.Click)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Text = "Cancel"
        __BuildControl__control23(ctrl.Listeners)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ButtonBase))
        Dim applyButton As Coolite.Ext.Web.Button = __BuildControlokButton()
        __ctrl.Add(applyButton)
        Dim cancelButton As Coolite.Ext.Web.Button = __BuildControl__control22()
        __ctrl.Add(cancelButton)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControldialog() As Coolite.Ext.Web.Window
        Dim ctrl As New Coolite.Ext.Web.Window()
        dialog = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control2))
        ctrl.ID = "dialog"
        ctrl.Title = "Edit Export Schedule"
        ctrl.Width = New System.Web.UI.WebControls.Unit(350.0, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.AutoHeight = True
        ctrl.CenterOnLoad = True
        ctrl.ShowOnLoad = False
        ctrl.Modal = True
        ctrl.BodyStyle = "padding:10px"
        ctrl.ButtonAlign = Coolite.Ext.Web.Alignment.Right
        ctrl.Minimizable = False
        ctrl.IconCls = "iconScheduleEdit"
        ctrl.DefaultButton = "#{okButton}"
        __BuildControl__control9(ctrl.Plugins)
        __BuildControl__control11(ctrl.AjaxEvents)
        __BuildControl__control16(ctrl.Buttons)
        Return ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_exportscheduledialog_ascx)
        Dim window As Coolite.Ext.Web.Window = __BuildControldialog()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(window)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
