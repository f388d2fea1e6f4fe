Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports Coolite.Ext.Web

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_settingsresources_ascx
    Inherits EvneNo.Console.Controls.SettingsResources

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/SettingsResources.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    Protected ReadOnly Property Profile As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlversionLabel() As Coolite.Ext.Web.Label
        Dim ctrl As New Coolite.Ext.Web.Label()
        versionLabel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "versionLabel"
        ctrl.Cls = "settingField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlinstallDateLabel() As Coolite.Ext.Web.Label
        Dim ctrl As New Coolite.Ext.Web.Label()
        installDateLabel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "installDateLabel"
        ctrl.Cls = "settingField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlVersionPanelBody(ByVal ctrl As Control)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "<div class=""settingItem"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""settingLabel"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Version:</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim versionLabelControl As Coolite.Ext.Web.Label = __BuildControlversionLabel()
        parser.AddParsedSubObject(versionLabelControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & "<div class=""settingItem"" style=""clear: both; padding-top: 0px"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""settingLabel"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Installed On:</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim installDateLabelControl As Coolite.Ext.Web.Label = __BuildControlinstallDateLabel()
        parser.AddParsedSubObject(installDateLabelControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlVersionPanel() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlVersionPanelBody))
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "EvneNo Enterprise Console Version"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlyourDefinitionsVersionLabel() As Coolite.Ext.Web.Label
        Dim ctrl As New Coolite.Ext.Web.Label()
        yourDefinitionsVersionLabel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "yourDefinitionsVersionLabel"
        ctrl.Cls = "settingField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateDefinitionsMask(ByVal ctrl As EventMask)
        ctrl.Target = MaskTarget.CustomTarget
        ctrl.CustomTarget = "#{settingsResourcesPanel}"
        ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateDefinitionsClick(ByVal ctrl As ComponentAjaxEvent)
        ctrl.Success = "showInfo('Definitions Update Complete','Definitions Update')"
        ctrl.Failure = "showAjaxError(result,'Definitions Update')"
        __BuildControlUpdateDefinitionsMask(ctrl.EventMask)
        ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.[Event], AddressOf MyBase.OnUpdateDefinitions
        AddHandler ctrl.[Event], AddressOf MyBase.OnUpdateDefinitions
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateDefinitionsAjaxEvents(ByVal ctrl As ButtonAjaxEvents)
        __BuildControlUpdateDefinitionsClick(ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlupdateDefinitions() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        updateDefinitions = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "updateDefinitions"
        ctrl.Text = "Check For Updates"
        __BuildControlUpdateDefinitionsAjaxEvents(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlDefinitionsPanelBody(ByVal ctrl As Control)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "<div class=""settingItem"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""settingLabel"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Version:</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim definitionsVersionLabelControl As Coolite.Ext.Web.Label = __BuildControlyourDefinitionsVersionLabel()
        parser.AddParsedSubObject(definitionsVersionLabelControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div style=""float: left"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim updateDefinitionsButton As Coolite.Ext.Web.Button = __BuildControlupdateDefinitions()
        parser.AddParsedSubObject(updateDefinitionsButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlDefinitionsPanel() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlDefinitionsPanelBody))
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "Policy Definitions"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlclientVersionLabel() As Coolite.Ext.Web.Label
        Dim ctrl As New Coolite.Ext.Web.Label()
        clientVersionLabel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "clientVersionLabel"
        ctrl.Cls = "settingField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldatVersionLabel() As Coolite.Ext.Web.Label
        Dim ctrl As New Coolite.Ext.Web.Label()
        datVersionLabel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "datVersionLabel"
        ctrl.Cls = "settingField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateSoftwareMask(ByVal ctrl As EventMask)
        ctrl.Target = MaskTarget.CustomTarget
        ctrl.CustomTarget = "#{settingsResourcesPanel}"
        ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateSoftwareClick(ByVal ctrl As ComponentAjaxEvent)
        ctrl.Success = "$n().Settings.Resources.onCheckUpdateComplete(result)"
        ctrl.Failure = "showAjaxError(result,'Software Version Update')"
        __BuildControlUpdateSoftwareMask(ctrl.EventMask)
        ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.[Event], AddressOf MyBase.OnCheckForUpdates
        AddHandler ctrl.[Event], AddressOf MyBase.OnCheckForUpdates
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlUpdateSoftwareAjaxEvents(ByVal ctrl As ButtonAjaxEvents)
        __BuildControlUpdateSoftwareClick(ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlupdateSoftwareVersionButton() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        updateSoftwareVersionButton = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "updateSoftwareVersionButton"
        ctrl.Text = "Check For Updates"
        __BuildControlUpdateSoftwareAjaxEvents(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlClientSoftwarePanelBody(ByVal ctrl As Control)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "<div class=""settingItem"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""settingLabel"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Version:</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim clientVersionLabelControl As Coolite.Ext.Web.Label = __BuildControlclientVersionLabel()
        parser.AddParsedSubObject(clientVersionLabelControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & "<div class=""settingItem"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""settingLabel"" style=""clear: both;"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "Dat Version:</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim datVersionLabelControl As Coolite.Ext.Web.Label = __BuildControldatVersionLabel()
        parser.AddParsedSubObject(datVersionLabelControl)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div style=""float: left"">" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim updateSoftwareButton As Coolite.Ext.Web.Button = __BuildControlupdateSoftwareVersionButton()
        parser.AddParsedSubObject(updateSoftwareButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab & vbTab & "</div>" &
            vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlClientSoftwarePanel() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlClientSoftwarePanelBody))
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "Client Software"
        ctrl.Hidden = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPanelBody(ByVal ctrl As Control)
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
        Dim versionPanel As Coolite.Ext.Web.Panel = __BuildControlVersionPanel()
        parser.AddParsedSubObject(versionPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
        Dim definitionsPanel As Coolite.Ext.Web.Panel = __BuildControlDefinitionsPanel()
        parser.AddParsedSubObject(definitionsPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
        Dim clientSoftwarePanel As Coolite.Ext.Web.Panel = __BuildControlClientSoftwarePanel()
        parser.AddParsedSubObject(clientSoftwarePanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPanelActivateMask(ByVal ctrl As EventMask)
        ctrl.ShowMask = True
        ctrl.Msg = "Loading..."
        ctrl.Target = MaskTarget.CustomTarget
        ctrl.CustomTarget = "#{settingsResourcesPanel}"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPanelActivate(ByVal ctrl As ComponentAjaxEvent)
        ctrl.Failure = "showAjaxError(result, 'Loading failed.')"
        __BuildControlPanelActivateMask(ctrl.EventMask)
        ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler ctrl.[Event], AddressOf MyBase.PanelOnActivate
        AddHandler ctrl.[Event], AddressOf MyBase.PanelOnActivate
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlPanelAjaxEvents(ByVal ctrl As PanelAjaxEvents)
        __BuildControlPanelActivate(ctrl.Activate)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpanel() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        panel = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPanelBody))
        ctrl.Border = False
        ctrl.ID = "panel"
        __BuildControlPanelAjaxEvents(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal ctrl As controls_settingsresources_ascx)
        Dim mainPanel As Coolite.Ext.Web.Panel = __BuildControlpanel()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(mainPanel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
