Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web


Namespace Global.ASP

<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class dialogs_clientupdatedialog_ascx

    Inherits EvneNo.Console.Dialogs.ClientUpdateDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New
        Me.AppRelativeVirtualPath = "~/Dialogs/ClientUpdateDialog.ascx"
        If (dialogs_clientupdatedialog_ascx.__initialized = false) Then
            dialogs_clientupdatedialog_ascx.__initialized = true
        End If
    End Sub

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,System.Web.Profile.DefaultProfile) 
        End Get
    End Property
    
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,global_asax) 
        End Get
    End Property
    
    '''<summary>
    '''Build an instance of control [ComponentListener].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        '
        'Handler
        '
        __ctrl.Handler = "$n().Settings.Resources.setClientUpdate()"
    End Sub

    '''<summary>
    '''Build an instance of control [CheckboxListeners].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control7(ByVal __ctrl As Global.Coolite.Ext.Web.CheckboxListeners)
        Me.__BuildControl__control8(__ctrl.Check)
    End Sub

    '''<summary>
    '''Build an instance of control [Checkbox].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlnewVersionCheckBox() As Global.Coolite.Ext.Web.Checkbox
        Dim __ctrl As Global.Coolite.Ext.Web.Checkbox
        __ctrl = New Global.Coolite.Ext.Web.Checkbox
        Me.newVersionCheckBox = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "newVersionCheckBox"
        '
        'AutoWidth
        '
        __ctrl.AutoWidth = true
        '
        'FieldLabel
        '
        __ctrl.FieldLabel = "Version {0}"
        '
        'BoxLabel
        '
        __ctrl.BoxLabel = "Download Client"
        '
        'Listeners
        '
        Me.__BuildControl__control7(__ctrl.Listeners)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim checkbox1 As Global.Coolite.Ext.Web.Checkbox
        checkbox1 = Me.__BuildControlnewVersionCheckBox
        __ctrl.Add(checkbox1)
    End Sub

    '''<summary>
    '''Build an instance of control [Anchor].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control5() As Global.Coolite.Ext.Web.Anchor
        Dim __ctrl As Global.Coolite.Ext.Web.Anchor
        __ctrl = New Global.Coolite.Ext.Web.Anchor
        '
        'Horizontal
        '
        __ctrl.Horizontal = "95%"
        '
        'Items
        '
        Me.__BuildControl__control6(__ctrl.Items)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ComponentListener].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        '
        'Handler
        '
        __ctrl.Handler = "$n().Settings.Resources.setDatUpdate()"
    End Sub

    '''<summary>
    '''Build an instance of control [CheckboxListeners].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As Global.Coolite.Ext.Web.CheckboxListeners)
        Me.__BuildControl__control12(__ctrl.Check)
    End Sub

    '''<summary>
    '''Build an instance of control [Checkbox].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlnewDatCheckBox() As Global.Coolite.Ext.Web.Checkbox
        Dim __ctrl As Global.Coolite.Ext.Web.Checkbox
        __ctrl = New Global.Coolite.Ext.Web.Checkbox
        Me.newDatCheckBox = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "newDatCheckBox"
        '
        'AutoWidth
        '
        __ctrl.AutoWidth = true
        '
        'FieldLabel
        '
        __ctrl.FieldLabel = "Version {0}"
        '
        'BoxLabel
        '
        __ctrl.BoxLabel = "Download DAT"
        '
        'Listeners
        '
        Me.__BuildControl__control11(__ctrl.Listeners)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim checkbox1 As Global.Coolite.Ext.Web.Checkbox
        checkbox1 = Me.__BuildControlnewDatCheckBox
        __ctrl.Add(checkbox1)
    End Sub

    '''<summary>
    '''Build an instance of control [Anchor].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.Anchor
        Dim __ctrl As Global.Coolite.Ext.Web.Anchor
        __ctrl = New Global.Coolite.Ext.Web.Anchor
        '
        'Horizontal
        '
        __ctrl.Horizontal = "95%"
        '
        'Items
        '
        Me.__BuildControl__control10(__ctrl.Items)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [HyperLink].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlwhatsNewLink() As Global.Coolite.Ext.Web.HyperLink
        Dim __ctrl As Global.Coolite.Ext.Web.HyperLink
        __ctrl = New Global.Coolite.Ext.Web.HyperLink
        Me.whatsNewLink = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "whatsNewLink"
        '
        'FieldLabel
        '
        __ctrl.FieldLabel = "What's New"
        '
        'NavigateUrl
        '
        __ctrl.NavigateUrl = "http://www.vendor.example/Products/whatsnew.html"
        '
        'Target
        '
        __ctrl.Target = "blank"
        '
        'Text
        '
        __ctrl.Text = "Click here to see what's new in this version"
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim hyperLink1 As Global.Coolite.Ext.Web.HyperLink
        hyperLink1 = Me.__BuildControlwhatsNewLink
        __ctrl.Add(hyperLink1)
    End Sub

    '''<summary>
    '''Build an instance of control [Anchor].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control13() As Global.Coolite.Ext.Web.Anchor
        Dim __ctrl As Global.Coolite.Ext.Web.Anchor
        __ctrl = New Global.Coolite.Ext.Web.Anchor
        '
        'Horizontal
        '
        __ctrl.Horizontal = "95%"
        '
        'Items
        '
        Me.__BuildControl__control14(__ctrl.Items)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [AnchorCollection].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Global.Coolite.Ext.Web.AnchorCollection)
        Dim anchor1 As Global.Coolite.Ext.Web.Anchor
        anchor1 = Me.__BuildControl__control5
        __ctrl.Add(anchor1)
        Dim anchor2 As Global.Coolite.Ext.Web.Anchor
        anchor2 = Me.__BuildControl__control9
        __ctrl.Add(anchor2)
        Dim anchor3 As Global.Coolite.Ext.Web.Anchor
        anchor3 = Me.__BuildControl__control13
        __ctrl.Add(anchor3)
    End Sub

    '''<summary>
    '''Build an instance of control [FormLayout].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.FormLayout
        Dim __ctrl As Global.Coolite.Ext.Web.FormLayout
        __ctrl = New Global.Coolite.Ext.Web.FormLayout
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'Anchors
        '
        Me.__BuildControl__control4(__ctrl.Anchors)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [Body].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parserAccessor As System.Web.UI.IParserAccessor
        parserAccessor = CType(__ctrl,System.Web.UI.IParserAccessor)
        parserAccessor.AddParsedSubObject(New System.Web.UI.LiteralControl(ChrW(13) & ChrW(10) &  _
                    ChrW(9) & ChrW(9)))
        Dim formLayout1 As Global.Coolite.Ext.Web.FormLayout
        formLayout1 = Me.__BuildControl__control3
        parserAccessor.AddParsedSubObject(formLayout1)
        parserAccessor.AddParsedSubObject(New System.Web.UI.LiteralControl(ChrW(13) & ChrW(10) &  _
                    ChrW(9)))
    End Sub

    '''<summary>
    '''Build an instance of control [GenericPlugin].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control16() As Global.Coolite.Ext.Web.GenericPlugin
        Dim __ctrl As Global.Coolite.Ext.Web.GenericPlugin
        __ctrl = New Global.Coolite.Ext.Web.GenericPlugin
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'InstanceOf
        '
        __ctrl.InstanceOf = "Ext.ux.DefaultButton"
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [PluginsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim genericPlugin1 As Global.Coolite.Ext.Web.GenericPlugin
        genericPlugin1 = Me.__BuildControl__control16
        __ctrl.Add(genericPlugin1)
    End Sub

    '''<summary>
    '''Build an instance of control [Parameter].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control21() As Global.Coolite.Ext.Web.[Parameter]
        Dim __ctrl As Global.Coolite.Ext.Web.[Parameter]
        __ctrl = New Global.Coolite.Ext.Web.[Parameter]
        '
        'Name
        '
        __ctrl.Name = "updateClient"
        '
        'Value
        '
        __ctrl.Value = "$n().Settings.Resources.getClientUpdate()"
        '
        'Mode
        '
        __ctrl.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        '
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [Parameter].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control22() As Global.Coolite.Ext.Web.[Parameter]
        Dim __ctrl As Global.Coolite.Ext.Web.[Parameter]
        __ctrl = New Global.Coolite.Ext.Web.[Parameter]
        '
        'Name
        '
        __ctrl.Name = "updateDat"
        '
        'Value
        '
        __ctrl.Value = "$n().Settings.Resources.getDatUpdate()"
        '
        'Mode
        '
        __ctrl.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        '
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ParameterCollection].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim parameter1 As Global.Coolite.Ext.Web.[Parameter]
        parameter1 = Me.__BuildControl__control21
        __ctrl.Add(parameter1)
        Dim parameter2 As Global.Coolite.Ext.Web.[Parameter]
        parameter2 = Me.__BuildControl__control22
        __ctrl.Add(parameter2)
    End Sub

    '''<summary>
    '''Build an instance of control [EventMask].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        '
        'Target
        '
        __ctrl.Target = Global.Coolite.Ext.Web.MaskTarget.Page
        '
        '__ctrl
        '
        __ctrl.ShowMask = true
        '
        'Msg
        '
        __ctrl.Msg = "Working..."
    End Sub

    '''<summary>
    '''Build an instance of control [ComponentAjaxEvent].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        '
        'Success
        '
        __ctrl.Success = "$n().Settings.Resources.updatingComplete()"
        '
        'Failure
        '
        __ctrl.Failure = "showAjaxError(result,'Client Version Update')"
        '
        'ExtraParams
        '
        Me.__BuildControl__control20(__ctrl.ExtraParams)
        '
        'EventMask
        '
        Me.__BuildControl__control23(__ctrl.EventMask)
        '
        'Timeout
        '
        __ctrl.Timeout = CType(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"),Integer)
        AddHandler __ctrl.Event, New Global.Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf Me.OnUpdate)
    End Sub

    '''<summary>
    '''Build an instance of control [ButtonAjaxEvents].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonAjaxEvents)
        Me.__BuildControl__control19(__ctrl.Click)
    End Sub

    '''<summary>
    '''Build an instance of control [Button].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlupdateClientButton() As Global.Coolite.Ext.Web.Button
        Dim __ctrl As Global.Coolite.Ext.Web.Button
        __ctrl = New Global.Coolite.Ext.Web.Button
        Me.updateClientButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "updateClientButton"
        '
        'Text
        '
        __ctrl.Text = "Update"
        '
        'AjaxEvents
        '
        Me.__BuildControl__control18(__ctrl.AjaxEvents)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ComponentListener].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control25(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        '
        'Handler
        '
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    '''<summary>
    '''Build an instance of control [ButtonListeners].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control25(__ctrl.Click)
    End Sub

    '''<summary>
    '''Build an instance of control [Button].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlcancelButton() As Global.Coolite.Ext.Web.Button
        Dim __ctrl As Global.Coolite.Ext.Web.Button
        __ctrl = New Global.Coolite.Ext.Web.Button
        Me.cancelButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "cancelButton"
        '
        'Text
        '
        __ctrl.Text = "Cancel"
        '
        'Listeners
        '
        Me.__BuildControl__control24(__ctrl.Listeners)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim updateClientButton1 As Global.Coolite.Ext.Web.Button
        updateClientButton1 = Me.__BuildControlupdateClientButton
        __ctrl.Add(updateClientButton1)
        Dim cancelButton1 As Global.Coolite.Ext.Web.Button
        cancelButton1 = Me.__BuildControlcancelButton
        __ctrl.Add(cancelButton1)
    End Sub

    '''<summary>
    '''Build an instance of control [Window].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
        Dim __ctrl As Global.Coolite.Ext.Web.Window
        __ctrl = New Global.Coolite.Ext.Web.Window
        Me.dialog = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'Body
        '
        __ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(AddressOf Me.__BuildControl__control2)
        __ctrl.ID = "dialog"
        '
        'Title
        '
        __ctrl.Title = "Software Update"
        '
        'Width
        '
        __ctrl.Width = New System.Web.UI.WebControls.Unit(350, System.Web.UI.WebControls.UnitType.Pixel)
        '
        'AutoHeight
        '
        __ctrl.AutoHeight = true
        '
        'CenterOnLoad
        '
        __ctrl.CenterOnLoad = true
        '
        'ShowOnLoad
        '
        __ctrl.ShowOnLoad = false
        '
        'Modal
        '
        __ctrl.Modal = true
        '
        'BodyStyle
        '
        __ctrl.BodyStyle = "padding:10px"
        '
        'ButtonAlign
        '
        __ctrl.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Right
        '
        'Minimizable
        '
        __ctrl.Minimizable = false
        '
        'Icon
        '
        __ctrl.Icon = Global.Coolite.Ext.Web.Icon.ApplicationUpdate
        '
        'Resizable
        '
        __ctrl.Resizable = false
        '
        'DefaultButton
        '
        __ctrl.DefaultButton = "#{cancelButton}"
        '
        'Plugins
        '
        Me.__BuildControl__control15(__ctrl.Plugins)
        '
        'Buttons
        '
        Me.__BuildControl__control17(__ctrl.Buttons)
        Return __ctrl
    End Function

    '''<summary>
    '''BuildControlTree for class dialogs_clientupdatedialog_ascx.
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_clientupdatedialog_ascx)
        Dim window1 As Global.Coolite.Ext.Web.Window
        window1 = Me.__BuildControldialog
        Dim parserAccessor As System.Web.UI.IParserAccessor
        parserAccessor = CType(__ctrl,System.Web.UI.IParserAccessor)
        parserAccessor.AddParsedSubObject(window1)
        parserAccessor.AddParsedSubObject(New System.Web.UI.LiteralControl(ChrW(13) & ChrW(10)))
    End Sub

    '''<summary>
    '''FrameworkInitialize.
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize
        Me.__BuildControlTree(Me)
    End Sub

End Class
End Namespace
