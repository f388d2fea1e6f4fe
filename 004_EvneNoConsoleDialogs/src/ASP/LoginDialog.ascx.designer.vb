Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class dialogs_logindialog_ascx
    Inherits EvneNo.Console.Dialogs.LoginDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/LoginDialog.ascx"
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
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControluserNameTextField() As TextField
        Dim field As New TextField()
        userNameTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "userNameTextField"
        field.FieldLabel = "User Name"
        field.AllowBlank = False
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TextField = __BuildControluserNameTextField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As Anchor
        Dim anchorItem As New Anchor()
        anchorItem.Horizontal = "100%"
        __BuildControl__control6(anchorItem.Items)
        Return anchorItem
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpasswordTextField() As TextField
        Dim field As New TextField()
        passwordTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "passwordTextField"
        field.InputType = InputType.Password
        field.FieldLabel = "Password"
        field.AllowBlank = False
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TextField = __BuildControlpasswordTextField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Anchor
        Dim anchorItem As New Anchor()
        anchorItem.Horizontal = "100%"
        __BuildControl__control8(anchorItem.Items)
        Return anchorItem
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrememberCheckbox() As Checkbox
        Dim box As New Checkbox()
        rememberCheckbox = box
        box.ApplyStyleSheetSkin(Me.Page)
        box.ID = "rememberCheckbox"
        box.FieldLabel = "Remember"
        box.Visible = False
        box.Checked = False
        Return box
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control10(ByVal __ctrl As ItemsCollection(Of Component))
        Dim box As Checkbox = __BuildControlrememberCheckbox()
        __ctrl.Add(box)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As Anchor
        Dim anchorItem As New Anchor()
        __BuildControl__control10(anchorItem.Items)
        Return anchorItem
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As AnchorCollection)
        Dim userNameAnchor As Anchor = __BuildControl__control5()
        __ctrl.Add(userNameAnchor)
        Dim passwordAnchor As Anchor = __BuildControl__control7()
        __ctrl.Add(passwordAnchor)
        Dim rememberAnchor As Anchor = __BuildControl__control9()
        __ctrl.Add(rememberAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As FormLayout
        Dim layout As New FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control4(layout.Anchors)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As FormLayout = __BuildControl__control3()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As GenericPlugin
        Dim plugin As New GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim plugin As GenericPlugin = __BuildControl__control12()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "return Melviza.LoginDialog.onAccept()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As ButtonListeners)
        __BuildControl__control15(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Msg = "Authenticating..."
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "Melviza.LoginDialog.onError(result)"
        __ctrl.Success = "reloadWindow()"
        __BuildControl__control18(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OkButtonClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OkButtonClick
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As ButtonAjaxEvents)
        __BuildControl__control17(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlokButton() As Button
        Dim btn As New Button()
        okButton = btn
        btn.ApplyStyleSheetSkin(Me.Page)
        btn.ID = "okButton"
        btn.Text = "Login"
        btn.Icon = Icon.Accept
        __BuildControl__control14(btn.Listeners)
        __BuildControl__control16(btn.AjaxEvents)
        Return btn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As ItemsCollection(Of ButtonBase))
        Dim btn As Button = __BuildControlokButton()
        __ctrl.Add(btn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldialog() As Window
        Dim win As New Window()
        dialog = win
        win.ApplyStyleSheetSkin(Me.Page)
        win.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control2))
        win.ID = "dialog"
        win.Closable = False
        win.Resizable = False
        win.Height = New System.Web.UI.WebControls.Unit(150.0R, System.Web.UI.WebControls.UnitType.Pixel)
        win.Icon = CType(1033, Icon)
        win.Title = "Login"
        win.Draggable = False
        win.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
        win.BodyStyle = "padding:5px;"
        win.DefaultButton = "#{okButton}"
        win.CenterOnLoad = True
        win.ShowOnLoad = False
        __BuildControl__control11(win.Plugins)
        __BuildControl__control13(win.Buttons)
        Return win
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_logindialog_ascx)
        Dim win As Window = __BuildControldialog()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(win)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
