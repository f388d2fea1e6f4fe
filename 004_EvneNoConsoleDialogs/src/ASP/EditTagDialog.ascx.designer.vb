Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class dialogs_edittagdialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.EditTagDialog

    Private Shared __initialized As Boolean

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/EditTagDialog.ascx"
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

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Global.Coolite.Ext.Web.BaseAjaxEvent)
        __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control6() As Global.Coolite.Ext.Web.RecordField
        Dim field As New Global.Coolite.Ext.Web.RecordField()
        field.Name = "Name"
        Return field
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control7() As Global.Coolite.Ext.Web.RecordField
        Dim field As New Global.Coolite.Ext.Web.RecordField()
        field.Name = "Value"
        Return field
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control5(ByVal __ctrl As Global.Coolite.Ext.Web.RecordFieldCollection)
        Dim nameField As Global.Coolite.Ext.Web.RecordField = __BuildControl__control6()
        __ctrl.Add(nameField)
        Dim valueField As Global.Coolite.Ext.Web.RecordField = __BuildControl__control7()
        __ctrl.Add(valueField)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control4() As Global.Coolite.Ext.Web.JsonReader
        Dim reader As New Global.Coolite.Ext.Web.JsonReader()
        reader.ReaderID = "Value"
        __BuildControl__control5(reader.Fields)
        Return reader
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control3(ByVal __ctrl As Global.Coolite.Ext.Web.ReaderCollection)
        Dim reader As Global.Coolite.Ext.Web.JsonReader = __BuildControl__control4()
        __ctrl.Add(reader)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltypesStore() As Global.Coolite.Ext.Web.Store
        Dim store As New Global.Coolite.Ext.Web.Store()
        typesStore = store
        store.ApplyStyleSheetSkin(Me.Page)
        store.ID = "typesStore"
        __BuildControl__control2(store.AjaxEventConfig)
        __BuildControl__control3(store.Reader)
        Return store
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlnameTextField() As Global.Coolite.Ext.Web.TextField
        Dim textField As New Global.Coolite.Ext.Web.TextField()
        nameTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "nameTextField"
        textField.FieldLabel = "Tag Name"
        textField.AllowBlank = False
        Return textField
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim textField As Global.Coolite.Ext.Web.TextField = __BuildControlnameTextField()
        __ctrl.Add(textField)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control11() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control12(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Endpoints.onTagTypeChange(record)"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Global.Coolite.Ext.Web.ComboBoxListeners)
        __BuildControl__control16(__ctrl.Select)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltypeComboBox() As Global.Coolite.Ext.Web.ComboBox
        Dim comboBox As New Global.Coolite.Ext.Web.ComboBox()
        typeComboBox = comboBox
        comboBox.ApplyStyleSheetSkin(Me.Page)
        comboBox.ID = "typeComboBox"
        comboBox.FieldLabel = "Tag Type"
        comboBox.StoreID = "typesStore"
        comboBox.ValueField = "Value"
        comboBox.DisplayField = "Name"
        comboBox.Editable = False
        __BuildControl__control15(comboBox.Listeners)
        Return comboBox
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim comboBox As Global.Coolite.Ext.Web.ComboBox = __BuildControltypeComboBox()
        __ctrl.Add(comboBox)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control13() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control14(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlqueryTextField() As Global.Coolite.Ext.Web.TextField
        Dim textField As New Global.Coolite.Ext.Web.TextField()
        queryTextField = textField
        textField.ApplyStyleSheetSkin(Me.Page)
        textField.ID = "queryTextField"
        textField.FieldLabel = "Query"
        textField.AllowBlank = False
        Return textField
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim textField As Global.Coolite.Ext.Web.TextField = __BuildControlqueryTextField()
        __ctrl.Add(textField)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control17() As Global.Coolite.Ext.Web.Anchor
        Dim anchor As New Global.Coolite.Ext.Web.Anchor()
        anchor.Horizontal = "100%"
        __BuildControl__control18(anchor.Items)
        Return anchor
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.AnchorCollection)
        Dim nameAnchor As Global.Coolite.Ext.Web.Anchor = __BuildControl__control11()
        __ctrl.Add(nameAnchor)
        Dim typeAnchor As Global.Coolite.Ext.Web.Anchor = __BuildControl__control13()
        __ctrl.Add(typeAnchor)
        Dim queryAnchor As Global.Coolite.Ext.Web.Anchor = __BuildControl__control17()
        __ctrl.Add(queryAnchor)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.FormLayout
        Dim layout As New Global.Coolite.Ext.Web.FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control10(layout.Anchors)
        Return layout
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Global.Coolite.Ext.Web.FormLayout = __BuildControl__control9()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control20() As Global.Coolite.Ext.Web.GenericPlugin
        Dim plugin As New Global.Coolite.Ext.Web.GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim plugin As Global.Coolite.Ext.Web.GenericPlugin = __BuildControl__control20()
        __ctrl.Add(plugin)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control24() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "data"
        parameter.Value = "$n().Endpoints.getSelectedNodesIds()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim parameter As Global.Coolite.Ext.Web.Parameter = __BuildControl__control24()
        __ctrl.Add(parameter)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control25(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __BuildControl__control23(__ctrl.ExtraParams)
        __BuildControl__control25(__ctrl.EventMask)
        __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.Event, AddressOf MyBase.DialogOnBeforeShow
        AddHandler __ctrl.Event, AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control21(ByVal __ctrl As Global.Coolite.Ext.Web.WindowAjaxEvents)
        __BuildControl__control22(__ctrl.BeforeShow)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control29(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control31() As Global.Coolite.Ext.Web.Parameter
        Dim parameter As New Global.Coolite.Ext.Web.Parameter()
        parameter.Name = "data"
        parameter.Value = "$n().Endpoints.getSelectedNodesIds()"
        parameter.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return parameter
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control30(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim parameter As Global.Coolite.Ext.Web.Parameter = __BuildControl__control31()
        __ctrl.Add(parameter)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control28(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "$n().Endpoints.onEditTagDone(result, false)"
        __ctrl.Success = "$n().Endpoints.onEditTagDone(result, true)"
        __BuildControl__control29(__ctrl.EventMask)
        __BuildControl__control30(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(Global.System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.Event, AddressOf MyBase.OkButtonOnClick
        AddHandler __ctrl.Event, AddressOf MyBase.OkButtonOnClick
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control27(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonAjaxEvents)
        __BuildControl__control28(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control33(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "return $n().Endpoints.onValidateEditTag();"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control32(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control33(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
        Dim button As New Global.Coolite.Ext.Web.Button()
        okButton = button
        button.ApplyStyleSheetSkin(Me.Page)
        button.ID = "okButton"
        __BuildControl__control27(button.AjaxEvents)
        __BuildControl__control32(button.Listeners)
        Return button
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control36(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control35(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control36(__ctrl.Click)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control34() As Global.Coolite.Ext.Web.Button
        Dim button As New Global.Coolite.Ext.Web.Button()
        button.ApplyStyleSheetSkin(Me.Page)
        button.Text = "Cancel"
        __BuildControl__control35(button.Listeners)
        Return button
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control26(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim okButtonControl As Global.Coolite.Ext.Web.Button = __BuildControlokButton()
        __ctrl.Add(okButtonControl)
        Dim cancelButton As Global.Coolite.Ext.Web.Button = __BuildControl__control34()
        __ctrl.Add(cancelButton)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
        Dim dialogWindow As New Global.Coolite.Ext.Web.Window()
        dialog = dialogWindow
        dialogWindow.ApplyStyleSheetSkin(Me.Page)
        dialogWindow.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control8))
        dialogWindow.ID = "dialog"
        dialogWindow.Title = ""
        dialogWindow.Width = New Global.System.Web.UI.WebControls.Unit(300.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        dialogWindow.AutoHeight = True
        dialogWindow.CenterOnLoad = True
        dialogWindow.ShowOnLoad = False
        dialogWindow.Modal = True
        dialogWindow.BodyStyle = "padding:10px"
        dialogWindow.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Left
        dialogWindow.Minimizable = False
        dialogWindow.IconCls = "iconTagEdit"
        dialogWindow.DefaultButton = "#{okButton}"
        __BuildControl__control19(dialogWindow.Plugins)
        __BuildControl__control21(dialogWindow.AjaxEvents)
        __BuildControl__control26(dialogWindow.Buttons)
        Return dialogWindow
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlmode() As Global.Coolite.Ext.Web.Hidden
        Dim hiddenField As New Global.Coolite.Ext.Web.Hidden()
        mode = hiddenField
        hiddenField.ApplyStyleSheetSkin(Me.Page)
        hiddenField.ID = "mode"
        Return hiddenField
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_edittagdialog_ascx)
        Dim store As Global.Coolite.Ext.Web.Store = __BuildControltypesStore()
        Dim parser As Global.System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(store)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        Dim dialogWindow As Global.Coolite.Ext.Web.Window = __BuildControldialog()
        parser.AddParsedSubObject(dialogWindow)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
        Dim modeField As Global.Coolite.Ext.Web.Hidden = __BuildControlmode()
        parser.AddParsedSubObject(modeField)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
