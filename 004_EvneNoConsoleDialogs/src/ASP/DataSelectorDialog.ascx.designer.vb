Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web


Namespace Global.ASP

<System.Runtime.CompilerServices.CompilerGlobalScopeAttribute()> _
Public Class dialogs_dataselectordialog_ascx

    Inherits EvneNo.Console.Dialogs.DataSelectorDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New
        Me.AppRelativeVirtualPath = "~/Dialogs/DataSelectorDialog.ascx"
        If (dialogs_dataselectordialog_ascx.__initialized = false) Then
            dialogs_dataselectordialog_ascx.__initialized = true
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
    '''Build an instance of control [Parameter].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control8() As Global.Coolite.Ext.Web.[Parameter]
        Dim __ctrl As Global.Coolite.Ext.Web.[Parameter]
        __ctrl = New Global.Coolite.Ext.Web.[Parameter]
        '
        'Name
        '
        __ctrl.Name = "mode"
        '
        'Value
        '
        __ctrl.Value = "Melviza.DataSelectorDialog.Current.mode"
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
    Private Sub __BuildControl__control7(ByVal __ctrl As Global.Coolite.Ext.Web.ParameterCollection)
        Dim parameter1 As Global.Coolite.Ext.Web.[Parameter]
        parameter1 = Me.__BuildControl__control8
        '
        'parameter1
        '
        __ctrl.Add(parameter1)
    End Sub

    '''<summary>
    '''Build an instance of control [EventMask].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As Global.Coolite.Ext.Web.EventMask)
        '
        '__ctrl
        '
        __ctrl.ShowMask = true
        '
        'Target
        '
        __ctrl.Target = Global.Coolite.Ext.Web.MaskTarget.Parent
    End Sub

    '''<summary>
    '''Build an instance of control [PageTreeLoader].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control6() As Global.Coolite.Ext.Web.PageTreeLoader
        Dim __ctrl As Global.Coolite.Ext.Web.PageTreeLoader
        __ctrl = New Global.Coolite.Ext.Web.PageTreeLoader
        '
        'BaseParams
        '
        Me.__BuildControl__control7(__ctrl.BaseParams)
        '
        'EventMask
        '
        Me.__BuildControl__control9(__ctrl.EventMask)
        AddHandler __ctrl.NodeLoad, New Global.Coolite.Ext.Web.PageTreeLoader.NodeLoadEventHandler(AddressOf Me.TreeNodeLoad)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [TreeLoaderCollection].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control5(ByVal __ctrl As Global.Coolite.Ext.Web.TreeLoaderCollection)
        Dim pageTreeLoader1 As Global.Coolite.Ext.Web.PageTreeLoader
        pageTreeLoader1 = Me.__BuildControl__control6
        '
        'pageTreeLoader1
        '
        __ctrl.Add(pageTreeLoader1)
    End Sub

    '''<summary>
    '''Build an instance of control [Toolbar].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control11() As Global.Coolite.Ext.Web.Toolbar
        Dim __ctrl As Global.Coolite.Ext.Web.Toolbar
        __ctrl = New Global.Coolite.Ext.Web.Toolbar
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'Height
        '
        __ctrl.Height = New System.Web.UI.WebControls.Unit(26, System.Web.UI.WebControls.UnitType.Pixel)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ToolbarCollection].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Global.Coolite.Ext.Web.ToolbarCollection)
        Dim toolbar1 As Global.Coolite.Ext.Web.Toolbar
        toolbar1 = Me.__BuildControl__control11
        '
        'toolbar1
        '
        __ctrl.Add(toolbar1)
    End Sub

    '''<summary>
    '''Build an instance of control [TreePanel].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControltreePanel() As Global.Coolite.Ext.Web.TreePanel
        Dim __ctrl As Global.Coolite.Ext.Web.TreePanel
        __ctrl = New Global.Coolite.Ext.Web.TreePanel
        Me.treePanel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "treePanel"
        '
        'AutoScroll
        '
        __ctrl.AutoScroll = true
        '
        'Border
        '
        __ctrl.Border = false
        '
        'RootVisible
        '
        __ctrl.RootVisible = false
        '
        'UseArrows
        '
        __ctrl.UseArrows = true
        '
        'Loader
        '
        Me.__BuildControl__control5(__ctrl.Loader)
        '
        'BottomBar
        '
        Me.__BuildControl__control10(__ctrl.BottomBar)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
        Dim treePanel1 As Global.Coolite.Ext.Web.TreePanel
        treePanel1 = Me.__BuildControltreePanel
        __ctrl.Add(treePanel1)
    End Sub

    '''<summary>
    '''Build an instance of control [FitLayout].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.FitLayout
        Dim __ctrl As Global.Coolite.Ext.Web.FitLayout
        __ctrl = New Global.Coolite.Ext.Web.FitLayout
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'Items
        '
        Me.__BuildControl__control4(__ctrl.Items)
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
        Dim fitLayout1 As Global.Coolite.Ext.Web.FitLayout
        fitLayout1 = Me.__BuildControl__control3
        parserAccessor.AddParsedSubObject(fitLayout1)
        parserAccessor.AddParsedSubObject(New System.Web.UI.LiteralControl(ChrW(13) & ChrW(10) &  _
                    ChrW(9)))
    End Sub

    '''<summary>
    '''Build an instance of control [GenericPlugin].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control13() As Global.Coolite.Ext.Web.GenericPlugin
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
    Private Sub __BuildControl__control12(ByVal __ctrl As Global.Coolite.Ext.Web.PluginsCollection(Of Global.Coolite.Ext.Web.Plugin))
        Dim genericPlugin1 As Global.Coolite.Ext.Web.GenericPlugin
        genericPlugin1 = Me.__BuildControl__control13
        __ctrl.Add(genericPlugin1)
    End Sub

    '''<summary>
    '''Build an instance of control [ComponentListener].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        '
        'Handler
        '
        __ctrl.Handler = "Melviza.DataSelectorDialog.Current.onAdd()"
    End Sub

    '''<summary>
    '''Build an instance of control [ButtonListeners].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control16(__ctrl.Click)
    End Sub

    '''<summary>
    '''Build an instance of control [Button].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
        Dim __ctrl As Global.Coolite.Ext.Web.Button
        __ctrl = New Global.Coolite.Ext.Web.Button
        Me.okButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "okButton"
        '
        'Text
        '
        __ctrl.Text = "Add"
        '
        'Listeners
        '
        Me.__BuildControl__control15(__ctrl.Listeners)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ComponentListener].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Global.Coolite.Ext.Web.ComponentListener)
        '
        'Handler
        '
        __ctrl.Handler = "Melviza.DataSelectorDialog.Current.onCancel()"
    End Sub

    '''<summary>
    '''Build an instance of control [ButtonListeners].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control18(ByVal __ctrl As Global.Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control19(__ctrl.Click)
    End Sub

    '''<summary>
    '''Build an instance of control [Button].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Function __BuildControl__control17() As Global.Coolite.Ext.Web.Button
        Dim __ctrl As Global.Coolite.Ext.Web.Button
        __ctrl = New Global.Coolite.Ext.Web.Button
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        '
        'Text
        '
        __ctrl.Text = "Cancel"
        '
        'Listeners
        '
        Me.__BuildControl__control18(__ctrl.Listeners)
        Return __ctrl
    End Function

    '''<summary>
    '''Build an instance of control [ItemsCollection`1].
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControl__control14(ByVal __ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
        Dim okButton1 As Global.Coolite.Ext.Web.Button
        okButton1 = Me.__BuildControlokButton
        __ctrl.Add(okButton1)
        Dim button1 As Global.Coolite.Ext.Web.Button
        button1 = Me.__BuildControl__control17
        __ctrl.Add(button1)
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
        __ctrl.Title = "Select Nodes"
        '
        'Width
        '
        __ctrl.Width = New System.Web.UI.WebControls.Unit(350, System.Web.UI.WebControls.UnitType.Pixel)
        '
        'Height
        '
        __ctrl.Height = New System.Web.UI.WebControls.Unit(400, System.Web.UI.WebControls.UnitType.Pixel)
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
        'ButtonAlign
        '
        __ctrl.ButtonAlign = Global.Coolite.Ext.Web.Alignment.Right
        '
        'Minimizable
        '
        __ctrl.Minimizable = false
        '
        'IconCls
        '
        __ctrl.IconCls = "iconChange"
        '
        'DefaultButton
        '
        __ctrl.DefaultButton = "#{okButton}"
        '
        'Plugins
        '
        Me.__BuildControl__control12(__ctrl.Plugins)
        '
        'Buttons
        '
        Me.__BuildControl__control14(__ctrl.Buttons)
        Return __ctrl
    End Function

    '''<summary>
    '''BuildControlTree for class dialogs_dataselectordialog_ascx.
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_dataselectordialog_ascx)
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
