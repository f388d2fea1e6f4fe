Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_scheduledayswindow_ascx
    Inherits Global.EvneNo.Console.Dialogs.ScheduleDaysWindow

    Private Shared initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/ScheduleDaysWindow.ascx"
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
    Private Function BuildDaysCheckboxGroup() As Global.Coolite.Ext.Web.CheckboxGroup
        Dim group As New Global.Coolite.Ext.Web.CheckboxGroup()
        daysCheckboxGroup = group
        group.TemplateControl = Me
        group.ApplyStyleSheetSkin(Me.Page)
        group.ID = "daysCheckboxGroup"
        Dim widths(6) As String
        widths(0) = "35"
        widths(1) = "35"
        widths(2) = "35"
        widths(3) = "35"
        widths(4) = "35"
        widths(5) = "35"
        widths(6) = "45"
        group.ColumnsWidths = widths
        group.Vertical = True
        Return group
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDaysFieldSetBody(ByVal ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim group As Global.Coolite.Ext.Web.CheckboxGroup = BuildDaysCheckboxGroup()
        parser.AddParsedSubObject(group)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildDaysFieldSet() As Global.Coolite.Ext.Web.FieldSet
        Dim fieldSet As New Global.Coolite.Ext.Web.FieldSet()
        daysFieldSet = fieldSet
        fieldSet.ApplyStyleSheetSkin(Me.Page)
        fieldSet.Body = New Global.System.Web.UI.CompiledTemplateBuilder(New Global.System.Web.UI.BuildTemplateMethod(AddressOf BuildDaysFieldSetBody))
        fieldSet.ID = "daysFieldSet"
        fieldSet.CheckboxToggle = True
        fieldSet.Title = "Only Selected"
        Return fieldSet
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildLayoutItems(ByVal ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim fieldSet As Global.Coolite.Ext.Web.FieldSet = BuildDaysFieldSet()
        ctrl.Add(fieldSet)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function BuildContainerLayout() As Global.Coolite.Ext.Web.ContainerLayout
        Dim layout As New Global.Coolite.Ext.Web.ContainerLayout()
        layout.TemplateControl = Me
        layout.ApplyStyleSheetSkin(Me.Page)
        BuildLayoutItems(layout.Items)
        Return layout
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildDialogBody(ByVal ctrl As Global.System.Web.UI.Control)
        Dim parser As Global.System.Web.UI.IParserAccessor = ctrl
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Global.Coolite.Ext.Web.ContainerLayout = BuildContainerLayout()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New Global.System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildOkClickListener(ByVal ctrl As Global.Coolite.Ext.Web.ComponentListener)
        ctrl.Handler = "Melviza.ScheduleControl.currentSchedule.onAcceptDays()"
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
        button.Text = "Accept"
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
        window.ShowOnLoad = False
        window.AutoHeight = True
        window.Width = New Global.System.Web.UI.WebControls.Unit(320.0R, Global.System.Web.UI.WebControls.UnitType.Pixel)
        window.Title = "Select Days"
        window.Modal = True
        window.DefaultButton = "#{okButton}"
        window.BodyStyle = "padding:10px"
        BuildDialogButtons(window.Buttons)
        Return window
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BuildControlTree(ByVal ctrl As dialogs_scheduledayswindow_ascx)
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
