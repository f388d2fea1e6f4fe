Option Strict On
Option Explicit On


Imports EvneNo.Console.Dialogs
Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_treefilter_ascx
    Inherits EvneNo.Console.Controls.TreeFilter

    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.AppRelativeVirtualPath = "~/Controls/TreeFilter.ascx"
        If Not __initialized Then
            __initialized = True
        End If
    End Sub

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Global.ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,global_asax)
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltextField() As Coolite.Ext.Web.TextField
        Dim control As New Coolite.Ext.Web.TextField()
        textField = control
        control.ApplyStyleSheetSkin(Me.Page)
        control.ID = "textField"
        control.Cls = "filterTextField"
        control.InputType = Coolite.Ext.Web.InputType.Text
        control.EnableKeyEvents = True
        control.EmptyText = System.Convert.ToString(MyBase.GetGlobalResourceObject("Messages", "EmptyFilterString"), System.Globalization.CultureInfo.CurrentCulture)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As Coolite.Ext.Web.ToolTip
        Dim control As New Coolite.Ext.Web.ToolTip()
        control.ApplyStyleSheetSkin(Me.Page)
        control.Html = "Clear Filter"
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.ToolTip))
        Dim item As Coolite.Ext.Web.ToolTip = Me.__BuildControl__control4()
        __ctrl.Add(item)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlclearButton() As Coolite.Ext.Web.ToolbarButton
        Dim control As New Coolite.Ext.Web.ToolbarButton()
        clearButton = control
        control.ApplyStyleSheetSkin(Me.Page)
        control.Icon = CType(211, Coolite.Ext.Web.Icon)
        control.ID = "clearButton"
        Me.__BuildControl__control3(control.ToolTips)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Observable))
        Dim field As Coolite.Ext.Web.TextField = Me.__BuildControltextField()
        __ctrl.Add(CType(field, Coolite.Ext.Web.Observable))
        Dim button As Coolite.Ext.Web.ToolbarButton = Me.__BuildControlclearButton()
        __ctrl.Add(CType(button, Coolite.Ext.Web.Observable))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControltoolbar() As Coolite.Ext.Web.Toolbar
        Dim control As New Coolite.Ext.Web.Toolbar()
        toolbar = control
        control.ApplyStyleSheetSkin(Me.Page)
        control.ID = "toolbar"
        Me.__BuildControl__control2(control.Items)
        Return control
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_treefilter_ascx)
        Dim bar As Coolite.Ext.Web.Toolbar = Me.__BuildControltoolbar()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(bar)
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write(vbCrLf & "<div class=""x-hide-display"">" & vbCrLf & vbTab & vbCrLf & vbTab)
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "</div>" & vbCrLf & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "Ext.onReady(function()" & vbCrLf & "{" & vbTab & vbTab & vbCrLf & vbTab & vbTab & "var section = ")
        __w.Write(MyBase.Section)
        __w.Write(";" & vbCrLf & vbTab & vbTab & "if (!section)" & vbCrLf & vbTab & vbTab & "{" & vbCrLf & vbTab & vbTab & vbTab & "return;" & vbCrLf & vbTab & vbTab & "}" & vbTab & vbTab & vbCrLf & vbTab & vbTab & "var textField = ")
        __w.Write(textField.ClientID)
        __w.Write(";" & vbCrLf & vbTab & vbTab & "$assert(textField);" & vbCrLf & vbTab & vbTab & "var filter = new Melviza.FilterTextField(textField);" & vbTab & vbTab & vbCrLf & vbTab & vbTab & "section.filter = filter;" & vbCrLf & vbTab & vbTab & "filter.on('change', function(value)" & vbCrLf & vbTab & vbTab & "{" & vbCrLf & vbTab & vbTab & vbTab & "section.applyFilter(value);" & vbCrLf & vbTab & vbTab & "});" & vbCrLf & vbTab & vbTab)
        __w.Write(clearButton.ClientID)
        __w.Write(".on('click', function()" & vbCrLf & vbTab & vbTab & "{" & vbCrLf & vbTab & vbTab & vbTab & "textField.setValue('');" & vbCrLf & vbTab & vbTab & vbTab & "section.applyFilter('');" & vbCrLf & vbTab & vbTab & "});" & vbCrLf & "});" & vbCrLf & "</script>" & vbCrLf & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub
End Class
End Namespace
