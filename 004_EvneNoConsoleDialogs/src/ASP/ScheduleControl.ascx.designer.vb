Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Ext = Coolite.Ext.Web

Namespace Global.ASP

    <Global.System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class dialogs_schedulecontrol_ascx
        Inherits Global.EvneNo.Console.Dialogs.ScheduleControl

        Private Shared __initialized As Boolean

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/ScheduleControl.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
            Get
                Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
            End Get
        End Property

        Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
            Get
                Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control5() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "Name"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control6() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "Value"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control4(ByVal __ctrl As Ext.RecordFieldCollection)
            Dim nameField As Ext.RecordField = __BuildControl__control5()
            __ctrl.Add(nameField)
            Dim valueField As Ext.RecordField = __BuildControl__control6()
            __ctrl.Add(valueField)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control3() As Ext.JsonReader
            Dim reader As New Ext.JsonReader()
            __BuildControl__control4(reader.Fields)
            Return reader
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control2(ByVal __ctrl As Ext.ReaderCollection)
            Dim reader As Ext.JsonReader = __BuildControl__control3()
            __ctrl.Add(reader)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlrepeatStore() As Ext.Store
            Dim store As New Ext.Store()
            Me.repeatStore = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "repeatStore"
            __BuildControl__control2(store.Reader)
            Return store
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control10() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "Name"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control11() As Ext.RecordField
            Dim field As New Ext.RecordField()
            field.Name = "Value"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control9(ByVal __ctrl As Ext.RecordFieldCollection)
            Dim nameField As Ext.RecordField = __BuildControl__control10()
            __ctrl.Add(nameField)
            Dim valueField As Ext.RecordField = __BuildControl__control11()
            __ctrl.Add(valueField)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control8() As Ext.JsonReader
            Dim reader As New Ext.JsonReader()
            __BuildControl__control9(reader.Fields)
            Return reader
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control7(ByVal __ctrl As Ext.ReaderCollection)
            Dim reader As Ext.JsonReader = __BuildControl__control8()
            __ctrl.Add(reader)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldurationStore() As Ext.Store
            Dim store As New Ext.Store()
            Me.durationStore = store
            store.ApplyStyleSheetSkin(Me.Page)
            store.ID = "durationStore"
            __BuildControl__control7(store.Reader)
            Return store
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control29(ByVal __ctrl As Ext.ComponentListener)
            __ctrl.Handler = "this.endDateField = '#{endDateField}'"
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control28(ByVal __ctrl As Ext.DateFieldListeners)
            __BuildControl__control29(__ctrl.Render)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlstartDateField() As Ext.DateField
            Dim field As New Ext.DateField()
            Me.startDateField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "startDateField"
            field.Vtype = "daterange"
            field.FieldLabel = "Start Date"
            __BuildControl__control28(field.Listeners)
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control27(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.DateField = __BuildControlstartDateField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control26() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "95%"
            __BuildControl__control27(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control33(ByVal __ctrl As Ext.ComponentListener)
            __ctrl.Handler = "this.startDateField = '#{startDateField}'"
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control32(ByVal __ctrl As Ext.DateFieldListeners)
            __BuildControl__control33(__ctrl.Render)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlendDateField() As Ext.DateField
            Dim field As New Ext.DateField()
            Me.endDateField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "endDateField"
            field.Vtype = "daterange"
            field.FieldLabel = "End Date"
            __BuildControl__control32(field.Listeners)
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control31(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.DateField = __BuildControlendDateField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control30() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "95%"
            __BuildControl__control31(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control25(ByVal __ctrl As Ext.AnchorCollection)
            Dim startAnchor As Ext.Anchor = __BuildControl__control26()
            __ctrl.Add(startAnchor)
            Dim endAnchor As Ext.Anchor = __BuildControl__control30()
            __ctrl.Add(endAnchor)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control24() As Ext.FormLayout
            Dim layout As New Ext.FormLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.LabelAlign = Ext.LabelAlign.Top
            __BuildControl__control25(layout.Anchors)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control23(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(8, vbTab)))
            Dim layout As Ext.FormLayout = __BuildControl__control24()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control22() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control23))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control21(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = __BuildControl__control22()
            __ctrl.Add(panel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control20() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.6D
            __BuildControl__control21(column.Items)
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control43(ByVal __ctrl As Ext.ComponentListener)
            __ctrl.Handler = "this.endTimeField = '#{endTimeField}'"
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control42(ByVal __ctrl As Ext.ComboBoxListeners)
            __BuildControl__control43(__ctrl.Render)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlstartTimeField() As Ext.TimeField
            Dim field As New Ext.TimeField()
            Me.startTimeField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "startTimeField"
            field.FieldLabel = "Start Time"
            field.Format = "HH:mm"
            __BuildControl__control42(DirectCast(field, Ext.ComboBox).Listeners)
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control41(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.TimeField = __BuildControlstartTimeField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control40() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "95%"
            __BuildControl__control41(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control47(ByVal __ctrl As Ext.ComponentListener)
            __ctrl.Handler = "this.startTimeField = '#{startTimeField}'"
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control46(ByVal __ctrl As Ext.ComboBoxListeners)
            __BuildControl__control47(__ctrl.Render)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlendTimeField() As Ext.TimeField
            Dim field As New Ext.TimeField()
            Me.endTimeField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "endTimeField"
            field.FieldLabel = "End Time"
            field.Format = "HH:mm"
            __BuildControl__control46(DirectCast(field, Ext.ComboBox).Listeners)
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control45(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.TimeField = __BuildControlendTimeField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control44() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "95%"
            __BuildControl__control45(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control39(ByVal __ctrl As Ext.AnchorCollection)
            Dim startAnchor As Ext.Anchor = __BuildControl__control40()
            __ctrl.Add(startAnchor)
            Dim endAnchor As Ext.Anchor = __BuildControl__control44()
            __ctrl.Add(endAnchor)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control38() As Ext.FormLayout
            Dim layout As New Ext.FormLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.LabelAlign = Ext.LabelAlign.Top
            __BuildControl__control39(layout.Anchors)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control37(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(8, vbTab)))
            Dim layout As Ext.FormLayout = __BuildControl__control38()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control36() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control37))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control35(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = __BuildControl__control36()
            __ctrl.Add(panel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control34() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.4D
            __BuildControl__control35(column.Items)
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control19(ByVal __ctrl As Ext.LayoutColumnCollection)
            Dim dateColumn As Ext.LayoutColumn = __BuildControl__control20()
            __ctrl.Add(dateColumn)
            Dim timeColumn As Ext.LayoutColumn = __BuildControl__control34()
            __ctrl.Add(timeColumn)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control18() As Ext.ColumnLayout
            Dim layout As New Ext.ColumnLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control19(layout.Columns)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control17(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(4, vbTab)))
            Dim layout As Ext.ColumnLayout = __BuildControl__control18()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(3, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control16() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control17))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control15(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = __BuildControl__control16()
            __ctrl.Add(panel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control14() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            __BuildControl__control15(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlsyncTimeCheckBox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.syncTimeCheckBox = box
            box.TemplateControl = Me
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "syncTimeCheckBox"
            box.BoxLabel = "Synchronize across timezones"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control51(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(4, vbTab)))
            Dim box As Ext.Checkbox = __BuildControlsyncTimeCheckBox()
            parser.AddParsedSubObject(box)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(3, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control50() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control51))
            panel.Border = False
            panel.Cls = "paddingBottom"
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control49(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = __BuildControl__control50()
            __ctrl.Add(panel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control48() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            __BuildControl__control49(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlonceRadio() As Ext.Radio
            Dim radio As New Ext.Radio()
            Me.onceRadio = radio
            radio.ApplyStyleSheetSkin(Me.Page)
            radio.ID = "onceRadio"
            radio.BoxLabel = "One" & ChrW(&HA0) & "time"
            radio.Checked = True
            Return radio
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldailyRadio() As Ext.Radio
            Dim radio As New Ext.Radio()
            Me.dailyRadio = radio
            radio.ApplyStyleSheetSkin(Me.Page)
            radio.ID = "dailyRadio"
            radio.BoxLabel = "Daily"
            Return radio
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlweeklyRadio() As Ext.Radio
            Dim radio As New Ext.Radio()
            Me.weeklyRadio = radio
            radio.ApplyStyleSheetSkin(Me.Page)
            radio.ID = "weeklyRadio"
            radio.BoxLabel = "Weekly"
            Return radio
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlmonthlyRadio() As Ext.Radio
            Dim radio As New Ext.Radio()
            Me.monthlyRadio = radio
            radio.ApplyStyleSheetSkin(Me.Page)
            radio.ID = "monthlyRadio"
            radio.BoxLabel = "Monthly"
            Return radio
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control60(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Radio))
            Dim once As Ext.Radio = __BuildControlonceRadio()
            __ctrl.Add(once)
            Dim daily As Ext.Radio = __BuildControldailyRadio()
            __ctrl.Add(daily)
            Dim weekly As Ext.Radio = __BuildControlweeklyRadio()
            __ctrl.Add(weekly)
            Dim monthly As Ext.Radio = __BuildControlmonthlyRadio()
            __ctrl.Add(monthly)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltypeRadioGroup() As Ext.RadioGroup
            Dim group As New Ext.RadioGroup()
            Me.typeRadioGroup = group
            group.ApplyStyleSheetSkin(Me.Page)
            group.ID = "typeRadioGroup"
            group.ColumnsNumber = 1
            group.Width = New Unit(85.0R, UnitType.Pixel)
            __BuildControl__control60(group.Items)
            Return group
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control59(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim group As Ext.RadioGroup = __BuildControltypeRadioGroup()
            __ctrl.Add(group)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control58() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.3D
            __BuildControl__control59(column.Items)
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control67(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control66() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control67))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldayRecurNumberField() As Ext.NumberField
            Dim field As New Ext.NumberField()
            Me.dayRecurNumberField = field
            field.TemplateControl = Me
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "dayRecurNumberField"
            field.AllowDecimals = False
            field.AllowNegative = False
            field.Width = New Unit(33.0R, UnitType.Pixel)
            field.AllowBlank = False
            field.FieldLabel = "Days Interval"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control69(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab) & vbCrLf & StrDup(11, vbTab) & "<span>Recur every:&nbsp;"))
            Dim field As Ext.NumberField = __BuildControldayRecurNumberField()
            parser.AddParsedSubObject(field)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab) & "&nbsp;days </span>" & vbCrLf & StrDup(10, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control68() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control69))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlweekRecurNumberField() As Ext.NumberField
            Dim field As New Ext.NumberField()
            Me.weekRecurNumberField = field
            field.TemplateControl = Me
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "weekRecurNumberField"
            field.AllowDecimals = False
            field.AllowNegative = False
            field.Width = New Unit(33.0R, UnitType.Pixel)
            field.AllowBlank = False
            field.FieldLabel = "Months Interval"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlsunCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.sunCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "sunCheckbox"
            box.BoxLabel = "Sunday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlmonCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.monCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "monCheckbox"
            box.BoxLabel = "Monday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControltueCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.tueCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "tueCheckbox"
            box.BoxLabel = "Tuesday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlwedCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.wedCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "wedCheckbox"
            box.BoxLabel = "Wednesday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlthuCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.thuCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "thuCheckbox"
            box.BoxLabel = "Thursday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlfriCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.friCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "friCheckbox"
            box.BoxLabel = "Friday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlsatCheckbox() As Ext.Checkbox
            Dim box As New Ext.Checkbox()
            Me.satCheckbox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "satCheckbox"
            box.BoxLabel = "Saturday"
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control72(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Checkbox))
            Dim sunday As Ext.Checkbox = __BuildControlsunCheckbox()
            __ctrl.Add(sunday)
            Dim monday As Ext.Checkbox = __BuildControlmonCheckbox()
            __ctrl.Add(monday)
            Dim tuesday As Ext.Checkbox = __BuildControltueCheckbox()
            __ctrl.Add(tuesday)
            Dim wednesday As Ext.Checkbox = __BuildControlwedCheckbox()
            __ctrl.Add(wednesday)
            Dim thursday As Ext.Checkbox = __BuildControlthuCheckbox()
            __ctrl.Add(thursday)
            Dim friday As Ext.Checkbox = __BuildControlfriCheckbox()
            __ctrl.Add(friday)
            Dim saturday As Ext.Checkbox = __BuildControlsatCheckbox()
            __ctrl.Add(saturday)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldayOfWeekCheckBoxGroup() As Ext.CheckboxGroup
            Dim group As New Ext.CheckboxGroup()
            Me.dayOfWeekCheckBoxGroup = group
            group.TemplateControl = Me
            group.ApplyStyleSheetSkin(Me.Page)
            group.ID = "dayOfWeekCheckBoxGroup"
            group.ColumnsWidths = New String() {"90", "90"}
            group.Vertical = False
            __BuildControl__control72(group.Items)
            Return group
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control71(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab) & "<span>Recur every:&nbsp;"))
            Dim field As Ext.NumberField = __BuildControlweekRecurNumberField()
            parser.AddParsedSubObject(field)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab) & "&nbsp;weeks on: </span>" & vbCrLf & StrDup(11, vbTab) & "<br />" & vbCrLf & StrDup(11, vbTab) & "<br />" & vbCrLf & StrDup(11, vbTab)))
            Dim group As Ext.CheckboxGroup = __BuildControldayOfWeekCheckBoxGroup()
            parser.AddParsedSubObject(group)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control70() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control71))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlmonthsTriggerField() As Ext.TriggerField
            Dim field As New Ext.TriggerField()
            Me.monthsTriggerField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "monthsTriggerField"
            field.EmptyText = "Every Month"
            field.FieldLabel = "Months"
            field.ReadOnly = True
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control78(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.TriggerField = __BuildControlmonthsTriggerField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control77() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            __BuildControl__control78(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldaysTriggerField() As Ext.TriggerField
            Dim field As New Ext.TriggerField()
            Me.daysTriggerField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "daysTriggerField"
            field.EmptyText = "Every Day"
            field.FieldLabel = "Days"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control80(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.TriggerField = __BuildControldaysTriggerField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control79() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            __BuildControl__control80(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control76(ByVal __ctrl As Ext.AnchorCollection)
            Dim monthsAnchor As Ext.Anchor = __BuildControl__control77()
            __ctrl.Add(monthsAnchor)
            Dim daysAnchor As Ext.Anchor = __BuildControl__control79()
            __ctrl.Add(daysAnchor)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control75() As Ext.FormLayout
            Dim layout As New Ext.FormLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.LabelAlign = Ext.LabelAlign.Top
            __BuildControl__control76(layout.Anchors)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control74(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
            Dim layout As Ext.FormLayout = __BuildControl__control75()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control73() As Ext.Panel
            Dim panel As New Ext.Panel()
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control74))
            panel.Border = False
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control65(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim oncePanel As Ext.Panel = __BuildControl__control66()
            __ctrl.Add(oncePanel)
            Dim dailyPanel As Ext.Panel = __BuildControl__control68()
            __ctrl.Add(dailyPanel)
            Dim weeklyPanel As Ext.Panel = __BuildControl__control70()
            __ctrl.Add(weeklyPanel)
            Dim monthlyPanel As Ext.Panel = __BuildControl__control73()
            __ctrl.Add(monthlyPanel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control64() As Ext.CardLayout
            Dim layout As New Ext.CardLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.ActiveItem = "0"
            __BuildControl__control65(layout.Items)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control63(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(8, vbTab)))
            Dim layout As Ext.CardLayout = __BuildControl__control64()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlsettingsPanel() As Ext.Panel
            Dim panel As New Ext.Panel()
            Me.settingsPanel = panel
            panel.ApplyStyleSheetSkin(Me.Page)
            panel.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control63))
            panel.Border = False
            panel.ID = "settingsPanel"
            Return panel
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control62(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim panel As Ext.Panel = __BuildControlsettingsPanel()
            __ctrl.Add(panel)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control61() As Ext.LayoutColumn
            Dim column As New Ext.LayoutColumn()
            column.ColumnWidth = 0.7D
            __BuildControl__control62(column.Items)
            Return column
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control57(ByVal __ctrl As Ext.LayoutColumnCollection)
            Dim typeColumn As Ext.LayoutColumn = __BuildControl__control58()
            __ctrl.Add(typeColumn)
            Dim settingsColumn As Ext.LayoutColumn = __BuildControl__control61()
            __ctrl.Add(settingsColumn)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control56() As Ext.ColumnLayout
            Dim layout As New Ext.ColumnLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control57(layout.Columns)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control55(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(4, vbTab)))
            Dim layout As Ext.ColumnLayout = __BuildControl__control56()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(3, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control54() As Ext.FieldSet
            Dim fieldSet As New Ext.FieldSet()
            fieldSet.ApplyStyleSheetSkin(Me.Page)
            fieldSet.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control55))
            fieldSet.AutoHeight = True
            fieldSet.Title = "Settings"
            Return fieldSet
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control53(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim fieldSet As Ext.FieldSet = __BuildControl__control54()
            __ctrl.Add(fieldSet)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control52() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            __BuildControl__control53(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control88() As Ext.Label
            Dim label As New Ext.Label()
            label.ApplyStyleSheetSkin(Me.Page)
            label.Text = "Repeat task every:"
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control87(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim label As Ext.Label = __BuildControl__control88()
            __ctrl.Add(label)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control86() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control87(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlrepeatNumberField() As Ext.NumberField
            Dim field As New Ext.NumberField()
            Me.repeatNumberField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "repeatNumberField"
            field.AllowDecimals = False
            field.AllowNegative = False
            field.AllowBlank = False
            field.Width = New Unit(33.0R, UnitType.Pixel)
            field.FieldLabel = "Repeat Interval"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control90(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.NumberField = __BuildControlrepeatNumberField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control89() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control90(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlrepeatComboBox() As Ext.ComboBox
            Dim box As New Ext.ComboBox()
            Me.repeatComboBox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "repeatComboBox"
            box.Width = New Unit(90.0R, UnitType.Pixel)
            box.StoreID = "repeatStore"
            box.ValueField = "Value"
            box.DisplayField = "Name"
            box.Editable = False
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control92(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim box As Ext.ComboBox = __BuildControlrepeatComboBox()
            __ctrl.Add(box)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control91() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control92(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control95() As Ext.Label
            Dim label As New Ext.Label()
            label.ApplyStyleSheetSkin(Me.Page)
            label.Text = "for the duration of:"
            Return label
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control94(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim label As Ext.Label = __BuildControl__control95()
            __ctrl.Add(label)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control93() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control94(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldurationNumberField() As Ext.NumberField
            Dim field As New Ext.NumberField()
            Me.durationNumberField = field
            field.ApplyStyleSheetSkin(Me.Page)
            field.ID = "durationNumberField"
            field.AllowDecimals = False
            field.AllowNegative = False
            field.AllowBlank = False
            field.Width = New Unit(33.0R, UnitType.Pixel)
            field.FieldLabel = "Duration Interval"
            Return field
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control97(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim field As Ext.NumberField = __BuildControldurationNumberField()
            __ctrl.Add(field)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control96() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control97(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control101(ByVal __ctrl As Ext.ComponentListener)
            __ctrl.Handler = "#{durationNumberField}.setVisible(index != Melviza.ScheduleControl.Ids.IndefiniteDuration)"
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control100(ByVal __ctrl As Ext.ComboBoxListeners)
            __BuildControl__control101(__ctrl.Select)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControldurationComboBox() As Ext.ComboBox
            Dim box As New Ext.ComboBox()
            Me.durationComboBox = box
            box.ApplyStyleSheetSkin(Me.Page)
            box.ID = "durationComboBox"
            box.Width = New Unit(90.0R, UnitType.Pixel)
            box.StoreID = "durationStore"
            box.ValueField = "Value"
            box.DisplayField = "Name"
            box.Editable = False
            __BuildControl__control100(box.Listeners)
            Return box
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control99(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim box As Ext.ComboBox = __BuildControldurationComboBox()
            __ctrl.Add(box)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control98() As Ext.Cell
            Dim cell As New Ext.Cell()
            cell.CellCls = "cell"
            __BuildControl__control99(cell.Items)
            Return cell
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control85(ByVal __ctrl As Ext.CellCollection)
            Dim repeatLabelCell As Ext.Cell = __BuildControl__control86()
            __ctrl.Add(repeatLabelCell)
            Dim repeatNumberCell As Ext.Cell = __BuildControl__control89()
            __ctrl.Add(repeatNumberCell)
            Dim repeatComboCell As Ext.Cell = __BuildControl__control91()
            __ctrl.Add(repeatComboCell)
            Dim durationLabelCell As Ext.Cell = __BuildControl__control93()
            __ctrl.Add(durationLabelCell)
            Dim durationNumberCell As Ext.Cell = __BuildControl__control96()
            __ctrl.Add(durationNumberCell)
            Dim durationComboCell As Ext.Cell = __BuildControl__control98()
            __ctrl.Add(durationComboCell)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control84() As Ext.TableLayout
            Dim layout As New Ext.TableLayout()
            layout.TemplateControl = Me
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.Columns = 3
            __BuildControl__control85(layout.Cells)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control83(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(4, vbTab)))
            Dim layout As Ext.TableLayout = __BuildControl__control84()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(3, vbTab)))
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControlrepetitionFieldSet() As Ext.FieldSet
            Dim fieldSet As New Ext.FieldSet()
            Me.repetitionFieldSet = fieldSet
            fieldSet.ApplyStyleSheetSkin(Me.Page)
            fieldSet.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control83))
            fieldSet.ID = "repetitionFieldSet"
            fieldSet.AutoHeight = True
            fieldSet.Title = "Repetition"
            fieldSet.CheckboxToggle = True
            fieldSet.Collapsed = True
            Return fieldSet
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control82(ByVal __ctrl As Ext.ItemsCollection(Of Ext.Component))
            Dim fieldSet As Ext.FieldSet = __BuildControlrepetitionFieldSet()
            __ctrl.Add(fieldSet)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control81() As Ext.Anchor
            Dim anchor As New Ext.Anchor()
            anchor.Horizontal = "100%"
            __BuildControl__control82(anchor.Items)
            Return anchor
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControl__control13(ByVal __ctrl As Ext.AnchorCollection)
            Dim dateTimeAnchor As Ext.Anchor = __BuildControl__control14()
            __ctrl.Add(dateTimeAnchor)
            Dim syncAnchor As Ext.Anchor = __BuildControl__control48()
            __ctrl.Add(syncAnchor)
            Dim settingsAnchor As Ext.Anchor = __BuildControl__control52()
            __ctrl.Add(settingsAnchor)
            Dim repetitionAnchor As Ext.Anchor = __BuildControl__control81()
            __ctrl.Add(repetitionAnchor)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Function __BuildControl__control12() As Ext.FormLayout
            Dim layout As New Ext.FormLayout()
            layout.ApplyStyleSheetSkin(Me.Page)
            layout.LabelWidth = 60
            __BuildControl__control13(layout.Anchors)
            Return layout
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As dialogs_schedulecontrol_ascx)
            Dim repeatStoreControl As Ext.Store = __BuildControlrepeatStore()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(repeatStoreControl)
            Dim durationStoreControl As Ext.Store = __BuildControldurationStore()
            parser.AddParsedSubObject(durationStoreControl)
            Dim layout As Ext.FormLayout = __BuildControl__control12()
            parser.AddParsedSubObject(layout)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control1))
        End Sub

        Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf)
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(vbCrLf)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & vbTab & "if (Melviza.IsAuthenticated)" & vbCrLf & vbTab & "{" & vbCrLf & StrDup(2, vbTab) & "Ext.onReady(function()" & vbCrLf & StrDup(2, vbTab) & "{" & StrDup(2, vbTab) & vbCrLf & StrDup(3, vbTab) & "if (")
            __w.Write(MyBase.ParentJsPage)
            __w.Write(")" & vbCrLf & StrDup(3, vbTab) & "{" & vbCrLf & StrDup(4, vbTab))
            __w.Write(MyBase.ParentJsPage)
            __w.Write(".schedule.init('")
            __w.Write(Me.ClientID)
            __w.Write("');" & vbCrLf & StrDup(3, vbTab) & "}" & vbCrLf & StrDup(2, vbTab) & "});" & vbCrLf & vbTab & "}" & vbCrLf & "</script>" & vbCrLf & vbCrLf)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
