Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports Ext = Coolite.Ext.Web

Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dialogs_searchnowdialog_ascx
        Inherits Global.EvneNo.Console.Dialogs.SearchNowDialog

        Private Shared initialized As Boolean

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/SearchNowDialog.ascx"
            If Not initialized Then
                initialized = True
            End If
        End Sub

        Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property

        Protected ReadOnly Property ApplicationInstance As global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function BuildTaskSettings() As dialogs_tasksettings_ascx
            Dim settings As New dialogs_tasksettings_ascx()
            taskSettings = settings
            settings.InitializeAsUserControl(Me.Page)
            settings.ID = "taskSettings"
            Return settings
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPanelBody(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim settings As dialogs_tasksettings_ascx = BuildTaskSettings()
            parser.AddParsedSubObject(settings)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildPanel() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildPanelBody))
            panel.Border = False
            Return panel
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildAnchorItems(items As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = BuildPanel()
            items.Add(panel)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildAnchor() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            BuildAnchorItems(anchor.Items)
            Return anchor
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildAnchors(anchors As Ext.AnchorCollection)
            Dim anchor As Ext.Anchor = BuildAnchor()
            anchors.Add(anchor)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildFormLayout() As Ext.FormLayout
            Dim layout As New Ext.FormLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.LabelWidth = 60
            BuildAnchors(layout.Anchors)
            Return layout
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildDialogBody(container As Control)
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
            Dim layout As Ext.FormLayout = BuildFormLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDefaultButtonPlugin() As Ext.GenericPlugin
            Dim plugin As New Ext.GenericPlugin()
            plugin.ApplyStyleSheetSkin(Me.Page)
            plugin.InstanceOf = "Ext.ux.DefaultButton"
            Return plugin
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildPlugins(plugins As Ext.PluginsCollection(Of Ext.Plugin))
            Dim plugin As Ext.GenericPlugin = BuildDefaultButtonPlugin()
            plugins.Add(plugin)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildBeforeShowListener(listener As Ext.ComponentListener)
            listener.Handler = ""
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildDialogListeners(listeners As Ext.WindowListeners)
            BuildBeforeShowListener(listeners.BeforeShow)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDataParameter() As Ext.Parameter
            Dim parameter As New Ext.Parameter()
            parameter.Name = "data"
            parameter.Value = "$n().Endpoints.getSelectedNodesIds()"
            parameter.Mode = Ext.ParameterMode.Raw
            Return parameter
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildExtraParams(parameters As Ext.ParameterCollection)
            Dim parameter As Ext.Parameter = BuildDataParameter()
            parameters.Add(parameter)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildEventMask(mask As Ext.EventMask)
            mask.ShowMask = True
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildOkClickEvent(ajaxEvent As Ext.ComponentAjaxEvent)
            ajaxEvent.Success = "showInfo('The endpoint has been scheduled for searching.')"
            ajaxEvent.Failure = "showAjaxError(result)"
            BuildExtraParams(ajaxEvent.ExtraParams)
            BuildEventMask(ajaxEvent.EventMask)
            ajaxEvent.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Ext.BaseAjaxEvent), "Timeout"))
            RemoveHandler ajaxEvent.Event, AddressOf OkButtonOnClick
            AddHandler ajaxEvent.Event, AddressOf OkButtonOnClick
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildOkButtonEvents(events As Ext.ButtonAjaxEvents)
            BuildOkClickEvent(events.Click)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildOkButton() As Ext.Button
            Dim button As New Ext.Button()
            okButton = button
            button.ApplyStyleSheetSkin(Me.Page)
            button.ID = "okButton"
            button.Text = "OK"
            BuildOkButtonEvents(button.AjaxEvents)
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildCancelClickListener(listener As Ext.ComponentListener)
            listener.Handler = "#{dialog}.hide()"
        End Sub

        <DebuggerNonUserCode()>
        Private Sub BuildCancelButtonListeners(listeners As Ext.ButtonListeners)
            BuildCancelClickListener(listeners.Click)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildCancelButton() As Ext.Button
            Dim button As New Ext.Button()
            button.ApplyStyleSheetSkin(Me.Page)
            button.Text = "Cancel"
            BuildCancelButtonListeners(button.Listeners)
            Return button
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildButtons(buttons As Ext.ItemsCollection(Of Ext.ButtonBase))
            Dim okButtonControl As Ext.Button = BuildOkButton()
            buttons.Add(okButtonControl)
            Dim cancelButton As Ext.Button = BuildCancelButton()
            buttons.Add(cancelButton)
        End Sub

        <DebuggerNonUserCode()>
        Private Function BuildDialog() As Ext.Window
            Dim window As New Ext.Window()
            dialog = window
            window.ApplyStyleSheetSkin(Me.Page)
            window.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDialogBody))
            window.ID = "dialog"
            window.Title = "Search Now"
            window.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
            window.AutoHeight = True
            window.CenterOnLoad = True
            window.ShowOnLoad = False
            window.Modal = True
            window.BodyStyle = "padding:10px"
            window.ButtonAlign = Ext.Alignment.Center
            window.Minimizable = False
            window.IconCls = "iconChange"
            window.DefaultButton = "#{okButton}"
            BuildPlugins(window.Plugins)
            BuildDialogListeners(window.Listeners)
            BuildButtons(window.Buttons)
            Return window
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ctrl As dialogs_searchnowdialog_ascx)
            Dim window As Ext.Window = BuildDialog()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(window)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub
    End Class
End Namespace
