Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class dialogs_editendpointdialog_ascx
    Inherits Global.EvneNo.Console.Dialogs.EditEndpointDialog

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Dialogs/EditEndpointDialog.ascx"
        If Not __initialized Then
            __initialized = True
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

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Coolite.Ext.Web.BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As Coolite.Ext.Web.RecordField
        Dim ctrl As New Coolite.Ext.Web.RecordField()
        ctrl.Name = "Name"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Coolite.Ext.Web.RecordField
        Dim ctrl As New Coolite.Ext.Web.RecordField()
        ctrl.Name = "Value"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As Coolite.Ext.Web.RecordFieldCollection)
        Dim nameField As Coolite.Ext.Web.RecordField = __BuildControl__control6()
        __ctrl.Add(nameField)
        Dim valueField As Coolite.Ext.Web.RecordField = __BuildControl__control7()
        __ctrl.Add(valueField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Coolite.Ext.Web.JsonReader
        Dim ctrl As New Coolite.Ext.Web.JsonReader()
        ctrl.ReaderID = "Value"
        __BuildControl__control5(ctrl.Fields)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As Coolite.Ext.Web.ReaderCollection)
        Dim reader As Coolite.Ext.Web.JsonReader = __BuildControl__control4()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlipsStore() As Coolite.Ext.Web.Store
        Dim ctrl As New Coolite.Ext.Web.Store()
        ipsStore = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "ipsStore"
        __BuildControl__control2(ctrl.AjaxEventConfig)
        __BuildControl__control3(ctrl.Reader)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As Coolite.Ext.Web.BaseAjaxEvent)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As Coolite.Ext.Web.RecordField
        Dim ctrl As New Coolite.Ext.Web.RecordField()
        ctrl.Name = "Name"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Coolite.Ext.Web.RecordField
        Dim ctrl As New Coolite.Ext.Web.RecordField()
        ctrl.Name = "Value"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As Coolite.Ext.Web.RecordFieldCollection)
        Dim nameField As Coolite.Ext.Web.RecordField = __BuildControl__control12()
        __ctrl.Add(nameField)
        Dim valueField As Coolite.Ext.Web.RecordField = __BuildControl__control13()
        __ctrl.Add(valueField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As Coolite.Ext.Web.JsonReader
        Dim ctrl As New Coolite.Ext.Web.JsonReader()
        ctrl.ReaderID = "Value"
        __BuildControl__control11(ctrl.Fields)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As Coolite.Ext.Web.ReaderCollection)
        Dim reader As Coolite.Ext.Web.JsonReader = __BuildControl__control10()
        __ctrl.Add(reader)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmacsStore() As Coolite.Ext.Web.Store
        Dim ctrl As New Coolite.Ext.Web.Store()
        macsStore = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "macsStore"
        __BuildControl__control8(ctrl.AjaxEventConfig)
        __BuildControl__control9(ctrl.Reader)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlnameTextField() As Coolite.Ext.Web.TextField
        Dim ctrl As New Coolite.Ext.Web.TextField()
        nameTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "nameTextField"
        ctrl.FieldLabel = "Name"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlnameTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As Coolite.Ext.Web.Anchor
        Dim ctrl As New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        __BuildControl__control18(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlipTextField() As Coolite.Ext.Web.TextField
        Dim ctrl As New Coolite.Ext.Web.TextField()
        ipTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "ipTextField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlipTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        __BuildControl__control32(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control37(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Endpoints.onAddEndpointIP()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control37(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control35() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Icon = Coolite.Ext.Web.Icon.Add
        __BuildControl__control36(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control34(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim button As Coolite.Ext.Web.Button = __BuildControl__control35()
        __ctrl.Add(button)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control33() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        __BuildControl__control34(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlipsMultiSelect() As Coolite.Ext.Web.MultiSelect
        Dim ctrl As New Coolite.Ext.Web.MultiSelect()
        ipsMultiSelect = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "ipsMultiSelect"
        ctrl.Width = New System.Web.UI.WebControls.Unit(153.0, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.CtCls = "paddingTop"
        ctrl.DisplayField = "Name"
        ctrl.ValueField = "Value"
        ctrl.StoreID = "ipsStore"
        ctrl.SubmitText = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim multiSelect As Coolite.Ext.Web.MultiSelect = __BuildControlipsMultiSelect()
        __ctrl.Add(multiSelect)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control38() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        ctrl.ColSpan = 2
        __BuildControl__control39(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Endpoints.onRemoveEndpointValues(#{ipsMultiSelect})"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control43(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control44(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control42() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Text = "Remove Selected"
        ctrl.CtCls = "paddingTop"
        __BuildControl__control43(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim button As Coolite.Ext.Web.Button = __BuildControl__control42()
        __ctrl.Add(button)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        ctrl.ColSpan = 2
        __BuildControl__control41(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As Coolite.Ext.Web.CellCollection)
        Dim textCell As Coolite.Ext.Web.Cell = __BuildControl__control31()
        __ctrl.Add(textCell)
        Dim addCell As Coolite.Ext.Web.Cell = __BuildControl__control33()
        __ctrl.Add(addCell)
        Dim listCell As Coolite.Ext.Web.Cell = __BuildControl__control38()
        __ctrl.Add(listCell)
        Dim removeCell As Coolite.Ext.Web.Cell = __BuildControl__control40()
        __ctrl.Add(removeCell)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control29() As Coolite.Ext.Web.TableLayout
        Dim ctrl As New Coolite.Ext.Web.TableLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Columns = 2
        __BuildControl__control30(ctrl.Cells)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control28(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.TableLayout = __BuildControl__control29()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control27() As Coolite.Ext.Web.FieldSet
        Dim ctrl As New Coolite.Ext.Web.FieldSet()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control28))
        ctrl.Frame = True
        ctrl.Title = "IP Addresses"
        ctrl.Border = False
        ctrl.Cls = "marginTop"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim fieldSet As Coolite.Ext.Web.FieldSet = __BuildControl__control27()
        __ctrl.Add(fieldSet)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As Coolite.Ext.Web.LayoutColumn
        Dim ctrl As New Coolite.Ext.Web.LayoutColumn()
        ctrl.ColumnWidth = 0.5D
        __BuildControl__control26(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmacTextField() As Coolite.Ext.Web.TextField
        Dim ctrl As New Coolite.Ext.Web.TextField()
        macTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "macTextField"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control52(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim textField As Coolite.Ext.Web.TextField = __BuildControlmacTextField()
        __ctrl.Add(textField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control51() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        __BuildControl__control52(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control57(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Endpoints.onAddEndpointMAC()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control56(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control57(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Icon = Coolite.Ext.Web.Icon.Add
        __BuildControl__control56(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim button As Coolite.Ext.Web.Button = __BuildControl__control55()
        __ctrl.Add(button)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control53() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        __BuildControl__control54(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmacsMultiSelect() As Coolite.Ext.Web.MultiSelect
        Dim ctrl As New Coolite.Ext.Web.MultiSelect()
        macsMultiSelect = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "macsMultiSelect"
        ctrl.Width = New System.Web.UI.WebControls.Unit(153.0, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.CtCls = "paddingTop"
        ctrl.DisplayField = "Name"
        ctrl.ValueField = "Value"
        ctrl.StoreID = "macsStore"
        ctrl.SubmitText = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control59(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim multiSelect As Coolite.Ext.Web.MultiSelect = __BuildControlmacsMultiSelect()
        __ctrl.Add(multiSelect)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control58() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        ctrl.ColSpan = 2
        __BuildControl__control59(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control64(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "$n().Endpoints.onRemoveEndpointValues(#{macsMultiSelect})"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control64(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Text = "Remove Selected"
        ctrl.CtCls = "paddingTop"
        __BuildControl__control63(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control61(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim button As Coolite.Ext.Web.Button = __BuildControl__control62()
        __ctrl.Add(button)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As Coolite.Ext.Web.Cell
        Dim ctrl As New Coolite.Ext.Web.Cell()
        ctrl.ColSpan = 2
        __BuildControl__control61(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As Coolite.Ext.Web.CellCollection)
        Dim textCell As Coolite.Ext.Web.Cell = __BuildControl__control51()
        __ctrl.Add(textCell)
        Dim addCell As Coolite.Ext.Web.Cell = __BuildControl__control53()
        __ctrl.Add(addCell)
        Dim listCell As Coolite.Ext.Web.Cell = __BuildControl__control58()
        __ctrl.Add(listCell)
        Dim removeCell As Coolite.Ext.Web.Cell = __BuildControl__control60()
        __ctrl.Add(removeCell)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As Coolite.Ext.Web.TableLayout
        Dim ctrl As New Coolite.Ext.Web.TableLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Columns = 2
        __BuildControl__control50(ctrl.Cells)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control48(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.TableLayout = __BuildControl__control49()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control47() As Coolite.Ext.Web.FieldSet
        Dim ctrl As New Coolite.Ext.Web.FieldSet()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control48))
        ctrl.Title = "MAC Addresses"
        ctrl.Border = False
        ctrl.Cls = "marginTop"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control46(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim fieldSet As Coolite.Ext.Web.FieldSet = __BuildControl__control47()
        __ctrl.Add(fieldSet)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control45() As Coolite.Ext.Web.LayoutColumn
        Dim ctrl As New Coolite.Ext.Web.LayoutColumn()
        ctrl.ColumnWidth = 0.5D
        __BuildControl__control46(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As Coolite.Ext.Web.LayoutColumnCollection)
        Dim ipColumn As Coolite.Ext.Web.LayoutColumn = __BuildControl__control25()
        __ctrl.Add(ipColumn)
        Dim macColumn As Coolite.Ext.Web.LayoutColumn = __BuildControl__control45()
        __ctrl.Add(macColumn)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control23() As Coolite.Ext.Web.ColumnLayout
        Dim ctrl As New Coolite.Ext.Web.ColumnLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        __BuildControl__control24(ctrl.Columns)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.ColumnLayout = __BuildControl__control23()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As Coolite.Ext.Web.Panel
        Dim ctrl As New Coolite.Ext.Web.Panel()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control22))
        ctrl.Border = False
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
        Dim panel As Coolite.Ext.Web.Panel = __BuildControl__control21()
        __ctrl.Add(panel)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As Coolite.Ext.Web.Anchor
        Dim ctrl As New Coolite.Ext.Web.Anchor()
        ctrl.Horizontal = "100%"
        __BuildControl__control20(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control16(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
        Dim nameAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control17()
        __ctrl.Add(nameAnchor)
        Dim panelAnchor As Coolite.Ext.Web.Anchor = __BuildControl__control19()
        __ctrl.Add(panelAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As Coolite.Ext.Web.FormLayout
        Dim ctrl As New Coolite.Ext.Web.FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.LabelWidth = 50
        __BuildControl__control16(ctrl.Anchors)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As Coolite.Ext.Web.FormLayout = __BuildControl__control15()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control66() As Coolite.Ext.Web.GenericPlugin
        Dim ctrl As New Coolite.Ext.Web.GenericPlugin()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.InstanceOf = "Ext.ux.DefaultButton"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control65(ByVal __ctrl As Coolite.Ext.Web.PluginsCollection(Of Coolite.Ext.Web.Plugin))
        Dim plugin As Coolite.Ext.Web.GenericPlugin = __BuildControl__control66()
        __ctrl.Add(plugin)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control70() As Coolite.Ext.Web.Parameter
        Dim ctrl As New Coolite.Ext.Web.Parameter()
        ctrl.Name = "data"
        ctrl.Value = "$n().Endpoints.getSelectedNodesIds()"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control69(ByVal __ctrl As Coolite.Ext.Web.ParameterCollection)
        Dim parameter As Coolite.Ext.Web.Parameter = __BuildControl__control70()
        __ctrl.Add(parameter)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control71(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control68(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __BuildControl__control69(__ctrl.ExtraParams)
        __BuildControl__control71(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
        AddHandler __ctrl.[Event], AddressOf MyBase.DialogOnBeforeShow
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control67(ByVal __ctrl As Coolite.Ext.Web.WindowAjaxEvents)
        __BuildControl__control68(__ctrl.BeforeShow)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control75(ByVal __ctrl As Coolite.Ext.Web.EventMask)
        __ctrl.ShowMask = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control77() As Coolite.Ext.Web.Parameter
        Dim ctrl As New Coolite.Ext.Web.Parameter()
        ctrl.Name = "data"
        ctrl.Value = "$n().Endpoints.getSelectedNodesIds()"
        ctrl.Mode = Coolite.Ext.Web.ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control76(ByVal __ctrl As Coolite.Ext.Web.ParameterCollection)
        Dim parameter As Coolite.Ext.Web.Parameter = __BuildControl__control77()
        __ctrl.Add(parameter)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control74(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
        __ctrl.Before = "$n().Endpoints.beforeOnEditEndpointDone()"
        __ctrl.Success = "$n().Endpoints.onEditEndpointDone(result, true)"
        __ctrl.Failure = "$n().Endpoints.onEditEndpointDone(result, false)"
        __BuildControl__control75(__ctrl.EventMask)
        __BuildControl__control76(__ctrl.ExtraParams)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(Coolite.Ext.Web.BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
        AddHandler __ctrl.[Event], AddressOf MyBase.OkButtonOnClick
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control73(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
        __BuildControl__control74(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlokButton() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        okButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "okButton"
        ctrl.Text = "Apply"
        __BuildControl__control73(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control80(ByVal __ctrl As Coolite.Ext.Web.ComponentListener)
        __ctrl.Handler = "#{dialog}.hide()"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control79(ByVal __ctrl As Coolite.Ext.Web.ButtonListeners)
        __BuildControl__control80(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control78() As Coolite.Ext.Web.Button
        Dim ctrl As New Coolite.Ext.Web.Button()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Text = "Cancel"
        __BuildControl__control79(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control72(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ButtonBase))
        Dim applyButton As Coolite.Ext.Web.Button = __BuildControlokButton()
        __ctrl.Add(applyButton)
        Dim cancelButton As Coolite.Ext.Web.Button = __BuildControl__control78()
        __ctrl.Add(cancelButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldialog() As Coolite.Ext.Web.Window
        Dim ctrl As New Coolite.Ext.Web.Window()
        dialog = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control14))
        ctrl.ID = "dialog"
        ctrl.Title = "Edit Endpoint"
        ctrl.Width = New System.Web.UI.WebControls.Unit(350.0, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.AutoHeight = True
        ctrl.CenterOnLoad = True
        ctrl.ShowOnLoad = False
        ctrl.Modal = True
        ctrl.BodyStyle = "padding:10px"
        ctrl.ButtonAlign = Coolite.Ext.Web.Alignment.Left
        ctrl.Minimizable = False
        ctrl.IconCls = "iconChange"
        ctrl.DefaultButton = "#{okButton}"
        ctrl.Resizable = False
        __BuildControl__control65(ctrl.Plugins)
        __BuildControl__control67(ctrl.AjaxEvents)
        __BuildControl__control72(ctrl.Buttons)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As dialogs_editendpointdialog_ascx)
        Dim ipStore As Coolite.Ext.Web.Store = __BuildControlipsStore()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(ipStore)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim macStore As Coolite.Ext.Web.Store = __BuildControlmacsStore()
        parser.AddParsedSubObject(macStore)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim dialogWindow As Coolite.Ext.Web.Window = __BuildControldialog()
        parser.AddParsedSubObject(dialogWindow)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
    End Sub
End Class
End Namespace
