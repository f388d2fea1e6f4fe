Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class controls_settingsad_ascx
    Inherits EvneNo.Console.Controls.SettingsAD

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/SettingsAD.ascx"
        If Not controls_settingsad_ascx.__initialized Then
            controls_settingsad_ascx.__initialized = True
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
            Return CType(Me.Context.Profile,System.Web.Profile.DefaultProfile)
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
            Return CType(Me.Context.ApplicationInstance,global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlpathTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        pathTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "pathTextField"
        textField.FieldLabel = "Path"
        textField.AllowBlank = False
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlpathTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control10(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControluserTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        userTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "userTextField"
        textField.FieldLabel = "User"
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControluserTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control12(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlpassTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        passTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "passTextField"
        textField.FieldLabel = "Password"
        textField.InputType = Coolite.Ext.Web.InputType.Password
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlpassTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control14(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlallowLdapTagsCheckBox() As Coolite.Ext.Web.Checkbox
        Dim checkBox As New Coolite.Ext.Web.Checkbox()
        allowLdapTagsCheckBox = checkBox
        checkBox.ApplyStyleSheetSkin(Me.Page)
        checkBox.ID = "allowLdapTagsCheckBox"
        checkBox.FieldLabel = "Allow LDAP Tags"
        Return checkBox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim checkBox As Coolite.Ext.Web.Checkbox = __BuildControlallowLdapTagsCheckBox()
        __ctrl.Add(checkBox)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        __BuildControl__control16(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlauthTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        authTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "authTextField"
        textField.FieldLabel = "Authentication Types"
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlauthTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control24(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcompRDNTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        compRDNTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "compRDNTextField"
        textField.FieldLabel = "Computers RDN"
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control26(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlcompRDNTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control26(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcomputerNameAttrTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        computerNameAttrTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "computerNameAttrTextField"
        textField.FieldLabel = "Computer Name Attribute"
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control28(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlcomputerNameAttrTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control28(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlouNameAttrTextField() As Coolite.Ext.Web.TextField
        Dim textField As New Coolite.Ext.Web.TextField()
        ouNameAttrTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "ouNameAttrTextField"
        textField.FieldLabel = "OU Name Attribute"
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control30(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlouNameAttrTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control29() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control30(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldeferOnEditCheckBox() As Coolite.Ext.Web.Checkbox
        Dim checkBox As New Coolite.Ext.Web.Checkbox()
        deferOnEditCheckBox = checkBox
        checkBox.ApplyStyleSheetSkin(Me.Page)
        checkBox.ID = "deferOnEditCheckBox"
        checkBox.FieldLabel = "Defer on Edit"
        Return checkBox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control32(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim checkBox As Coolite.Ext.Web.Checkbox = __BuildControldeferOnEditCheckBox()
        __ctrl.Add(checkBox)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        __BuildControl__control32(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim authAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control23()
        __ctrl.Add(authAnchor)
        Dim compRdnAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control25()
        __ctrl.Add(compRdnAnchor)
        Dim computerNameAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control27()
        __ctrl.Add(computerNameAnchor)
        Dim ouNameAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control29()
        __ctrl.Add(ouNameAnchor)
        Dim deferAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control31()
        __ctrl.Add(deferAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As Coolite.Ext.Web.FormLayout
        Dim formLayout As New Coolite.Ext.Web.FormLayout()
        formLayout.TemplateControl = Me
        formLayout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control22(formLayout.Anchors)
        Return formLayout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim formLayout As Coolite.Ext.Web.FormLayout = __BuildControl__control21()
        parser.AddParsedSubObject(formLayout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As Coolite.Ext.Web.Panel
        Dim tagsPanel As New Coolite.Ext.Web.Panel()
        tagsPanel.ApplyStyleSheetSkin(Me.Page)
        tagsPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control20))
        tagsPanel.FormGroup = True
        tagsPanel.AutoHeight = True
        tagsPanel.Title = "Tags Synchronization"
        tagsPanel.BodyStyle = "padding-top:10px;"
        Return tagsPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim tagsPanel As Coolite.Ext.Web.Panel = __BuildControl__control19()
        __ctrl.Add(tagsPanel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As Coolite.Ext.Web.Anchor
        Dim anchor As New Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control18(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim pathAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control9()
        __ctrl.Add(pathAnchor)
        Dim userAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control11()
        __ctrl.Add(userAnchor)
        Dim passAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control13()
        __ctrl.Add(passAnchor)
        Dim allowTagsAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control15()
        __ctrl.Add(allowTagsAnchor)
        Dim tagsAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control17()
        __ctrl.Add(tagsAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As Coolite.Ext.Web.FormLayout
        Dim formLayout As New Coolite.Ext.Web.FormLayout()
        formLayout.TemplateControl = Me
        formLayout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control8(formLayout.Anchors)
        Return formLayout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim formLayout As Coolite.Ext.Web.FormLayout = __BuildControl__control7()
        parser.AddParsedSubObject(formLayout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control36(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
        __ctrl.Msg = "Saving..."
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control35(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result, 'Saving was not successful')"
        __BuildControl__control36(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.SaveButtonOnClick)
        AddHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.SaveButtonOnClick)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control34(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
        __BuildControl__control35(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control38(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "return validateFields(#{pathTextField});"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control37(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control38(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveButton() As Coolite.Ext.Web.Button
        Dim button As New Coolite.Ext.Web.Button()
        saveButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "saveButton"
        button.Text = "Save"
        __BuildControl__control34(button.AjaxEvents)
        __BuildControl__control37(button.Listeners)
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control33(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ButtonBase))
        Dim button As Coolite.Ext.Web.Button = __BuildControlsaveButton()
        __ctrl.Add(button)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Coolite.Ext.Web.Panel
        Dim formPanel As New Coolite.Ext.Web.Panel()
        formPanel.ApplyStyleSheetSkin(Me.Page)
        formPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control6))
        formPanel.Width = New System.Web.UI.WebControls.Unit(400.0R, System.Web.UI.WebControls.UnitType.Pixel)
        formPanel.AutoHeight = True
        formPanel.Border = False
        formPanel.BodyStyle = "text-align:left;"
        __BuildControl__control33(formPanel.Buttons)
        Return formPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim formPanel As Coolite.Ext.Web.Panel = __BuildControl__control5()
        __ctrl.Add(formPanel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Coolite.Ext.Web.CenterLayout
        Dim centerLayout As New Coolite.Ext.Web.CenterLayout()
        centerLayout.TemplateControl = Me
        centerLayout.ApplyStyleSheetSkin(Me.Page)
        centerLayout.Cls = "paddingTop"
        __BuildControl__control4(centerLayout.Items)
        Return centerLayout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim centerLayout As Coolite.Ext.Web.CenterLayout = __BuildControl__control3()
        parser.AddParsedSubObject(centerLayout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control41(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
        __ctrl.Msg = "Loading..."
        __ctrl.Target = Coolite.Ext.Web.MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsADPanel}"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control40(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result, 'Data loading failed.')"
        __BuildControl__control41(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.PanelOnActivate)
        AddHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.PanelOnActivate)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control39(ByVal __ctrl As Coolite.Ext.Web.PanelAjaxEvents)
        __BuildControl__control40(__ctrl.Activate)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlpanel() As Coolite.Ext.Web.Panel
        Dim mainPanel As New Coolite.Ext.Web.Panel()
        panel = mainPanel
        mainPanel.ApplyStyleSheetSkin(Me.Page)
        mainPanel.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control2))
        mainPanel.ID = "panel"
        mainPanel.Border = False
        __BuildControl__control39(mainPanel.AjaxEvents)
        Return mainPanel
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As controls_settingsad_ascx)
        Dim mainPanel As Coolite.Ext.Web.Panel = __BuildControlpanel()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(mainPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
