Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class dialogs_exportdialog_ascx
    Inherits EvneNo.Console.Dialogs.ExportDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/ExportDialog.ascx"
        If Not dialogs_exportdialog_ascx.__initialized Then
            dialogs_exportdialog_ascx.__initialized = True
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
    Private Function __BuildControl__control10() As Coolite.Ext.Web.ConfigItem
        Dim ctrl As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
        ctrl.Name = "inputValue"
        ctrl.Value = "Melviza.OutputFormat.CSV"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim item As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control10()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As Coolite.Ext.Web.Radio
        Dim ctrl As Coolite.Ext.Web.Radio = New Coolite.Ext.Web.Radio()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.BoxLabel = "CSV"
        Me.__BuildControl__control9(ctrl.CustomConfig)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As Coolite.Ext.Web.ConfigItem
        Dim ctrl As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
        ctrl.Name = "inputValue"
        ctrl.Value = "Melviza.OutputFormat.PDF"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control12(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim item As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control13()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control11() As Coolite.Ext.Web.Radio
        Dim ctrl As Coolite.Ext.Web.Radio = New Coolite.Ext.Web.Radio()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.BoxLabel = "PDF"
        Me.__BuildControl__control12(ctrl.CustomConfig)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control7(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Radio))
        Dim csvRadio As Coolite.Ext.Web.Radio = Me.__BuildControl__control8()
        __ctrl.Add(csvRadio)
        Dim pdfRadio As Coolite.Ext.Web.Radio = Me.__BuildControl__control11()
        __ctrl.Add(pdfRadio)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlformatRadioGroup() As Coolite.Ext.Web.RadioGroup
        Dim ctrl As Coolite.Ext.Web.RadioGroup = New Coolite.Ext.Web.RadioGroup()
        Me.formatRadioGroup = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "formatRadioGroup"
        ctrl.FieldLabel = "Output Format"
        ctrl.ColumnsNumber = 1
        Me.__BuildControl__control7(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control6(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim group As Coolite.Ext.Web.RadioGroup = Me.__BuildControlformatRadioGroup()
        __ctrl.Add(group)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        Me.__BuildControl__control6(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As Coolite.Ext.Web.ConfigItem
        Dim ctrl As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
        ctrl.Name = "inputValue"
        ctrl.Value = "Melviza.DataRange.All"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control17(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim item As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control18()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlallRadio() As Coolite.Ext.Web.Radio
        Dim ctrl As Coolite.Ext.Web.Radio = New Coolite.Ext.Web.Radio()
        Me.allRadio = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "allRadio"
        ctrl.BoxLabel = "All"
        Me.__BuildControl__control17(ctrl.CustomConfig)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As Coolite.Ext.Web.ConfigItem
        Dim ctrl As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
        ctrl.Name = "inputValue"
        ctrl.Value = "Melviza.DataRange.Filtered"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim item As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control20()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfilteredRadio() As Coolite.Ext.Web.Radio
        Dim ctrl As Coolite.Ext.Web.Radio = New Coolite.Ext.Web.Radio()
        Me.filteredRadio = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "filteredRadio"
        ctrl.BoxLabel = "Filtered"
        Me.__BuildControl__control19(ctrl.CustomConfig)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As Coolite.Ext.Web.ConfigItem
        Dim ctrl As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
        ctrl.Name = "inputValue"
        ctrl.Value = "Melviza.DataRange.Visible"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control21(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim item As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control22()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlvisibleRadio() As Coolite.Ext.Web.Radio
        Dim ctrl As Coolite.Ext.Web.Radio = New Coolite.Ext.Web.Radio()
        Me.visibleRadio = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "visibleRadio"
        ctrl.BoxLabel = "Only Visible"
        Me.__BuildControl__control21(ctrl.CustomConfig)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Radio))
        Dim radioAll As Coolite.Ext.Web.Radio = Me.__BuildControlallRadio()
        __ctrl.Add(radioAll)
        Dim radioFiltered As Coolite.Ext.Web.Radio = Me.__BuildControlfilteredRadio()
        __ctrl.Add(radioFiltered)
        Dim radioVisible As Coolite.Ext.Web.Radio = Me.__BuildControlvisibleRadio()
        __ctrl.Add(radioVisible)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlrangeRadioGroup() As Coolite.Ext.Web.RadioGroup
        Dim ctrl As Coolite.Ext.Web.RadioGroup = New Coolite.Ext.Web.RadioGroup()
        Me.rangeRadioGroup = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "rangeRadioGroup"
        ctrl.FieldLabel = "Data Range"
        ctrl.ColumnsNumber = 1
        Me.__BuildControl__control16(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control15(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim group As Coolite.Ext.Web.RadioGroup = Me.__BuildControlrangeRadioGroup()
        __ctrl.Add(group)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control15(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlrecipientsTextField() As Coolite.Ext.Web.TextField
        Dim ctrl As Coolite.Ext.Web.TextField = New Coolite.Ext.Web.TextField()
        Me.recipientsTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "recipientsTextField"
        ctrl.FieldLabel = "Recipients"
        ctrl.AllowBlank = False
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control29(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim field As Coolite.Ext.Web.TextField = Me.__BuildControlrecipientsTextField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control29(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbodyTextArea() As Coolite.Ext.Web.TextArea
        Dim ctrl As Coolite.Ext.Web.TextArea = New Coolite.Ext.Web.TextArea()
        Me.bodyTextArea = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "bodyTextArea"
        ctrl.FieldLabel = "Message Body"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control31(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim area As Coolite.Ext.Web.TextArea = Me.__BuildControlbodyTextArea()
        __ctrl.Add(area)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control30() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control31(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlmaskCheckbox() As Coolite.Ext.Web.Checkbox
        Dim ctrl As Coolite.Ext.Web.Checkbox = New Coolite.Ext.Web.Checkbox()
        Me.maskCheckbox = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "maskCheckbox"
        ctrl.FieldLabel = "Mask Matches"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control33(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim box As Coolite.Ext.Web.Checkbox = Me.__BuildControlmaskCheckbox()
        __ctrl.Add(box)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control32() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        Me.__BuildControl__control33(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control37(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Fn = "Melviza.ExportDialog.showSchedule"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control36(ByVal __ctrl As Coolite.Ext.Web.TriggerFieldListeners)
        Me.__BuildControl__control37(__ctrl.TriggerClick)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlscheduleTriggerField() As Coolite.Ext.Web.TriggerField
        Dim ctrl As Coolite.Ext.Web.TriggerField = New Coolite.Ext.Web.TriggerField()
        Me.scheduleTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "scheduleTriggerField"
        ctrl.EmptyText = "Not scheduled"
        ctrl.FieldLabel = "Schedule"
        ctrl.ReadOnly = True
        Me.__BuildControl__control36(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control35(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim trigger As Coolite.Ext.Web.TriggerField = Me.__BuildControlscheduleTriggerField()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control34() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control35(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control27(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim recipientsAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control28()
        __ctrl.Add(recipientsAnchor)
        Dim bodyAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control30()
        __ctrl.Add(bodyAnchor)
        Dim maskAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control32()
        __ctrl.Add(maskAnchor)
        Dim scheduleAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control34()
        __ctrl.Add(scheduleAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As Coolite.Ext.Web.FormLayout
        Dim ctrl As Coolite.Ext.Web.FormLayout = New Coolite.Ext.Web.FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control27(ctrl.Anchors)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control25(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.FormLayout = Me.__BuildControl__control26()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlemailFieldSet() As Coolite.Ext.Web.FieldSet
        Dim ctrl As Coolite.Ext.Web.FieldSet = New Coolite.Ext.Web.FieldSet()
        Me.emailFieldSet = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control25))
        ctrl.ID = "emailFieldSet"
        ctrl.CheckboxToggle = True
        ctrl.Title = "Send by E-mail"
        ctrl.Collapsed = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim fieldSet As Coolite.Ext.Web.FieldSet = Me.__BuildControlemailFieldSet()
        __ctrl.Add(fieldSet)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As Coolite.Ext.Web.Anchor
        Dim ctrl As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control24(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim formatAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control5()
        __ctrl.Add(formatAnchor)
        Dim rangeAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control14()
        __ctrl.Add(rangeAnchor)
        Dim emailAnchor As Coolite.Ext.Web.Anchor = Me.__BuildControl__control23()
        __ctrl.Add(emailAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As Coolite.Ext.Web.FormLayout
        Dim ctrl As Coolite.Ext.Web.FormLayout = New Coolite.Ext.Web.FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control4(ctrl.Anchors)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.FormLayout = Me.__BuildControl__control3()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control39() As Coolite.Ext.Web.GenericPlugin
        Dim ctrl As Coolite.Ext.Web.GenericPlugin = New Coolite.Ext.Web.GenericPlugin()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.InstanceOf = "Ext.ux.DefaultButton"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control38(ByVal __ctrl As Coolite.Ext.Web.PluginsCollection(Of Coolite.Ext.Web.Plugin))
        Dim plugin As Coolite.Ext.Web.GenericPlugin = Me.__BuildControl__control39()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control44() As Coolite.Ext.Web.Parameter
        Dim ctrl As Coolite.Ext.Web.Parameter = New Coolite.Ext.Web.Parameter()
        ctrl.Name = "data"
        ctrl.Value = "Melviza.ExportDialog.getDataInfo()"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control45() As Coolite.Ext.Web.Parameter
        Dim ctrl As Coolite.Ext.Web.Parameter = New Coolite.Ext.Web.Parameter()
        ctrl.Name = "schedule"
        ctrl.Value = "Melviza.ExportDialog.hasSchedule()"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control43(ByVal __ctrl As Coolite.Ext.Web.ParameterCollection)
        Dim dataParameter As Coolite.Ext.Web.Parameter = Me.__BuildControl__control44()
        __ctrl.Add(dataParameter)
        Dim scheduleParameter As Coolite.Ext.Web.Parameter = Me.__BuildControl__control45()
        __ctrl.Add(scheduleParameter)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control42(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.IsUpload = True
        __ctrl.Success = "Melviza.ExportDialog.onExportDone(result, true)"
        __ctrl.Failure = "Melviza.ExportDialog.onExportDone(result, false)"
        Me.__BuildControl__control43(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.OkButtonOnClick)
        AddHandler __ctrl.[Event], New Coolite.Ext.Web.ComponentAjaxEvent.AjaxEventHandler(AddressOf MyBase.OkButtonOnClick)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control41(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
        Me.__BuildControl__control42(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control47(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "return Melviza.ExportDialog.onBeforeExport()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control46(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control47(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlokButton() As Coolite.Ext.Web.Button
        Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
        Me.okButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "okButton"
        ctrl.Text = "Export"
        Me.__BuildControl__control41(ctrl.AjaxEvents)
        Me.__BuildControl__control46(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control50(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control49(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        Me.__BuildControl__control50(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control48() As Coolite.Ext.Web.Button
        Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Text = "Cancel"
        Me.__BuildControl__control49(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control40(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ButtonBase))
        Dim exportButton As Coolite.Ext.Web.Button = Me.__BuildControlokButton()
        __ctrl.Add(exportButton)
        Dim cancelButton As Coolite.Ext.Web.Button = Me.__BuildControl__control48()
        __ctrl.Add(cancelButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldialog() As Coolite.Ext.Web.Window
        Dim ctrl As Coolite.Ext.Web.Window = New Coolite.Ext.Web.Window()
        Me.dialog = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        ctrl.ID = "dialog"
        ctrl.Title = "Export Data"
        ctrl.Width = New System.Web.UI.WebControls.Unit(350.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.AutoHeight = True
        ctrl.CenterOnLoad = True
        ctrl.ShowOnLoad = False
        ctrl.Modal = True
        ctrl.BodyStyle = "padding:10px"
        ctrl.ButtonAlign = Coolite.Ext.Web.Alignment.Right
        ctrl.Minimizable = False
        ctrl.IconCls = "iconExport"
        ctrl.DefaultButton = "#{okButton}"
        Me.__BuildControl__control38(ctrl.Plugins)
        Me.__BuildControl__control40(ctrl.Buttons)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_exportdialog_ascx)
        Dim window As Coolite.Ext.Web.Window = Me.__BuildControldialog()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(window)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
