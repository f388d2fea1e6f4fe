Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class dialogs_editpolicydialog_ascx
    Inherits EvneNo.Console.Dialogs.EditPolicyDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/EditPolicyDialog.ascx"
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
    Private Function __BuildControl__control5() As RecordField
        Dim field As New RecordField()
        field.Name = "ContainerType"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As RecordField
        Dim field As New RecordField()
        field.Name = "ContainerTypeValue"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As RecordFieldCollection)
        Dim typeField As RecordField = __BuildControl__control5()
        __ctrl.Add(typeField)
        Dim valueField As RecordField = __BuildControl__control6()
        __ctrl.Add(valueField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As JsonReader
        Dim reader As New JsonReader()
        __BuildControl__control4(reader.Fields)
        Return reader
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As ReaderCollection)
        Dim reader As JsonReader = __BuildControl__control3()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcontainerTypeStore() As Store
        Dim dataStore As New Store()
        containerTypeStore = dataStore
        dataStore.ApplyStyleSheetSkin(Me.Page)
        dataStore.ID = "containerTypeStore"
        dataStore.AutoLoad = True
        __BuildControl__control2(dataStore.Reader)
        Return dataStore
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlnameTextField() As TextField
        Dim field As New TextField()
        nameTextField = field
        field.ApplyStyleSheetSkin(Me.Page)
        field.ID = "nameTextField"
        field.FieldLabel = "Name"
        field.AllowBlank = False
        field.Vtype = "manual"
        field.VtypeText = "This policy name is already in use"
        Return field
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TextField = __BuildControlnameTextField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Anchor
        Dim anchorItem As New Anchor()
        anchorItem.Horizontal = "95%"
        __BuildControl__control11(anchorItem.Items)
        Return anchorItem
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcontainerTypeComboBox() As ComboBox
        Dim combo As New ComboBox()
        containerTypeComboBox = combo
        combo.ApplyStyleSheetSkin(Me.Page)
        combo.ID = "containerTypeComboBox"
        combo.StoreID = "containerTypeStore"
        combo.Editable = False
        combo.DisplayField = "ContainerType"
        combo.ValueField = "ContainerTypeValue"
        combo.FieldLabel = "Policy applies to"
        combo.ForceSelection = True
        combo.TypeAhead = False
        Return combo
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control13(ByVal __ctrl As ItemsCollection(Of Component))
        Dim combo As ComboBox = __BuildControlcontainerTypeComboBox()
        __ctrl.Add(combo)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As Anchor
        Dim anchorItem As New Anchor()
        anchorItem.Horizontal = "95%"
        __BuildControl__control13(anchorItem.Items)
        Return anchorItem
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As AnchorCollection)
        Dim nameAnchor As Anchor = __BuildControl__control10()
        __ctrl.Add(nameAnchor)
        Dim containerTypeAnchor As Anchor = __BuildControl__control12()
        __ctrl.Add(containerTypeAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As FormLayout
        Dim layout As New FormLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control9(layout.Anchors)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control7(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As FormLayout = __BuildControl__control8()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As GenericPlugin
        Dim plugin As New GenericPlugin()
        plugin.ApplyStyleSheetSkin(Me.Page)
        plugin.InstanceOf = "Ext.ux.DefaultButton"
        Return plugin
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As PluginsCollection(Of Plugin))
        Dim plugin As GenericPlugin = __BuildControl__control15()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As Parameter
        Dim param As New Parameter()
        param.Name = "priority"
        param.Value = "$n().Management.tree.getRootNode().childNodes.length + 1"
        param.Mode = ParameterMode.Raw
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As Parameter
        Dim param As New Parameter()
        param.Name = "policyRename"
        param.Value = "$n().Management.policyRename"
        param.Mode = ParameterMode.Raw
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As Parameter
        Dim param As New Parameter()
        param.Name = "policyId"
        param.Value = "$n().Management.getPolicyOriginalId()"
        param.Mode = ParameterMode.Raw
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As Parameter
        Dim param As New Parameter()
        param.Name = "containerType"
        param.Value = "#{containerTypeComboBox}.getValue()"
        param.Mode = ParameterMode.Raw
        Return param
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control19(ByVal __ctrl As ParameterCollection)
        Dim priorityParam As Parameter = __BuildControl__control20()
        __ctrl.Add(priorityParam)
        Dim renameParam As Parameter = __BuildControl__control21()
        __ctrl.Add(renameParam)
        Dim idParam As Parameter = __BuildControl__control22()
        __ctrl.Add(idParam)
        Dim containerTypeParam As Parameter = __BuildControl__control23()
        __ctrl.Add(containerTypeParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Success = "$n().Management.onAddNewPolicyDone(result, true)"
        __ctrl.Failure = "$n().Management.onAddNewPolicyDone(result, false)"
        __BuildControl__control19(__ctrl.ExtraParams)
        __BuildControl__control24(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OnOkButtonClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OnOkButtonClick
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As ButtonAjaxEvents)
        __BuildControl__control18(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "return validateFields(#{nameTextField})"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control25(ByVal __ctrl As ButtonListeners)
        __BuildControl__control26(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlokButton() As Button
        Dim btn As New Button()
        okButton = btn
        btn.ApplyStyleSheetSkin(Me.Page)
        btn.ID = "okButton"
        btn.Text = ""
        __BuildControl__control17(btn.AjaxEvents)
        __BuildControl__control25(btn.Listeners)
        Return btn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As ButtonListeners)
        __BuildControl__control29(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As Button
        Dim btn As New Button()
        btn.ApplyStyleSheetSkin(Me.Page)
        btn.Text = "Cancel"
        __BuildControl__control28(btn.Listeners)
        Return btn
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As ItemsCollection(Of ButtonBase))
        Dim okBtn As Button = __BuildControlokButton()
        __ctrl.Add(okBtn)
        Dim cancelBtn As Button = __BuildControl__control27()
        __ctrl.Add(cancelBtn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldialog() As Window
        Dim win As New Window()
        dialog = win
        win.ApplyStyleSheetSkin(Me.Page)
        win.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control7))
        win.ID = "dialog"
        win.Title = ""
        win.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
        win.AutoHeight = True
        win.CenterOnLoad = True
        win.ShowOnLoad = False
        win.Modal = True
        win.BodyStyle = "padding:10px"
        win.ButtonAlign = CType(0, Alignment)
        win.Minimizable = False
        win.Icon = CType(1362, Icon)
        win.Resizable = False
        win.DefaultButton = "#{okButton}"
        __BuildControl__control14(win.Plugins)
        __BuildControl__control16(win.Buttons)
        Return win
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_editpolicydialog_ascx)
        Dim dataStore As Store = __BuildControlcontainerTypeStore()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(dataStore)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim win As Window = __BuildControldialog()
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
