Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_changepwddialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.ChangePwdDialog

    Private Shared __initialized As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/ChangePwdDialog.ascx"
        If Not __initialized Then
            __initialized = True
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

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControloldPasswordTextField() As Global.Coolite.Ext.Web.TextField
        Dim field As Global.Coolite.Ext.Web.TextField = New Global.Coolite.Ext.Web.TextField()
        oldPasswordTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "oldPasswordTextField"
        field.FieldLabel = "Old Password"
        field.AllowBlank = False
        field.InputType = Global.Coolite.Ext.Web.InputType.Password
        Return field
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim field As Global.Coolite.Ext.Web.TextField = Me.__BuildControloldPasswordTextField()
        __ctrl.Add(field)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As Global.Coolite.Ext.Web.Anchor = New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        Me.__BuildControl__control6(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlpasswordTextField() As Global.Coolite.Ext.Web.TextField
        Dim field As Global.Coolite.Ext.Web.TextField = New Global.Coolite.Ext.Web.TextField()
        passwordTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "passwordTextField"
        field.FieldLabel = "New Password"
        field.AllowBlank = False
        field.InputType = Global.Coolite.Ext.Web.InputType.Password
        Return field
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim field As Global.Coolite.Ext.Web.TextField = Me.__BuildControlpasswordTextField()
        __ctrl.Add(field)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As Global.Coolite.Ext.Web.Anchor = New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        Me.__BuildControl__control8(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlconfirmPasswordTextField() As Global.Coolite.Ext.Web.TextField
        Dim field As Global.Coolite.Ext.Web.TextField = New Global.Coolite.Ext.Web.TextField()
        confirmPasswordTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "confirmPasswordTextField"
        field.FieldLabel = "Confirm Password"
        field.AllowBlank = False
        field.InputType = Global.Coolite.Ext.Web.InputType.Password
        Return field
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim field As Global.Coolite.Ext.Web.TextField = Me.__BuildControlconfirmPasswordTextField()
        __ctrl.Add(field)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As Global.Coolite.Ext.Web.Anchor = New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        Me.__BuildControl__control10(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Global.Coolite.Ext.Web.AnchorCollection)
        Dim oldPasswordAnchor As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control5()
        __ctrl.Add(oldPasswordAnchor)
        Dim passwordAnchor As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control7()
        __ctrl.Add(passwordAnchor)
        Dim confirmAnchor As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control9()
        __ctrl.Add(confirmAnchor)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.FormLayout
        Dim layout As Global.Coolite.Ext.Web.FormLayout = New Global.Coolite.Ext.Web.FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control4(layout.Anchors)
        Return layout
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Global.Coolite.Ext.Web.FormLayout = Me.__BuildControl__control3()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As Global.Coolite.Ext.Web.GenericPlugin
        Dim plugin As Global.Coolite.Ext.Web.GenericPlugin = New Global.Coolite.Ext.Web.GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim plugin As Global.Coolite.Ext.Web.GenericPlugin = Me.__BuildControl__control12()
        __ctrl.Add(plugin)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As Global.Coolite.Ext.Web.Parameter = New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "user"
        parameter.Value = "$n().Settings.Users.getSelectedData().Name"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim parameter As Global.Coolite.Ext.Web.Parameter = Me.__BuildControl__control18()
        __ctrl.Add(parameter)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "$n().Settings.Users.onChangePasswordDone(result, false)"
        __ctrl.Success = "$n().Settings.Users.onChangePasswordDone(result, true)"
        Me.__BuildControl__control16(__ctrl.EventMask)
        Me.__BuildControl__control17(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonAjaxEvents)
        Me.__BuildControl__control15(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "return Melviza.SettingsUsersPage.validateChangePassword()"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control20(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
        Dim changeButton As Global.Coolite.Ext.Web.Button = New Global.Coolite.Ext.Web.Button()
        okButton = changeButton
        changeButton.ApplyStyleSheetSkin(Me.Page)
        changeButton.ID = "okButton"
        changeButton.Text = "Change"
        Me.__BuildControl__control14(changeButton.AjaxEvents)
        Me.__BuildControl__control19(changeButton.Listeners)
        Return changeButton
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Settings.Users.hideChangePassword()"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control23(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As Global.Coolite.Ext.Web.Button
        Dim cancelButton As Global.Coolite.Ext.Web.Button = New Global.Coolite.Ext.Web.Button()
        cancelButton.ApplyStyleSheetSkin(Me.Page)
        cancelButton.Text = "Cancel"
        Me.__BuildControl__control22(cancelButton.Listeners)
        Return cancelButton
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control13(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim changeButton As Global.Coolite.Ext.Web.Button = Me.__BuildControlokButton()
        __ctrl.Add(changeButton)
        Dim cancelButton As Global.Coolite.Ext.Web.Button = Me.__BuildControl__control21()
        __ctrl.Add(cancelButton)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
        Dim dialogWindow As Global.Coolite.Ext.Web.Window = New Global.Coolite.Ext.Web.Window()
        dialog = dialogWindow
        dialogWindow.ApplyStyleSheetSkin(Me.Page)
        dialogWindow.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        dialogWindow.ID = "dialog"
        dialogWindow.Title = "Change Password"
        dialogWindow.Width = New Global.System.Web.UI.WebControls.Unit(350.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        dialogWindow.AutoHeight = True
        dialogWindow.CenterOnLoad = True
        dialogWindow.ShowOnLoad = False
        dialogWindow.Modal = True
        dialogWindow.BodyStyle = "padding:10px"
        dialogWindow.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Left
        dialogWindow.Minimizable = False
        dialogWindow.IconCls = "iconChange"
        dialogWindow.DefaultButton = "#{okButton}"
        Me.__BuildControl__control11(dialogWindow.Plugins)
        Me.__BuildControl__control13(dialogWindow.Buttons)
        Return dialogWindow
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_changepwddialog_ascx)
        Dim dialogWindow As Global.Coolite.Ext.Web.Window = Me.__BuildControldialog()
        Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(dialogWindow)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
