Imports EvneNo.Console.Dialogs
Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dialogs_tasksettings_ascx
        Inherits Global.EvneNo.Console.Dialogs.TaskSettings

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.AppRelativeVirtualPath = "~/Dialogs/TaskSettings.ascx"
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
        Private Function __BuildControl__control4() As Global.Coolite.Ext.Web.RecordField
            Dim c As New Global.Coolite.Ext.Web.RecordField()
            c.Name = "Name"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As Global.Coolite.Ext.Web.RecordField
            Dim c As New Global.Coolite.Ext.Web.RecordField()
            c.Name = "Value"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control3(__ctrl As Global.Coolite.Ext.Web.RecordFieldCollection)
            Dim c As Global.Coolite.Ext.Web.RecordField = __BuildControl__control4()
            __ctrl.Add(c)
            Dim d As Global.Coolite.Ext.Web.RecordField = __BuildControl__control5()
            __ctrl.Add(d)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As Global.Coolite.Ext.Web.JsonReader
            Dim c As New Global.Coolite.Ext.Web.JsonReader()
            __BuildControl__control3(c.Fields)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control1(__ctrl As Global.Coolite.Ext.Web.ReaderCollection)
            Dim c As Global.Coolite.Ext.Web.JsonReader = __BuildControl__control2()
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstopTaskStore() As Global.Coolite.Ext.Web.Store
            Dim c As New Global.Coolite.Ext.Web.Store()
            stopTaskStore = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "stopTaskStore"
            __BuildControl__control1(c.Reader)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstopTaskComboBox() As Global.Coolite.Ext.Web.ComboBox
            Dim c As New Global.Coolite.Ext.Web.ComboBox()
            stopTaskComboBox = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "stopTaskComboBox"
            ' The combo box lists the records of stopTaskStore, found by its ID.
            c.StoreID = "stopTaskStore"
            c.ValueField = "Value"
            c.DisplayField = "Name"
            c.Editable = False
            c.Width = New System.Web.UI.WebControls.Unit(294.0R, System.Web.UI.WebControls.UnitType.Pixel)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControluserContextCheckBox() As Global.Coolite.Ext.Web.Checkbox
            Dim c As New Global.Coolite.Ext.Web.Checkbox()
            userContextCheckBox = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "userContextCheckBox"
            c.BoxLabel = "Run in the user's context"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim d As Global.Coolite.Ext.Web.ComboBox = __BuildControlstopTaskComboBox()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
            Dim e As Global.Coolite.Ext.Web.Checkbox = __BuildControluserContextCheckBox()
            c.AddParsedSubObject(e)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As Global.Coolite.Ext.Web.Panel
            Dim c As New Global.Coolite.Ext.Web.Panel()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            ' The body template runs here, so the combo box and the check box exist once the panel is built.
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control8))
            c.Border = False
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim d As Global.Coolite.Ext.Web.Panel = __BuildControl__control7()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.FieldSet
            Dim c As New Global.Coolite.Ext.Web.FieldSet()
            c.ApplyStyleSheetSkin(Me.Page)
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control6))
            c.Title = "Settings"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dialogs_tasksettings_ascx)
            Dim c As Global.Coolite.Ext.Web.Store = __BuildControlstopTaskStore()
            Dim d As System.Web.UI.IParserAccessor = __ctrl
            d.AddParsedSubObject(c)
            d.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
            Dim e As Global.Coolite.Ext.Web.FieldSet = __BuildControl__control9()
            d.AddParsedSubObject(e)
            d.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
