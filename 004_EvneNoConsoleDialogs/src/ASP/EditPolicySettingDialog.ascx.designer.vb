Imports EvneNo.Console.Dialogs
Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dialogs_editpolicysettingdialog_ascx
        Inherits Global.EvneNo.Console.Dialogs.EditPolicySettingDialog

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/EditPolicySettingDialog.ascx"
            If Not __initialized Then
                __initialized = True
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

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnameLabel() As Global.Coolite.Ext.Web.Label
            Dim c As New Global.Coolite.Ext.Web.Label()
            nameLabel = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "nameLabel"
            c.AutoWidth = False
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & StrDup(7, vbTab)))
            Dim d As Global.Coolite.Ext.Web.Label = __BuildControlnameLabel()
            c.AddParsedSubObject(d)
            ' The client script puts the setting's editor into this placeholder, found by its id.
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & StrDup(7, vbTab) & "<div id=""editPolicySettingsDialogPlaceholder"" style=""width: 100%"" class=""marginTop"">" & vbCrLf & StrDup(7, vbTab) & "</div>" & vbCrLf & StrDup(6, vbTab)))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As Global.Coolite.Ext.Web.Tab
            Dim c As New Global.Coolite.Ext.Web.Tab()
            c.ApplyStyleSheetSkin(Me.Page)
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control6))
            c.Title = "Setting"
            c.BodyStyle = "padding:10px"
            c.AutoScroll = True
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As Global.Coolite.Ext.Web.ConfigItem
            Dim c As New Global.Coolite.Ext.Web.ConfigItem()
            c.Name = "width"
            c.Value = "75%"
            c.Mode = Global.Coolite.Ext.Web.ParameterMode.Value
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(__ctrl As Global.Coolite.Ext.Web.ConfigItemCollection)
            Dim c As Global.Coolite.Ext.Web.ConfigItem = __BuildControl__control11()
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlexplanationHtmlEditor() As Global.Coolite.Ext.Web.HtmlEditor
            Dim c As New Global.Coolite.Ext.Web.HtmlEditor()
            explanationHtmlEditor = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "explanationHtmlEditor"
            ' The explanation is shown only: the editor takes no input and shows none of its tool buttons.
            c.ReadOnly = True
            c.Enabled = False
            c.EnableAlignments = False
            c.EnableColors = False
            c.EnableFont = False
            c.EnableFontSize = False
            c.EnableFormat = False
            c.EnableLinks = False
            c.EnableLists = False
            c.EnableSourceEdit = False
            __BuildControl__control10(c.CustomConfig)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
            Dim c As Global.Coolite.Ext.Web.HtmlEditor = __BuildControlexplanationHtmlEditor()
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As Global.Coolite.Ext.Web.FitLayout
            Dim c As New Global.Coolite.Ext.Web.FitLayout()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control9(c.Items)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & StrDup(7, vbTab)))
            Dim d As Global.Coolite.Ext.Web.FitLayout = __BuildControl__control8()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & StrDup(6, vbTab)))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As Global.Coolite.Ext.Web.Tab
            Dim c As New Global.Coolite.Ext.Web.Tab()
            c.ApplyStyleSheetSkin(Me.Page)
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control7))
            c.Title = "Explain"
            c.BodyStyle = "padding:20px 20px;"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Tab))
            ' The Setting tab comes first and opens by default.
            Dim c As Global.Coolite.Ext.Web.Tab = __BuildControl__control5()
            __ctrl.Add(c)
            Dim d As Global.Coolite.Ext.Web.Tab = __BuildControl__control12()
            __ctrl.Add(d)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltabPanel() As Global.Coolite.Ext.Web.TabPanel
            Dim c As New Global.Coolite.Ext.Web.TabPanel()
            tabPanel = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "tabPanel"
            c.Border = False
            __BuildControl__control4(c.Tabs)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
            Dim c As Global.Coolite.Ext.Web.TabPanel = __BuildControltabPanel()
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As Global.Coolite.Ext.Web.FitLayout
            Dim c As New Global.Coolite.Ext.Web.FitLayout()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control3(c.Items)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control1(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim d As Global.Coolite.Ext.Web.FitLayout = __BuildControl__control2()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As Global.Coolite.Ext.Web.GenericPlugin
            Dim c As New Global.Coolite.Ext.Web.GenericPlugin()
            c.ApplyStyleSheetSkin(Me.Page)
            c.InstanceOf = "Ext.ux.DefaultButton"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control13(__ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
            Dim c As Global.Coolite.Ext.Web.GenericPlugin = __BuildControl__control14()
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control17(__ctrl As Global.Coolite.Ext.Web.ComponentListener)
            __ctrl.Handler = "$n().Management.Settings.onEditSettingsDone()"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control16(__ctrl As Global.Coolite.Ext.Web.ButtonListeners)
            __BuildControl__control17(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
            Dim c As New Global.Coolite.Ext.Web.Button()
            okButton = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "okButton"
            c.Text = "Apply"
            __BuildControl__control16(c.Listeners)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control20(__ctrl As Global.Coolite.Ext.Web.ComponentListener)
            __ctrl.Handler = "#{dialog}.hide()"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control19(__ctrl As Global.Coolite.Ext.Web.ButtonListeners)
            __BuildControl__control20(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As Global.Coolite.Ext.Web.Button
            Dim c As New Global.Coolite.Ext.Web.Button()
            c.ApplyStyleSheetSkin(Me.Page)
            c.Text = "Cancel"
            __BuildControl__control19(c.Listeners)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control22(__ctrl As Global.Coolite.Ext.Web.ComponentListener)
            ' The same client handler as Apply; its argument asks it to reset the setting instead.
            __ctrl.Handler = "$n().Management.Settings.onEditSettingsDone(true)"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control21(__ctrl As Global.Coolite.Ext.Web.ButtonListeners)
            __BuildControl__control22(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlresetSettingButton() As Global.Coolite.Ext.Web.Button
            Dim c As New Global.Coolite.Ext.Web.Button()
            resetSettingButton = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "resetSettingButton"
            c.Text = "Reset Setting"
            __BuildControl__control21(c.Listeners)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control15(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
            Dim c As Global.Coolite.Ext.Web.Button = __BuildControlokButton()
            __ctrl.Add(c)
            Dim d As Global.Coolite.Ext.Web.Button = __BuildControl__control18()
            __ctrl.Add(d)
            Dim e As Global.Coolite.Ext.Web.Button = __BuildControlresetSettingButton()
            __ctrl.Add(e)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
            Dim c As New Global.Coolite.Ext.Web.Window()
            dialog = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control1))
            c.ID = "dialog"
            c.Title = "Edit Setting"
            c.Width = New System.Web.UI.WebControls.Unit(431.0R, System.Web.UI.WebControls.UnitType.Pixel)
            c.Height = New System.Web.UI.WebControls.Unit(511.0R, System.Web.UI.WebControls.UnitType.Pixel)
            c.CenterOnLoad = True
            ' The window stays hidden until the policy settings page shows it.
            c.ShowOnLoad = False
            c.Modal = True
            c.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Left
            c.Minimizable = False
            c.IconCls = "iconChange"
            c.DefaultButton = "#{okButton}"
            c.Resizable = False
            __BuildControl__control13(c.Plugins)
            __BuildControl__control15(c.Buttons)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dialogs_editpolicysettingdialog_ascx)
            Dim c As Global.Coolite.Ext.Web.Window = __BuildControldialog()
            Dim d As System.Web.UI.IParserAccessor = __ctrl
            d.AddParsedSubObject(c)
            d.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
