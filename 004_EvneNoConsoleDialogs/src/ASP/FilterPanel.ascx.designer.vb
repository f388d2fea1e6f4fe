Option Strict On
Option Explicit On

Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Filtering = EvneNo.Console.Processing.Filtering

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Partial Public Class controls_filterpanel_ascx
    Inherits EvneNo.Console.Controls.FilterPanel

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/FilterPanel.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbuttonPlaceHolder() As PlaceHolder
        Dim __ctrl As New PlaceHolder()
        Me.buttonPlaceHolder = __ctrl
        __ctrl.ID = "buttonPlaceHolder"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlshowFilterImageButton() As ImageButton
        Dim __ctrl As New ImageButton()
        Me.showFilterImageButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "showFilterImageButton"
        __ctrl.CssClass = "filterMainButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.showFilterImageButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.showFilterImageButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldefaultButtonPanel() As Panel
        Dim __ctrl As New Panel()
        Me.defaultButtonPanel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "defaultButtonPanel"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As ImageButton = Me.__BuildControlshowFilterImageButton()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlbuttonPanel() As Panel
        Dim __ctrl As New Panel()
        Me.buttonPanel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "buttonPanel"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As PlaceHolder = Me.__BuildControlbuttonPlaceHolder()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As Panel = Me.__BuildControldefaultButtonPanel()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Panel = Me.__BuildControlbuttonPanel()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlshowFilterButtonUpdatePanel() As UpdatePanel
        Dim __ctrl As New UpdatePanel()
        Me.showFilterButtonUpdatePanel = __ctrl
        __ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        __ctrl.ID = "showFilterButtonUpdatePanel"
        __ctrl.UpdateMode = UpdatePanelUpdateMode.Conditional
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlstateConfig() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.stateConfig = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "stateConfig"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlstateFilter() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.stateFilter = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "stateFilter"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlselectedNodes() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.selectedNodes = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "selectedNodes"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlstateInfo() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.stateInfo = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "stateInfo"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlpanelsInfo() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.panelsInfo = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "panelsInfo"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcurrentListItemIndex() As HiddenField
        Dim __ctrl As New HiddenField()
        Me.currentListItemIndex = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "currentListItemIndex"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As Label
        Dim __ctrl As New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "nameLabel"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control6
        Return __ctrl
    End Function

    Public Sub __DataBinding__control6(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(TryCast(container.DataItem, Filtering.IFilterCondition).Item.Name, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As DropDownList
        Dim __ctrl As New DropDownList()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "intOperatorsList"
        __ctrl.DataSourceID = "intOperatorsSource"
        __ctrl.CssClass = "filterOperatorsList"
        __ctrl.DataTextField = "Second"
        __ctrl.DataValueField = "First"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control7
        RemoveHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.intOperatorsList_IndexChanged
        AddHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.intOperatorsList_IndexChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control7(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DropDownList = DirectCast(sender, DropDownList)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.SelectedValue = System.Convert.ToString(CInt(CType(TryCast(container.DataItem, Filtering.IntFilterCondition), Filtering.FilterCondition(Of Integer, Filtering.IntConditionOperator)).Operator), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As TextBox
        Dim __ctrl As New TextBox()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "intValueTextBox"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control8
        RemoveHandler __ctrl.TextChanged, AddressOf MyBase.intValueTextBox_TextChanged
        AddHandler __ctrl.TextChanged, AddressOf MyBase.intValueTextBox_TextChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control8(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As TextBox = DirectCast(sender, TextBox)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(CType(TryCast(container.DataItem, Filtering.IntFilterCondition), Filtering.FilterCondition(Of Integer, Filtering.IntConditionOperator)).Value, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As AjaxControlToolkit.FilteredTextBoxExtender
        Dim __ctrl As New AjaxControlToolkit.FilteredTextBoxExtender()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "filteredTextBoxExtender"
        __ctrl.TargetControlID = "intValueTextBox"
        __ctrl.FilterType = AjaxControlToolkit.FilterTypes.Numbers
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As LinkButton
        Dim __ctrl As New LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "removeLink"
        __ctrl.Text = "Remove"
        RemoveHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        AddHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control5(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterTitleColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControl__control6()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterOperatorsColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As DropDownList = Me.__BuildControl__control7()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterValuesColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As TextBox = Me.__BuildControl__control8()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As AjaxControlToolkit.FilteredTextBoxExtender = Me.__BuildControl__control9()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterRemoveLinkColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As LinkButton = Me.__BuildControl__control10()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As Label
        Dim __ctrl As New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "nameLabel"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control12
        Return __ctrl
    End Function

    Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(TryCast(container.DataItem, Filtering.IFilterCondition).Item.Name, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control13() As DropDownList
        Dim __ctrl As New DropDownList()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "stringOperatorsList"
        __ctrl.DataSourceID = "stringOperatorsSource"
        __ctrl.CssClass = "filterOperatorsList"
        __ctrl.DataTextField = "Second"
        __ctrl.DataValueField = "First"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control13
        RemoveHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.stringOperatorsList_IndexChanged
        AddHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.stringOperatorsList_IndexChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control13(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DropDownList = DirectCast(sender, DropDownList)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.SelectedValue = System.Convert.ToString(CInt(CType(TryCast(container.DataItem, Filtering.StringFilterCondition), Filtering.FilterCondition(Of String, Filtering.StringConditionOperator)).Operator), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As TextBox
        Dim __ctrl As New TextBox()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "stringValueTextBox"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control14
        RemoveHandler __ctrl.TextChanged, AddressOf MyBase.stringValueTextBox_TextChanged
        AddHandler __ctrl.TextChanged, AddressOf MyBase.stringValueTextBox_TextChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As TextBox = DirectCast(sender, TextBox)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(CType(TryCast(container.DataItem, Filtering.StringFilterCondition), Filtering.FilterCondition(Of String, Filtering.StringConditionOperator)).Value, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As LinkButton
        Dim __ctrl As New LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "removeLink"
        __ctrl.Text = "Remove"
        RemoveHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        AddHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterTitleColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControl__control12()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterOperatorsColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As DropDownList = Me.__BuildControl__control13()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterValuesColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As TextBox = Me.__BuildControl__control14()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterRemoveLinkColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As LinkButton = Me.__BuildControl__control15()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As Label
        Dim __ctrl As New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "nameLabel"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control17
        Return __ctrl
    End Function

    Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(TryCast(container.DataItem, Filtering.IFilterCondition).Item.Name, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As DropDownList
        Dim __ctrl As New DropDownList()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "dateOperatorsList"
        __ctrl.DataSourceID = "dateOperatorsSource"
        __ctrl.CssClass = "filterOperatorsList"
        __ctrl.DataTextField = "Second"
        __ctrl.DataValueField = "First"
        __ctrl.AutoPostBack = True
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control18
        RemoveHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.dateOperatorsList_IndexChanged
        AddHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.dateOperatorsList_IndexChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DropDownList = DirectCast(sender, DropDownList)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.SelectedValue = System.Convert.ToString(CInt(CType(TryCast(container.DataItem, Filtering.DateFilterCondition), Filtering.FilterCondition(Of String, Filtering.DateConditionOperator)).Operator), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As TextBox
        Dim __ctrl As New TextBox()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "stringValueTextBox"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        RemoveHandler __ctrl.TextChanged, AddressOf MyBase.dateValueTextBox_TextChanged
        AddHandler __ctrl.TextChanged, AddressOf MyBase.dateValueTextBox_TextChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As TextBox = DirectCast(sender, TextBox)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(CType(TryCast(container.DataItem, Filtering.DateFilterCondition), Filtering.FilterCondition(Of String, Filtering.DateConditionOperator)).Value, System.Globalization.CultureInfo.CurrentCulture)
        target.Visible = Not (TryCast(container.DataItem, Filtering.DateFilterCondition).Type = Filtering.DateFilterType.None)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As ImageButton
        Dim __ctrl As New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.SkinID = "imgCalendar"
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "showCalendarImageButton"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control20
        RemoveHandler __ctrl.DataBinding, AddressOf MyBase.showCalendarImageButton_DataBinding
        AddHandler __ctrl.DataBinding, AddressOf MyBase.showCalendarImageButton_DataBinding
        Return __ctrl
    End Function

    Public Sub __DataBinding__control20(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As ImageButton = DirectCast(sender, ImageButton)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Visible = TryCast(container.DataItem, Filtering.DateFilterCondition).Type = Filtering.DateFilterType.Absolute
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As AjaxControlToolkit.FilteredTextBoxExtender
        Dim __ctrl As New AjaxControlToolkit.FilteredTextBoxExtender()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "filteredTextBoxExtender"
        __ctrl.TargetControlID = "stringValueTextBox"
        __ctrl.ValidChars = "-/"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control21
        Return __ctrl
    End Function

    Public Sub __DataBinding__control21(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As AjaxControlToolkit.FilteredTextBoxExtender = DirectCast(sender, AjaxControlToolkit.FilteredTextBoxExtender)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.FilterType = If(TryCast(container.DataItem, Filtering.DateFilterCondition).Type = Filtering.DateFilterType.Absolute, AjaxControlToolkit.FilterTypes.Custom Or AjaxControlToolkit.FilterTypes.Numbers, AjaxControlToolkit.FilterTypes.Numbers)
        target.Enabled = Not (TryCast(container.DataItem, Filtering.DateFilterCondition).Type = Filtering.DateFilterType.None)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As LinkButton
        Dim __ctrl As New LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "removeLink"
        __ctrl.Text = "Remove"
        RemoveHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        AddHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control16(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterTitleColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControl__control17()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterOperatorsColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As DropDownList = Me.__BuildControl__control18()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterValuesColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As TextBox = Me.__BuildControl__control19()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As ImageButton = Me.__BuildControl__control20()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As AjaxControlToolkit.FilteredTextBoxExtender = Me.__BuildControl__control21()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterRemoveLinkColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl6 As LinkButton = Me.__BuildControl__control22()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control24() As Label
        Dim __ctrl As New Label()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "nameLabel"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control24
        Return __ctrl
    End Function

    Public Sub __DataBinding__control24(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As Label = DirectCast(sender, Label)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.Text = System.Convert.ToString(TryCast(container.DataItem, Filtering.IFilterCondition).Item.Name, System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As DropDownList
        Dim __ctrl As New DropDownList()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "listOperatorsList"
        __ctrl.DataSourceID = "listOperatorsSource"
        __ctrl.CssClass = "filterOperatorsList"
        __ctrl.DataTextField = "Second"
        __ctrl.DataValueField = "First"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control25
        RemoveHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.listOperatorsList_IndexChanged
        AddHandler __ctrl.SelectedIndexChanged, AddressOf MyBase.listOperatorsList_IndexChanged
        Return __ctrl
    End Function

    Public Sub __DataBinding__control25(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DropDownList = DirectCast(sender, DropDownList)
        Dim container As DataListItem = DirectCast(target.BindingContainer, DataListItem)
        target.SelectedValue = System.Convert.ToString(CInt(CType(TryCast(container.DataItem, Filtering.ListFilterCondition), Filtering.FilterCondition(Of System.Collections.Generic.List(Of Integer), Filtering.ListConditionOperator)).Operator), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As TextBox
        Dim __ctrl As New TextBox()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "stringValueTextBox"
        __ctrl.ReadOnly = True
        RemoveHandler __ctrl.DataBinding, AddressOf MyBase.stringValueTextBox_DataBinding
        AddHandler __ctrl.DataBinding, AddressOf MyBase.stringValueTextBox_DataBinding
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As ImageButton
        Dim __ctrl As New ImageButton()
        __ctrl.TemplateControl = Me
        __ctrl.SkinID = "imgSelect"
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "showListButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.showListButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.showListButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As LinkButton
        Dim __ctrl As New LinkButton()
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "removeLink"
        __ctrl.Text = "Remove"
        RemoveHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        AddHandler __ctrl.Click, AddressOf MyBase.removeLink_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control23(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterTitleColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControl__control24()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterOperatorsColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As DropDownList = Me.__BuildControl__control25()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterValuesColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As TextBox = Me.__BuildControl__control26()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As ImageButton = Me.__BuildControl__control27()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<td class=""filterRemoveLinkColumn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As LinkButton = Me.__BuildControl__control28()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</td>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</tr>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfilterList() As Filtering.FilterDataList
        Dim __ctrl As New Filtering.FilterDataList()
        Me.filterList = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.IntFilterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control5))
        __ctrl.StringFilterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control11))
        __ctrl.DateFilterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control16))
        __ctrl.ListFilterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control23))
        __ctrl.ID = "filterList"
        __ctrl.RepeatLayout = RepeatLayout.Flow
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcolumnsList() As DropDownList
        Dim __ctrl As New DropDownList()
        Me.columnsList = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "columnsList"
        __ctrl.DataTextField = "Name"
        __ctrl.DataValueField = "Id"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControladdFilterButton() As LinkButton
        Dim __ctrl As New LinkButton()
        Me.addFilterButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "addFilterButton"
        __ctrl.Enabled = False
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl("Add"))
        RemoveHandler __ctrl.Click, AddressOf MyBase.addFilterButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.addFilterButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControladdFilterPanel() As Panel
        Dim __ctrl As New Panel()
        Me.addFilterPanel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "addFilterPanel"
        __ctrl.CssClass = "filterColumns"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As DropDownList = Me.__BuildControlcolumnsList()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "&nbsp;&nbsp;" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As LinkButton = Me.__BuildControladdFilterButton()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterLink() As LinkButton
        Dim __ctrl As New LinkButton()
        Me.saveFilterLink = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterLink"
        __ctrl.Text = "Save Filter"
        __ctrl.Visible = False
        RemoveHandler __ctrl.Click, AddressOf MyBase.saveFilterLink_Click
        AddHandler __ctrl.Click, AddressOf MyBase.saveFilterLink_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlclearButton() As Button
        Dim __ctrl As New Button()
        Me.clearButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "clearButton"
        __ctrl.Text = "Clear Filter"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.clearButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.clearButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlacceptButton() As Button
        Dim __ctrl As New Button()
        Me.acceptButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "acceptButton"
        __ctrl.Text = "Apply Filter"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.acceptButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.acceptButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlavailableItemsLabel() As Label
        Dim __ctrl As New Label()
        Me.availableItemsLabel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "availableItemsLabel"
        __ctrl.AssociatedControlID = "availableItemsList"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl("Available Items:"))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlavailableItemsList() As ListBox
        Dim __ctrl As New ListBox()
        Me.availableItemsList = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "availableItemsList"
        __ctrl.DataTextField = "Name"
        __ctrl.DataValueField = "Id"
        __ctrl.SelectionMode = ListSelectionMode.Multiple
        __ctrl.Rows = 15
        __ctrl.CssClass = "filterListPanelListBox"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControladdButton() As HtmlInputButton
        Dim __ctrl As New HtmlInputButton()
        Me.addButton = __ctrl
        DirectCast(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        __ctrl.ID = "addButton"
        DirectCast(__ctrl, IAttributeAccessor).SetAttribute("class", "filterButton")
        __ctrl.Value = ">>"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlremoveButton() As HtmlInputButton
        Dim __ctrl As New HtmlInputButton()
        Me.removeButton = __ctrl
        DirectCast(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        __ctrl.ID = "removeButton"
        DirectCast(__ctrl, IAttributeAccessor).SetAttribute("class", "filterButton")
        __ctrl.Value = "<<"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchosenItemsLabel() As Label
        Dim __ctrl As New Label()
        Me.chosenItemsLabel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "chosenItemsLabel"
        __ctrl.AssociatedControlID = "chosenItemsList"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl("Selected Items:"))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlchosenItemsList() As ListBox
        Dim __ctrl As New ListBox()
        Me.chosenItemsList = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "chosenItemsList"
        __ctrl.DataTextField = "Name"
        __ctrl.DataValueField = "Id"
        __ctrl.SelectionMode = ListSelectionMode.Multiple
        __ctrl.Rows = 15
        __ctrl.CssClass = "filterListPanelListBox"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlacceptListButton() As Button
        Dim __ctrl As New Button()
        Me.acceptListButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "acceptListButton"
        __ctrl.Text = "Accept"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.acceptListButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.acceptListButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcancelListButton() As Button
        Dim __ctrl As New Button()
        Me.cancelListButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "cancelListButton"
        __ctrl.Text = "Cancel"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.cancelListButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.cancelListButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllistPanel() As Panel
        Dim __ctrl As New Panel()
        Me.listPanel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "listPanel"
        __ctrl.CssClass = "filterListPanel"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterPanelTitle"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<span>Select Values</span>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterPanelBody"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterListLeftPane"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControlavailableItemsLabel()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As ListBox = Me.__BuildControlavailableItemsList()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterListMoveButtons"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As HtmlInputButton = Me.__BuildControladdButton()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As HtmlInputButton = Me.__BuildControlremoveButton()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterListRightPane"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As Label = Me.__BuildControlchosenItemsLabel()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl6 As ListBox = Me.__BuildControlchosenItemsList()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterListPanelButtons"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl7 As Button = Me.__BuildControlacceptListButton()
        __parser.AddParsedSubObject(__ctrl7)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl8 As Button = Me.__BuildControlcancelListButton()
        __parser.AddParsedSubObject(__ctrl8)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllistModalPopup() As AjaxControlToolkit.ModalPopupExtender
        Dim __ctrl As New AjaxControlToolkit.ModalPopupExtender()
        Me.listModalPopup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "listModalPopup"
        __ctrl.PopupControlID = "listPanel"
        __ctrl.TargetControlID = "currentListItemIndex"
        __ctrl.DropShadow = False
        __ctrl.BackgroundCssClass = "modalBackground"
        __ctrl.OkControlID = "acceptListButton"
        __ctrl.CancelControlID = "cancelListButton"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterTitleLabel() As Label
        Dim __ctrl As New Label()
        Me.saveFilterTitleLabel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterTitleLabel"
        __ctrl.AssociatedControlID = "saveFilterTitle"
        __ctrl.Text = "Title: "
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterTitle() As TextBox
        Dim __ctrl As New TextBox()
        Me.saveFilterTitle = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterTitle"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterAccessLabel() As Label
        Dim __ctrl As New Label()
        Me.saveFilterAccessLabel = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterAccessLabel"
        __ctrl.AssociatedControlID = "saveFilterAccessList"
        __ctrl.Text = "Access: "
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterAccessList() As DropDownList
        Dim __ctrl As New DropDownList()
        Me.saveFilterAccessList = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterAccessList"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlokSaveFilterButton() As Button
        Dim __ctrl As New Button()
        Me.okSaveFilterButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "okSaveFilterButton"
        __ctrl.Text = "Accept"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.okSaveFilterButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.okSaveFilterButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlcancelSaveFilterButton() As Button
        Dim __ctrl As New Button()
        Me.cancelSaveFilterButton = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "cancelSaveFilterButton"
        __ctrl.Text = "Cancel"
        __ctrl.UseSubmitBehavior = False
        __ctrl.CssClass = "filterButton"
        RemoveHandler __ctrl.Click, AddressOf MyBase.cancelSaveFilterButton_Click
        AddHandler __ctrl.Click, AddressOf MyBase.cancelSaveFilterButton_Click
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterPanel() As Panel
        Dim __ctrl As New Panel()
        Me.saveFilterPanel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterPanel"
        __ctrl.CssClass = "saveFilterPanel"
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterPanelTitle"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<span>Save Filter as Custom Report</span>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""saveFilterPanelLabel"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As Label = Me.__BuildControlsaveFilterTitleLabel()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As TextBox = Me.__BuildControlsaveFilterTitle()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<br />" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""saveFilterPanelLabel"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As Label = Me.__BuildControlsaveFilterAccessLabel()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As DropDownList = Me.__BuildControlsaveFilterAccessList()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterListPanelButtons"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As Button = Me.__BuildControlokSaveFilterButton()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl6 As Button = Me.__BuildControlcancelSaveFilterButton()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlsaveFilterModalPopup() As AjaxControlToolkit.ModalPopupExtender
        Dim __ctrl As New AjaxControlToolkit.ModalPopupExtender()
        Me.saveFilterModalPopup = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.ID = "saveFilterModalPopup"
        __ctrl.PopupControlID = "saveFilterPanel"
        __ctrl.TargetControlID = "panelsInfo"
        __ctrl.DropShadow = False
        __ctrl.BackgroundCssClass = "modalBackground"
        __ctrl.OkControlID = "okSaveFilterButton"
        __ctrl.CancelControlID = "cancelSaveFilterButton"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control4(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterContent"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl1 As HiddenField = Me.__BuildControlstateConfig()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl2 As HiddenField = Me.__BuildControlstateFilter()
        __parser.AddParsedSubObject(__ctrl2)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl3 As HiddenField = Me.__BuildControlselectedNodes()
        __parser.AddParsedSubObject(__ctrl3)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl4 As HiddenField = Me.__BuildControlstateInfo()
        __parser.AddParsedSubObject(__ctrl4)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl5 As HiddenField = Me.__BuildControlpanelsInfo()
        __parser.AddParsedSubObject(__ctrl5)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl6 As HiddenField = Me.__BuildControlcurrentListItemIndex()
        __parser.AddParsedSubObject(__ctrl6)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<table cellpadding=""0"" cellspacing=""0"" border=""0"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl7 As Filtering.FilterDataList = Me.__BuildControlfilterList()
        __parser.AddParsedSubObject(__ctrl7)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</table>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl8 As Panel = Me.__BuildControladdFilterPanel()
        __parser.AddParsedSubObject(__ctrl8)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterPanelButtons"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div class=""filterPanelSaveBtn"">" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl9 As LinkButton = Me.__BuildControlsaveFilterLink()
        __parser.AddParsedSubObject(__ctrl9)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "<div>" & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl10 As Button = Me.__BuildControlclearButton()
        __parser.AddParsedSubObject(__ctrl10)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl11 As Button = Me.__BuildControlacceptButton()
        __parser.AddParsedSubObject(__ctrl11)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl12 As Panel = Me.__BuildControllistPanel()
        __parser.AddParsedSubObject(__ctrl12)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl13 As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControllistModalPopup()
        __parser.AddParsedSubObject(__ctrl13)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl14 As Panel = Me.__BuildControlsaveFilterPanel()
        __parser.AddParsedSubObject(__ctrl14)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab))
        Dim __ctrl15 As AjaxControlToolkit.ModalPopupExtender = Me.__BuildControlsaveFilterModalPopup()
        __parser.AddParsedSubObject(__ctrl15)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "</div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfilterUpdatePanel() As UpdatePanel
        Dim __ctrl As New UpdatePanel()
        Me.filterUpdatePanel = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control4))
        __ctrl.ID = "filterUpdatePanel"
        __ctrl.UpdateMode = UpdatePanelUpdateMode.Conditional
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control3(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
        Dim __ctrl1 As UpdatePanel = Me.__BuildControlfilterUpdatePanel()
        __parser.AddParsedSubObject(__ctrl1)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control30() As Coolite.Ext.Web.ConfigItem
        Dim __ctrl As New Coolite.Ext.Web.ConfigItem()
        __ctrl.Name = "shadow"
        __ctrl.Value = "false"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control29(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
        Dim __ctrl1 As Coolite.Ext.Web.ConfigItem = Me.__BuildControl__control30()
        __ctrl.Add(__ctrl1)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlfilterWindow() As Coolite.Ext.Web.Window
        Dim __ctrl As New Coolite.Ext.Web.Window()
        Me.filterWindow = __ctrl
        __ctrl.ApplyStyleSheetSkin(Me.Page)
        __ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control3))
        __ctrl.ID = "filterWindow"
        __ctrl.Collapsible = True
        __ctrl.IconCls = "iconFilter"
        __ctrl.Title = "Filter"
        __ctrl.ShowOnLoad = False
        __ctrl.AutoHeight = True
        __ctrl.Width = New Unit(440.0R, UnitType.Pixel)
        __ctrl.Modal = True
        __ctrl.Y = 100
        __ctrl.Resizable = False
        __ctrl.Minimizable = False
        Me.__BuildControl__control29(__ctrl.CustomConfig)
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlintOperatorsSource() As ObjectDataSource
        Dim __ctrl As New ObjectDataSource()
        Me.intOperatorsSource = __ctrl
        __ctrl.ID = "intOperatorsSource"
        __ctrl.EnableCaching = True
        __ctrl.SelectMethod = "GetIntOperators"
        __ctrl.TypeName = "EvneNo.Console.Web.FiltersOperatorsDataSource"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlstringOperatorsSource() As ObjectDataSource
        Dim __ctrl As New ObjectDataSource()
        Me.stringOperatorsSource = __ctrl
        __ctrl.ID = "stringOperatorsSource"
        __ctrl.EnableCaching = True
        __ctrl.SelectMethod = "GetStringOperators"
        __ctrl.TypeName = "EvneNo.Console.Web.FiltersOperatorsDataSource"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControldateOperatorsSource() As ObjectDataSource
        Dim __ctrl As New ObjectDataSource()
        Me.dateOperatorsSource = __ctrl
        __ctrl.ID = "dateOperatorsSource"
        __ctrl.EnableCaching = True
        __ctrl.SelectMethod = "GetDateOperators"
        __ctrl.TypeName = "EvneNo.Console.Web.FiltersOperatorsDataSource"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllistOperatorsSource() As ObjectDataSource
        Dim __ctrl As New ObjectDataSource()
        Me.listOperatorsSource = __ctrl
        __ctrl.ID = "listOperatorsSource"
        __ctrl.EnableCaching = True
        __ctrl.SelectMethod = "GetListOperators"
        __ctrl.TypeName = "EvneNo.Console.Web.FiltersOperatorsDataSource"
        Return __ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As controls_filterpanel_ascx)
        Dim __ctrl1 As UpdatePanel = Me.__BuildControlshowFilterButtonUpdatePanel()
        Dim __parser As IParserAccessor = __ctrl
        __parser.AddParsedSubObject(__ctrl1)
        Dim __ctrl2 As Coolite.Ext.Web.Window = Me.__BuildControlfilterWindow()
        __parser.AddParsedSubObject(__ctrl2)
        Dim __ctrl3 As ObjectDataSource = Me.__BuildControlintOperatorsSource()
        __parser.AddParsedSubObject(__ctrl3)
        Dim __ctrl4 As ObjectDataSource = Me.__BuildControlstringOperatorsSource()
        __parser.AddParsedSubObject(__ctrl4)
        Dim __ctrl5 As ObjectDataSource = Me.__BuildControldateOperatorsSource()
        __parser.AddParsedSubObject(__ctrl5)
        Dim __ctrl6 As ObjectDataSource = Me.__BuildControllistOperatorsSource()
        __parser.AddParsedSubObject(__ctrl6)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & "<div>" & vbCrLf & vbTab)
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & vbTab & vbCrLf & vbTab)
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & vbTab)
        parameterContainer.Controls(2).RenderControl(__w)
        __w.Write(vbCrLf & vbTab)
        parameterContainer.Controls(3).RenderControl(__w)
        __w.Write(vbCrLf & vbTab)
        parameterContainer.Controls(4).RenderControl(__w)
        __w.Write(vbCrLf & vbTab)
        parameterContainer.Controls(5).RenderControl(__w)
        __w.Write(vbCrLf & vbCrLf & vbTab & "<script type=""text/javascript"">" & vbCrLf & vbTab & vbTab)
        __w.Write(GetCreateControllerScript())
        __w.Write(" " & vbCrLf & vbTab & vbTab & "Ext.onReady(function()" & vbCrLf & vbTab & vbTab & "{" & vbCrLf & vbTab & vbTab & vbTab)
        __w.Write(Me.ClientID)
        __w.Write(".evalWindow();" & vbCrLf & vbTab & vbTab & "});" & vbCrLf & vbTab & "</script>" & vbCrLf & vbCrLf & "</div>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
