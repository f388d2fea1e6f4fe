Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_logdataexcludedialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.LogDataExcludeDialog

    Private Shared initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/LogDataExcludeDialog.ascx"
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

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildInfoLabel() As Global.Coolite.Ext.Web.Label
        Dim label As New Global.Coolite.Ext.Web.Label()
        label.TemplateControl = Me
        label.ApplyStyleSheetSkin(Me.Page)
        label.Text = "You may exclude the current message from future client data as well as all existing messages in the database. Additionally, you may use the asterisk (*) to match on partial messages."
        Return label
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildInfoFieldSetBody(ByVal ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim label As Global.Coolite.Ext.Web.Label = BuildInfoLabel()
        parser.AddParsedSubObject(label)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildInfoFieldSet() As Global.Coolite.Ext.Web.FieldSet
        Dim fieldSet As New Global.Coolite.Ext.Web.FieldSet()
        fieldSet.ApplyStyleSheetSkin(Me.Page)
        fieldSet.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf BuildInfoFieldSetBody))
        Return fieldSet
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildInfoAnchorItems(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim fieldSet As Global.Coolite.Ext.Web.FieldSet = BuildInfoFieldSet()
        ctrl.Add(fieldSet)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildInfoAnchor() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As New Global.Coolite.Ext.Web.Anchor()
        BuildInfoAnchorItems(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildMessageTextField() As Global.Coolite.Ext.Web.TextField
        Dim textField As New Global.Coolite.Ext.Web.TextField()
        messageTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "messageTextField"
        textField.FieldLabel = "Message to Exclude"
        textField.AllowBlank = False
        Return textField
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildMessageAnchorItems(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim textField As Global.Coolite.Ext.Web.TextField = BuildMessageTextField()
        ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildMessageAnchor() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        BuildMessageAnchorItems(anchor.Items)
        Return anchor
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildFormAnchors(ByVal ctrl As Global.Coolite.Ext.Web.AnchorCollection)
        Dim infoAnchor As Global.Coolite.Ext.Web.Anchor = BuildInfoAnchor()
        ctrl.Add(infoAnchor)
        Dim messageAnchor As Global.Coolite.Ext.Web.Anchor = BuildMessageAnchor()
        ctrl.Add(messageAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildFormLayout() As Global.Coolite.Ext.Web.FormLayout
        Dim layout As New Global.Coolite.Ext.Web.FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        layout.LabelWidth = 120
        BuildFormAnchors(layout.Anchors)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDialogBody(ByVal ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Global.Coolite.Ext.Web.FormLayout = BuildFormLayout()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildDefaultButtonPlugin() As Global.Coolite.Ext.Web.GenericPlugin
        Dim plugin As New Global.Coolite.Ext.Web.GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDialogPlugins(ByVal ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim plugin As Global.Coolite.Ext.Web.GenericPlugin = BuildDefaultButtonPlugin()
        ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildShowDataParameter() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "data"
        parameter.Value = "Melviza.LogDataPage.ExclCtrl.getData()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildShowIsNewParameter() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "isNew"
        parameter.Value = "Melviza.LogDataPage.ExclCtrl.getIsNew()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildShowExtraParams(ByVal ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim dataParameter As Global.Coolite.Ext.Web.Parameter = BuildShowDataParameter()
        ctrl.Add(dataParameter)
        Dim isNewParameter As Global.Coolite.Ext.Web.Parameter = BuildShowIsNewParameter()
        ctrl.Add(isNewParameter)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildShowEventMask(ByVal ctrl As Global.Coolite.Ext.Web.EventMask)
        ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildBeforeShowEvent(ByVal ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        ctrl.Failure = "showAjaxError(result)"
        BuildShowExtraParams(ctrl.ExtraParams)
        BuildShowEventMask(ctrl.EventMask)
        ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.Event, AddressOf MyBase.DialogOnShow
        AddHandler ctrl.Event, AddressOf MyBase.DialogOnShow
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDialogAjaxEvents(ByVal ctrl As Global.Coolite.Ext.Web.WindowAjaxEvents)
        BuildBeforeShowEvent(ctrl.BeforeShow)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildRemoveCheckbox() As Global.Coolite.Ext.Web.Checkbox
        Dim checkbox As New Global.Coolite.Ext.Web.Checkbox()
        removeCheckbox = checkbox
        checkbox.ApplyStyleSheetSkin(Me.Page)
        checkbox.ID = "removeCheckbox"
        checkbox.BoxLabel = "Also remove existing rows from the database"
        Return checkbox
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildToolbarItems(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Observable))
        Dim checkbox As Global.Coolite.Ext.Web.Checkbox = BuildRemoveCheckbox()
        ctrl.Add(checkbox)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildToolbar() As Global.Coolite.Ext.Web.Toolbar
        Dim toolbar As New Global.Coolite.Ext.Web.Toolbar()
        toolbar.ApplyStyleSheetSkin(Me.Page)
        BuildToolbarItems(toolbar.Items)
        Return toolbar
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildBottomBar(ByVal ctrl As Global.Coolite.Ext.Web.ToolbarCollection)
        Dim toolbar As Global.Coolite.Ext.Web.Toolbar = BuildToolbar()
        ctrl.Add(toolbar)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildExcludeDataParameter() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "data"
        parameter.Value = "Melviza.LogDataPage.ExclCtrl.getData()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildExcludeIsNewParameter() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "isNew"
        parameter.Value = "Melviza.LogDataPage.ExclCtrl.getIsNew()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildExcludeExtraParams(ByVal ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim dataParameter As Global.Coolite.Ext.Web.Parameter = BuildExcludeDataParameter()
        ctrl.Add(dataParameter)
        Dim isNewParameter As Global.Coolite.Ext.Web.Parameter = BuildExcludeIsNewParameter()
        ctrl.Add(isNewParameter)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildExcludeEventMask(ByVal ctrl As Global.Coolite.Ext.Web.EventMask)
        ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildExcludeClickEvent(ByVal ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        ctrl.Success = "Melviza.LogDataPage.ExclCtrl.onDone(result)"
        ctrl.Failure = "showAjaxError(result)"
        BuildExcludeExtraParams(ctrl.ExtraParams)
        BuildExcludeEventMask(ctrl.EventMask)
        ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.Event, AddressOf MyBase.OnExclude
        AddHandler ctrl.Event, AddressOf MyBase.OnExclude
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildOkButtonAjaxEvents(ByVal ctrl As Global.Coolite.Ext.Web.ButtonAjaxEvents)
        BuildExcludeClickEvent(ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildOkClickListener(ByVal ctrl As Global.Coolite.Ext.Web.ComponentListener)
        ctrl.Handler = "return validateFields(#{messageTextField});"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildOkButtonListeners(ByVal ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        BuildOkClickListener(ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildOkButton() As Global.Coolite.Ext.Web.Button
        Dim button As New Global.Coolite.Ext.Web.Button()
        okButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "okButton"
        button.Text = "Exclude"
        BuildOkButtonAjaxEvents(button.AjaxEvents)
        BuildOkButtonListeners(button.Listeners)
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildCancelClickListener(ByVal ctrl As Global.Coolite.Ext.Web.ComponentListener)
        ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildCancelButtonListeners(ByVal ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        BuildCancelClickListener(ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildCancelButton() As Global.Coolite.Ext.Web.Button
        Dim button As New Global.Coolite.Ext.Web.Button()
        button.ApplyStyleSheetSkin(Me.Page)
        button.Text = "Cancel"
        BuildCancelButtonListeners(button.Listeners)
        Return button
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDialogButtons(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim acceptButton As Global.Coolite.Ext.Web.Button = BuildOkButton()
        ctrl.Add(acceptButton)
        Dim cancelButton As Global.Coolite.Ext.Web.Button = BuildCancelButton()
        ctrl.Add(cancelButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildDialog() As Global.Coolite.Ext.Web.Window
        Dim window As New Global.Coolite.Ext.Web.Window()
        dialog = window
        window.ApplyStyleSheetSkin(Me.Page)
        window.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf BuildDialogBody))
        window.ID = "dialog"
        window.Collapsible = True
        window.Icon = Global.Coolite.Ext.Web.Icon.PageSide
        window.Title = "Exclude Rows from Import"
        window.Width = New Global.System.Web.UI.WebControls.Unit(520.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        window.AutoHeight = True
        window.CenterOnLoad = True
        window.ShowOnLoad = False
        window.Modal = True
        window.BodyStyle = "padding:10px"
        window.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Left
        window.Minimizable = False
        window.DefaultButton = "#{okButton}"
        BuildDialogPlugins(window.Plugins)
        BuildDialogAjaxEvents(window.AjaxEvents)
        BuildBottomBar(window.BottomBar)
        BuildDialogButtons(window.Buttons)
        Return window
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildControlTree(ByVal ctrl As dialogs_logdataexcludedialog_ascx)
        Dim window As Global.Coolite.Ext.Web.Window = BuildDialog()
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(window)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        BuildControlTree(Me)
    End Sub
End Class
End Namespace
