' Builds the controls of a hidden modal "Select Months" window: a titled field set holding a
' three-column checkbox group, with Accept and Cancel buttons below it. FrameworkInitialize starts
' the build through __BuildControlTree, which calls __BuildControldialog, and each builder calls
' the next one down. Each builder stores the control it creates in a member field (dialog,
' monthsFieldSet, monthsCheckboxGroup, okButton). The window body and the field set body are
' template callbacks, so monthsFieldSet and monthsCheckboxGroup are set only when those templates
' are instantiated. Clicking Accept runs client script on the current schedule, and clicking
' Cancel hides the window in the browser.
Imports EvneNo.Console.Dialogs
Namespace Global.ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dialogs_schedulemonthswindow_ascx
        Inherits Global.EvneNo.Console.Dialogs.ScheduleMonthsWindow

        Private Shared __initialized As Boolean

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Relative URLs inside the control resolve against the dialog's own .ascx location,
            ' not against the page that hosts it.
            MyBase.AppRelativeVirtualPath = "~/Dialogs/ScheduleMonthsWindow.ascx"
            If Not __initialized Then
                __initialized = True
            End If
        End Sub

        Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
            Get
                ' CType throws InvalidCastException if the request's profile is not a
                ' DefaultProfile.
                Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property

        Protected ReadOnly Property ApplicationInstance As global_asax
            Get
                ' Like Profile, the cast fails unless the running application object is a
                ' global_asax.
                Return CType(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmonthsCheckboxGroup() As Global.Coolite.Ext.Web.CheckboxGroup
            Dim c As New Global.Coolite.Ext.Web.CheckboxGroup()
            monthsCheckboxGroup = c
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "monthsCheckboxGroup"
            ' With three columns and Vertical set, boxes fill each column top to bottom before
            ' moving to the next; for example, twelve boxes would give three columns of four.
            c.ColumnsNumber = 3
            c.Vertical = True
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control5(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            ' Literal whitespace controls around the group reproduce the markup's line breaks and
            ' tabs in the rendered output.
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab))
            Dim d As Global.Coolite.Ext.Web.CheckboxGroup = __BuildControlmonthsCheckboxGroup()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmonthsFieldSet() As Global.Coolite.Ext.Web.FieldSet
            Dim c As New Global.Coolite.Ext.Web.FieldSet()
            monthsFieldSet = c
            c.ApplyStyleSheetSkin(Me.Page)
            ' The body is a template, so __BuildControl__control5 and the checkbox group builder
            ' run only when the field set instantiates it.
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control5))
            c.ID = "monthsFieldSet"
            ' Puts a checkbox in the field set header that expands or collapses the set on the
            ' client.
            c.CheckboxToggle = True
            c.Title = "Only Selected"
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control4(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.Component))
            Dim c As Global.Coolite.Ext.Web.FieldSet = __BuildControlmonthsFieldSet()
            ' The field set is the only item of the layout built in __BuildControl__control3.
            __ctrl.Add(c)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As Global.Coolite.Ext.Web.ContainerLayout
            Dim c As New Global.Coolite.Ext.Web.ContainerLayout()
            c.TemplateControl = Me
            c.ApplyStyleSheetSkin(Me.Page)
            __BuildControl__control4(c.Items)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(__ctrl As System.Web.UI.Control)
            Dim c As System.Web.UI.IParserAccessor = __ctrl
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
            Dim d As Global.Coolite.Ext.Web.ContainerLayout = __BuildControl__control3()
            c.AddParsedSubObject(d)
            c.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control8(__ctrl As Global.Coolite.Ext.Web.ComponentListener)
            ' The handler is a JavaScript string run in the browser on click; it does not close
            ' the window itself.
            __ctrl.Handler = "Melviza.ScheduleControl.currentSchedule.onAcceptMonths()"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control7(__ctrl As Global.Coolite.Ext.Web.ButtonListeners)
            __BuildControl__control8(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlokButton() As Global.Coolite.Ext.Web.Button
            Dim c As New Global.Coolite.Ext.Web.Button()
            okButton = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.ID = "okButton"
            c.Text = "Accept"
            __BuildControl__control7(c.Listeners)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control11(__ctrl As Global.Coolite.Ext.Web.ComponentListener)
            ' Coolite replaces the #{dialog} token with the client ID of the control whose ID is
            ' "dialog", so the script finds the window even inside naming containers.
            __ctrl.Handler = "#{dialog}.hide()"
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(__ctrl As Global.Coolite.Ext.Web.ButtonListeners)
            __BuildControl__control11(__ctrl.Click)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As Global.Coolite.Ext.Web.Button
            Dim c As New Global.Coolite.Ext.Web.Button()
            c.ApplyStyleSheetSkin(Me.Page)
            c.Text = "Cancel"
            __BuildControl__control10(c.Listeners)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControl__control6(__ctrl As Global.Coolite.Ext.Web.ItemsCollection(Of Global.Coolite.Ext.Web.ButtonBase))
            ' Accept is added before Cancel, so it comes first in the window's button bar.
            Dim c As Global.Coolite.Ext.Web.Button = __BuildControlokButton()
            __ctrl.Add(c)
            Dim d As Global.Coolite.Ext.Web.Button = __BuildControl__control9()
            __ctrl.Add(d)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldialog() As Global.Coolite.Ext.Web.Window
            Dim c As New Global.Coolite.Ext.Web.Window()
            dialog = c
            c.ApplyStyleSheetSkin(Me.Page)
            c.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControl__control2))
            c.ID = "dialog"
            ' The window stays hidden until client script shows it.
            c.ShowOnLoad = False
            c.AutoHeight = True
            ' The width is fixed at 300 pixels, while AutoHeight lets the height follow the
            ' content.
            c.Width = New System.Web.UI.WebControls.Unit(300.0R, System.Web.UI.WebControls.UnitType.Pixel)
            c.Title = "Select Months"
            c.Modal = True
            ' Pressing Enter in the window triggers okButton, which runs the same accept handler.
            c.DefaultButton = "#{okButton}"
            c.BodyStyle = "padding:10px"
            ' The buttons go into the window's Buttons collection, not into the body template, so
            ' they are created right away with the window.
            __BuildControl__control6(c.Buttons)
            Return c
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dialogs_schedulemonthswindow_ascx)
            Dim c As Global.Coolite.Ext.Web.Window = __BuildControldialog()
            Dim d As System.Web.UI.IParserAccessor = __ctrl
            ' The window becomes the user control's first child, followed by a trailing line
            ' break.
            d.AddParsedSubObject(c)
            d.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs first, and then the child tree is built, so the children exist
            ' before the control's Init stage.
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
        End Sub
    End Class
End Namespace
