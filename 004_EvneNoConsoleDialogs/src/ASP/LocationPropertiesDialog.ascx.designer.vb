Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_locationpropertiesdialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.LocationPropertiesDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/LocationPropertiesDialog.ascx"
        If Not dialogs_locationpropertiesdialog_ascx.__initialized Then
            dialogs_locationpropertiesdialog_ascx.__initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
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
    Private Function __BuildControlfileSizeTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.fileSizeTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "fileSizeTextBox"
        c.ReadOnly = True
        c.FieldLabel = "File Size"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlfileSizeTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control6(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcreateDateTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.createDateTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "createDateTextBox"
        c.ReadOnly = True
        c.FieldLabel = "Create Date"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control8(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlcreateDateTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control8(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlmodifyDateTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.modifyDateTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "modifyDateTextBox"
        c.ReadOnly = True
        c.FieldLabel = "Modify Date"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlmodifyDateTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control10(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlaccessDateTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.accessDateTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "accessDateTextBox"
        c.ReadOnly = True
        c.FieldLabel = "Access Date"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlaccessDateTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control12(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfileAttributesTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.fileAttributesTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "fileAttributesTextBox"
        c.ReadOnly = True
        c.FieldLabel = "File Attributes"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlfileAttributesTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control14(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfileOwnerTextBox() As Global.Coolite.Ext.Web.TextField
        Dim c As New Global.Coolite.Ext.Web.TextField()
        Me.fileOwnerTextBox = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "fileOwnerTextBox"
        c.ReadOnly = True
        c.FieldLabel = "File Owner"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim c As Global.Coolite.Ext.Web.TextField = Me.__BuildControlfileOwnerTextBox()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As Global.Coolite.Ext.Web.Anchor
        Dim c As New Global.Coolite.Ext.Web.Anchor()
        c.Horizontal = "100%"
        Me.__BuildControl__control16(c.Items)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Global.Coolite.Ext.Web.AnchorCollection)
        Dim c As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control5()
        __ctrl.Add(c)
        Dim d As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control7()
        __ctrl.Add(d)
        Dim e As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control9()
        __ctrl.Add(e)
        Dim f As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control11()
        __ctrl.Add(f)
        Dim g As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control13()
        __ctrl.Add(g)
        Dim h As Global.Coolite.Ext.Web.Anchor = Me.__BuildControl__control15()
        __ctrl.Add(h)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.FormLayout
        Dim c As New Global.Coolite.Ext.Web.FormLayout()
        c.TemplateControl = Me
        c.ApplyStyleSheetSkin(Me.Page)
        c.LabelWidth = 150
        Me.__BuildControl__control4(c.Anchors)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim c As System.Web.UI.IParserAccessor = __ctrl
        c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim d As Global.Coolite.Ext.Web.FormLayout = Me.__BuildControl__control3()
        c.AddParsedSubObject(d)
        c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlctl22() As Global.Coolite.Ext.Web.GenericPlugin
        Dim c As New Global.Coolite.Ext.Web.GenericPlugin()
        Me.ctl22 = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.InstanceOf = "Ext.ux.DefaultButton"
        c.ID = "ctl22"
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim c As Global.Coolite.Ext.Web.GenericPlugin = Me.__BuildControlctl22()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As Global.Coolite.Ext.Web.Parameter
        Dim c As New Global.Coolite.Ext.Web.Parameter()
        c.Name = "matchId"
        c.Value = "$n().Endpoints.MatchData.getSelectedRowId()"
        c.Mode = Global.Coolite.Ext.Web.ParameterMode.Raw
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control20(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim c As Global.Coolite.Ext.Web.Parameter = Me.__BuildControl__control21()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control20(__ctrl.ExtraParams)
        Me.__BuildControl__control22(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Global.Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.Event, AddressOf MyBase.DialogOnBeforeShow
        AddHandler __ctrl.Event, AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Global.Coolite.Ext.Web.WindowAjaxEvents)
        Me.__BuildControl__control19(__ctrl.BeforeShow)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control25(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide();"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control25(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
        Dim c As New Global.Coolite.Ext.Web.Button()
        Me.okButton = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.ID = "okButton"
        c.Text = "Ok"
        Me.__BuildControl__control24(c.Listeners)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim c As Global.Coolite.Ext.Web.Button = Me.__BuildControlokButton()
        __ctrl.Add(c)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
        Dim c As New Global.Coolite.Ext.Web.Window()
        Me.dialog = c
        c.ApplyStyleSheetSkin(Me.Page)
        c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        c.ID = "dialog"
        c.Title = "Location Properties"
        c.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
        c.AutoHeight = True
        c.CenterOnLoad = True
        c.ShowOnLoad = False
        c.Modal = True
        c.BodyStyle = "padding:10px"
        c.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Center
        c.Minimizable = False
        c.IconCls = "iconFormMagnify"
        c.DefaultButton = "#{okButton}"
        Me.__BuildControl__control17(c.Plugins)
        Me.__BuildControl__control18(c.AjaxEvents)
        Me.__BuildControl__control23(c.Buttons)
        Return c
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_locationpropertiesdialog_ascx)
        Dim c As Global.Coolite.Ext.Web.Window = Me.__BuildControldialog()
        Dim d As System.Web.UI.IParserAccessor = __ctrl
        d.AddParsedSubObject(c)
        d.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
