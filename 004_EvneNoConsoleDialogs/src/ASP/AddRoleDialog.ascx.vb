' Builds the page controls for a modal "Add New Role" window: a form with one required name field,
' an Add button and a Cancel button. FrameworkInitialize starts the build, and each builder method
' creates one piece and hands it to the method that owns its parent collection. Three builders
' also store what they create in the inherited fields nameTextField, okButton and dialog. The
' window body is not built at once; a template builder calls __BuildControlDialogBody later. The
' Add button has a client click listener that returns the result of validateFields, plus an Ajax
' click event handled on the server by OkButtonOnClick.
Imports EvneNo.Console.Dialogs
Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class dialogs_addroledialog_ascx
        Inherits EvneNo.Console.Dialogs.AddRoleDialog

        ''' <summary>
        ''' Shared by every instance, so it becomes True on the first construction and stays True
        ''' for the rest of the application domain.
        ''' </summary>
        Private Shared __initialized As Boolean

        <DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/AddRoleDialog.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' Narrows the base Profile to DefaultProfile with CType, so a profile object of any other
        ''' reference type raises InvalidCastException here.
        ''' </summary>
        Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
            Get
                Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property

        ''' <summary>
        ''' Casts the running application object to Global_asax in the same way, failing if it has
        ''' any other type.
        ''' </summary>
        Protected Shadows ReadOnly Property ApplicationInstance() As Global_asax
            Get
                Return CType(Context.ApplicationInstance, Global_asax)
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Function __BuildControlnameTextField() As Coolite.Ext.Web.TextField
            Dim textField As New Coolite.Ext.Web.TextField()
            ' The inherited field is assigned as soon as the control exists, so base class code
            ' can reach the text field by name.
            nameTextField = textField
            textField.ApplyStyleSheetSkin(Me.Page)
            textField.ID = "nameTextField"
            textField.FieldLabel = "Role Name"
            ' With AllowBlank set to False, the client field treats an empty value as invalid.
            textField.AllowBlank = False
            Return textField
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlAnchorItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim textField As Coolite.Ext.Web.TextField = __BuildControlnameTextField()
            __ctrl.Add(textField)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlAnchor() As Coolite.Ext.Web.Anchor
            Dim anchor As New Coolite.Ext.Web.Anchor()
            ' "100%" makes the anchored text field stretch to the full width of the form.
            anchor.Horizontal = "100%"
            __BuildControlAnchorItems(anchor.Items)
            Return anchor
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlAnchors(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
            Dim anchor As Coolite.Ext.Web.Anchor = __BuildControlAnchor()
            __ctrl.Add(anchor)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlFormLayout() As Coolite.Ext.Web.FormLayout
            Dim layout As New Coolite.Ext.Web.FormLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            __BuildControlAnchors(layout.Anchors)
            Return layout
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlDialogBody(ByVal __ctrl As System.Web.UI.Control)
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' These whitespace literals sit on both sides of the layout as plain text children of
            ' the body container.
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim layout As Coolite.Ext.Web.FormLayout = __BuildControlFormLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlDefaultButtonPlugin() As Coolite.Ext.Web.GenericPlugin
            Dim plugin As New Coolite.Ext.Web.GenericPlugin()
            plugin.ApplyStyleSheetSkin(Me.Page)
            ' InstanceOf names the client-side class to create for this plugin. The window's
            ' DefaultButton property also points at the Add button.
            plugin.InstanceOf = "Ext.ux.DefaultButton"
            Return plugin
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlPlugins(ByVal __ctrl As Coolite.Ext.Web.PluginsCollection(Of Coolite.Ext.Web.Plugin))
            Dim plugin As Coolite.Ext.Web.GenericPlugin = __BuildControlDefaultButtonPlugin()
            __ctrl.Add(plugin)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlOkButtonEventMask(ByVal __ctrl As Coolite.Ext.Web.EventMask)
            ' Masks the button's area while its Ajax request is pending.
            __ctrl.ShowMask = True
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlOkButtonClickEvent(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
            ' Both outcomes call the same client function, and the boolean tells it whether the
            ' server call succeeded.
            __ctrl.Failure = "$n().Settings.Roles.onAddRoleDone(result, false)"
            __ctrl.Success = "$n().Settings.Roles.onAddRoleDone(result, true)"
            __BuildControlOkButtonEventMask(__ctrl.EventMask)
            ' The timeout comes from the CooliteAjaxTimeout appSetting, and CInt converts the
            ' string. For example, "30000" becomes 30000. A value that is not numeric throws
            ' InvalidCastException.
            __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
            ' Removing the handler before adding it leaves exactly one OkButtonOnClick
            ' subscription, even if this method runs again on the same event object. Removing a
            ' handler that was never attached does nothing.
            RemoveHandler __ctrl.Event, AddressOf OkButtonOnClick
            AddHandler __ctrl.Event, AddressOf OkButtonOnClick
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlOkButtonAjaxEvents(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
            __BuildControlOkButtonClickEvent(__ctrl.Click)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlOkButtonClickListener(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
            ' #{nameTextField} refers to the text field by its ID, and the handler returns
            ' whatever validateFields yields for it.
            __ctrl.Handler = "return validateFields(#{nameTextField})"
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlOkButtonListeners(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
            __BuildControlOkButtonClickListener(__ctrl.Click)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlokButton() As Coolite.Ext.Web.Button
            Dim button As New Coolite.Ext.Web.Button()
            okButton = button
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "okButton"
            button.Text = "Add"
            __BuildControlOkButtonAjaxEvents(button.AjaxEvents)
            __BuildControlOkButtonListeners(button.Listeners)
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlCancelButtonClickListener(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
            ' Cancel works only on the client by hiding the window. It raises no server event, and
            ' it gets no ID or field.
            __ctrl.Handler = "#{dialog}.hide()"
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlCancelButtonListeners(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
            __BuildControlCancelButtonClickListener(__ctrl.Click)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlCancelButton() As Coolite.Ext.Web.Button
            Dim button As New Coolite.Ext.Web.Button()
            button.ApplyStyleSheetSkin(Me.Page)
            button.Text = "Cancel"
            __BuildControlCancelButtonListeners(button.Listeners)
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlButtons(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ButtonBase))
            ' Add is placed before Cancel, and this collection order is the order in which the
            ' left-aligned buttons appear.
            Dim addButton As Coolite.Ext.Web.Button = __BuildControlokButton()
            __ctrl.Add(addButton)
            Dim cancelButton As Coolite.Ext.Web.Button = __BuildControlCancelButton()
            __ctrl.Add(cancelButton)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControldialog() As Coolite.Ext.Web.Window
            Dim dialogWindow As New Coolite.Ext.Web.Window()
            dialog = dialogWindow
            dialogWindow.ApplyStyleSheetSkin(Me.Page)
            ' The body is wrapped in a compiled template, so __BuildControlDialogBody runs when
            ' the window instantiates its body rather than now.
            dialogWindow.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlDialogBody))
            dialogWindow.ID = "dialog"
            dialogWindow.Title = "Add New Role"
            dialogWindow.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
            dialogWindow.AutoHeight = True
            dialogWindow.CenterOnLoad = True
            ' The window starts hidden, and client code must show it. Modal blocks the page behind
            ' it once it is visible.
            dialogWindow.ShowOnLoad = False
            dialogWindow.Modal = True
            dialogWindow.BodyStyle = "padding:10px"
            dialogWindow.ButtonAlign = Coolite.Ext.Web.Alignment.Left
            dialogWindow.Minimizable = False
            dialogWindow.Icon = Coolite.Ext.Web.Icon.Add
            ' Uses the same #{...} reference form to point at the Add button by its ID "okButton".
            dialogWindow.DefaultButton = "#{okButton}"
            __BuildControlPlugins(dialogWindow.Plugins)
            __BuildControlButtons(dialogWindow.Buttons)
            Return dialogWindow
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As dialogs_addroledialog_ascx)
            Dim dialogWindow As Coolite.Ext.Web.Window = __BuildControldialog()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            ' The window becomes a child of this control, followed by a line break literal.
            parser.AddParsedSubObject(dialogWindow)
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            ' The base initialization runs before the tree is built, so the base class setup is
            ' finished before any child is added.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub

    End Class

End Namespace
