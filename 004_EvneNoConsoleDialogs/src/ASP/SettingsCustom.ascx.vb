' Builds the server-side control tree for a settings tab and wires its browser events to handler
' methods on the base class. FrameworkInitialize calls __BuildControlTree, which adds a scrolling
' main panel and a hidden color-picker window. The main panel's body holds three sections: eight
' read-only color fields with a Reset button, a timestamp checkbox, and a global section with a
' local-time checkbox, a company-name field and a Save button. Clicking a field's trigger runs
' client script. Picking a swatch in the window posts all eight field colors to
' ColorWindowOnSelect. Each build method stores its control in the matching base-class field
' before configuring it, so handlers can reach that control by name.
Imports EvneNo.Console.Dialogs
Imports Coolite.Ext.Web

Namespace Global.ASP

''' <summary>
''' Produces the Settings Colors Tab
''' </summary>
<Global.System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class controls_settingscustom_ascx
    Inherits EvneNo.Console.Controls.SettingsCustom

    ''' <summary>
    ''' Shared by every instance of this control. The constructor sets it on the first construction,
    ''' and it is never cleared.
    ''' </summary>
    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Fixes the control's virtual path so that relative URLs and resources resolve against the
        ' .ascx location, whatever page hosts it.
        MyBase.AppRelativeVirtualPath = "~/Controls/SettingsCustom.ascx"
        ' The check-then-set is not synchronized. Two instances constructed at the same time can
        ' both see False, and both then write True, so the flag ends up the same either way.
        If Not controls_settingscustom_ascx.__initialized Then
            controls_settingscustom_ascx.__initialized = True
        End If
    End Sub

    ''' <summary>
    ''' Gives typed access to the request's profile. The CType throws InvalidCastException if the
    ''' context profile is some other type.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Typed access to the running HttpApplication. It only succeeds when the application instance
    ''' is of the global_asax type, and otherwise the cast throws.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Builds the drop-down style trigger button for the Shred field. Its tooltip tells the user
    ''' that clicking opens the palette.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control9(ByVal __ctrl As FieldTrigerCollection)
        ' The trigger list gets exactly one button, so any trigger click on this field comes from
        ' it.
        Dim trigger As FieldTrigger = Me.__BuildControl__control10()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control12(ByVal __ctrl As ComponentListener)
        ' The handler is a JavaScript string that is sent to the browser and run there, not server
        ' code. The client function receives the clicked field as el, so one shared function can
        ' serve all eight color fields.
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control11(ByVal __ctrl As TriggerFieldListeners)
        ' Attaches the script to the TriggerClick listener only; other field events are left
        ' without client handlers.
        Me.__BuildControl__control12(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Creates the Shred color field. It stores the field, applies the theme skin, sets the ID,
    ''' label and width, then adds the trigger and the click listener. The field shows a color and
    ''' cannot be typed into, so a user changes it only through the palette window.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlshredColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        ' Assigned before any configuration so the base-class field already points at this
        ' instance if later steps or handlers read it.
        shredColorTriggerField = ctrl
        ' The skin is applied first, so the explicit property values set below take precedence
        ' over anything the theme supplies.
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ' The ID matters beyond the server: the palette's ExtraParams find this field through the
        ' token built from it, so renaming it means updating the Shred parameter too.
        ctrl.ID = "shredColorTriggerField"
        ' Read-only blocks typing, so the field's value changes only through the palette path.
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Shred"
        ' settingsLabel is the CSS class shared by every labelled field on this tab, giving them
        ' one label style.
        ctrl.LabelCls = "settingsLabel"
        ' Width 255 px for this field plus the 65 px label width of its FormLayout gives a fixed
        ' row size shared by all eight color fields.
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ' Triggers are added before listeners. Both collections belong to the same field, so the
        ' TriggerClick listener applies to the trigger added here.
        Me.__BuildControl__control9(ctrl.Triggers)
        Me.__BuildControl__control11(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control8(ByVal __ctrl As ItemsCollection(Of Component))
        ' The Shred field becomes the only item of its anchor, so each color field gets its own
        ' row in the form layout.
        Dim field As TriggerField = Me.__BuildControlshredColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As Anchor
        ' An Anchor with no Horizontal value, unlike the company-name anchor, which stretches to
        ' 100%.
        Dim ctrl As New Anchor()
        Me.__BuildControl__control8(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Same combo trigger and tooltip as the Shred field, built as a separate instance because a
    ''' control can only belong to one trigger collection.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control15(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control16()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control18(ByVal __ctrl As ComponentListener)
        ' Same client script as the other color fields; the el argument tells the shared function
        ' which field was clicked.
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control17(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control18(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Scrub color field. It follows the same build order and settings as the Shred field; only the
    ''' stored field, ID and label differ.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlscrubColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        scrubColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ' Referenced as #{scrubColorTriggerField} by the Scrub palette parameter, so the two must
        ' change together.
        ctrl.ID = "scrubColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Scrub"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control15(ctrl.Triggers)
        Me.__BuildControl__control17(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control14(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlscrubColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control14(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control22() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control21(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control22()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control24(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control23(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control24(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Secure color field, configured like the others with a read-only 255 px body and one palette
    ''' trigger.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlsecureColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        secureColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ' Matches the token in the Secure palette parameter; keep both in step if either is
        ' renamed.
        ctrl.ID = "secureColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Secure"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control21(ctrl.Triggers)
        Me.__BuildControl__control23(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control20(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlsecureColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control20(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control28() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control27(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control28()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control30(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control29(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control30(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Quarantine color field, built in the same order as the other color fields: store, skin,
    ''' properties, triggers, listeners.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlquarantineColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        quarantineColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ' Read by the Quarantine palette parameter through this ID.
        ctrl.ID = "quarantineColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Quarantine"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control27(ctrl.Triggers)
        Me.__BuildControl__control29(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control26(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlquarantineColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control25() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control26(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control34() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control33(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control34()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control36(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control35(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control36(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Recycle color field; its ID feeds the Recycle palette parameter.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlrecycleColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        recycleColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "recycleColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Recycle"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control33(ctrl.Triggers)
        Me.__BuildControl__control35(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control32(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlrecycleColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control31() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control32(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control40() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control39(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control40()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control42(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control41(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control42(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Ignore color field, the sixth row of the colors section.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlignoreColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        ignoreColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "ignoreColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Ignore"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control39(ctrl.Triggers)
        Me.__BuildControl__control41(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control38(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlignoreColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control37() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control38(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control46() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control45(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control46()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control48(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control47(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control48(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Creates the color field labelled "None". It still holds a color like the others and is
    ''' posted as the None parameter.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlnoneColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        noneColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "noneColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "None"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control45(ctrl.Triggers)
        Me.__BuildControl__control47(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control44(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControlnoneColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control43() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control44(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control52() As FieldTrigger
        Dim ctrl As New FieldTrigger()
        ctrl.Icon = TemplateTriggerIcon.Combo
        ctrl.Qtip = "Click to show Palette"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control51(ByVal __ctrl As FieldTrigerCollection)
        Dim trigger As FieldTrigger = Me.__BuildControl__control52()
        __ctrl.Add(trigger)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control54(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onTriggerClick(el);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control53(ByVal __ctrl As TriggerFieldListeners)
        Me.__BuildControl__control54(__ctrl.TriggerClick)
    End Sub

    ''' <summary>
    ''' Default color field, the last of the eight and the last parameter posted on palette
    ''' selection.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldefaultColorTriggerField() As TriggerField
        Dim ctrl As New TriggerField()
        defaultColorTriggerField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "defaultColorTriggerField"
        ctrl.ReadOnly = True
        ctrl.FieldLabel = "Default"
        ctrl.LabelCls = "settingsLabel"
        ctrl.Width = New System.Web.UI.WebControls.Unit(255.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control51(ctrl.Triggers)
        Me.__BuildControl__control53(ctrl.Listeners)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control50(ByVal __ctrl As ItemsCollection(Of Component))
        Dim field As TriggerField = Me.__BuildControldefaultColorTriggerField()
        __ctrl.Add(field)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control49() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control50(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control59(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' Click handling for Reset: the browser posts back to ResetColorsButtonOnClick, then passes
    ''' the result to the same client function the panel's Activate event uses, so both server
    ''' handlers must return data in the shape that function expects.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control58(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Success = "$n().Settings.Custom.onSetColors(result)"
        ' On any failure the response goes to showAjaxError instead of onSetColors, so no colors
        ' are updated in the browser.
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control59(__ctrl.EventMask)
        ' The timeout comes from the CooliteAjaxTimeout app setting and is converted to the
        ' event's Timeout type, then to Integer. A missing or non-numeric setting makes building
        ' the control fail.
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        ' Removing before adding keeps the handler attached only once, even if this build runs
        ' more than once against the same event object.
        RemoveHandler __ctrl.[Event], AddressOf Me.ResetColorsButtonOnClick
        AddHandler __ctrl.[Event], AddressOf Me.ResetColorsButtonOnClick
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control57(ByVal __ctrl As ButtonAjaxEvents)
        Me.__BuildControl__control58(__ctrl.Click)
    End Sub

    ''' <summary>
    ''' Reset button. It carries no Success or Failure handling of its own; everything is configured
    ''' on its Click ajax event.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlresetColorsButton() As Button
        Dim ctrl As New Button()
        resetColorsButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "resetColorsButton"
        ctrl.Text = "Reset"
        Me.__BuildControl__control57(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control56(ByVal __ctrl As ItemsCollection(Of Component))
        Dim resetButton As Button = Me.__BuildControlresetColorsButton()
        __ctrl.Add(resetButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control55() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control56(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the eight color rows and then the Reset row in a fixed order: Shred, Scrub, Secure,
    ''' Quarantine, Recycle, Ignore, None, Default, Reset. This order is the display order and
    ''' differs from the order of the palette parameters.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control6(ByVal __ctrl As AnchorCollection)
        Dim shredAnchor As Anchor = Me.__BuildControl__control7()
        __ctrl.Add(shredAnchor)
        Dim scrubAnchor As Anchor = Me.__BuildControl__control13()
        __ctrl.Add(scrubAnchor)
        Dim secureAnchor As Anchor = Me.__BuildControl__control19()
        __ctrl.Add(secureAnchor)
        Dim quarantineAnchor As Anchor = Me.__BuildControl__control25()
        __ctrl.Add(quarantineAnchor)
        Dim recycleAnchor As Anchor = Me.__BuildControl__control31()
        __ctrl.Add(recycleAnchor)
        Dim ignoreAnchor As Anchor = Me.__BuildControl__control37()
        __ctrl.Add(ignoreAnchor)
        Dim noneAnchor As Anchor = Me.__BuildControl__control43()
        __ctrl.Add(noneAnchor)
        Dim defaultAnchor As Anchor = Me.__BuildControl__control49()
        __ctrl.Add(defaultAnchor)
        Dim resetAnchor As Anchor = Me.__BuildControl__control55()
        __ctrl.Add(resetAnchor)
    End Sub

    ''' <summary>
    ''' Form layout for the colors section. A label width of 65 is enough for the one-word labels
    ''' here; the other two sections use 160 for longer labels.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control5() As FormLayout
        Dim ctrl As New FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.LabelWidth = 65
        Me.__BuildControl__control6(ctrl.Anchors)
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills the colors panel's body when its template is instantiated. It places the form layout
    ''' between literal whitespace so the rendered markup keeps its indentation.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control4(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' The literal line breaks and tabs are only whitespace around the layout. Dropping them
        ' changes spacing in the HTML, not behaviour.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FormLayout = Me.__BuildControl__control5()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    ''' <summary>
    ''' Colors section panel, unbordered and styled with settingsSection like the other two
    ''' sections.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control3() As Panel
        Dim ctrl As New Panel()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ' The body is a template, so its child controls are created only when the template builds
        ' into the panel, through the method passed here.
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control4))
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "Custom Match Action Colors"
        Return ctrl
    End Function

    ''' <summary>
    ''' Same mask target as the other events, so any pending request on this tab blocks the same
    ''' area.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control68(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' The checkbox's Check event posts to OnMatchesTimestampChecked. There is no Success script,
    ''' so a successful call changes nothing in the browser, and only failures are shown, through
    ''' showAjaxError.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control67(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control68(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf Me.OnMatchesTimestampChecked
        AddHandler __ctrl.[Event], AddressOf Me.OnMatchesTimestampChecked
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control66(ByVal __ctrl As CheckboxAjaxEvents)
        Me.__BuildControl__control67(__ctrl.Check)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlmatchesTimestampCheckbox() As Checkbox
        Dim ctrl As New Checkbox()
        matchesTimestampCheckbox = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "matchesTimestampCheckbox"
        ctrl.FieldLabel = "Show timestamp of first match"
        ctrl.LabelCls = "settingsLabel"
        Me.__BuildControl__control66(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control65(ByVal __ctrl As ItemsCollection(Of Component))
        Dim timestampCheckbox As Checkbox = Me.__BuildControlmatchesTimestampCheckbox()
        __ctrl.Add(timestampCheckbox)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control64() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control65(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control63(ByVal __ctrl As AnchorCollection)
        Dim timestampAnchor As Anchor = Me.__BuildControl__control64()
        __ctrl.Add(timestampAnchor)
    End Sub

    ''' <summary>
    ''' Label width 160 fits "Show timestamp of first match" and similar labels on one line.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control62() As FormLayout
        Dim ctrl As New FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.LabelWidth = 160
        Me.__BuildControl__control63(ctrl.Anchors)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control61(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FormLayout = Me.__BuildControl__control62()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    ''' <summary>
    ''' Match Data Settings section; it holds the one timestamp checkbox row.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control60() As Panel
        Dim ctrl As New Panel()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control61))
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "Match Data Settings"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control76(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' Check event for the local-time checkbox, wired like the timestamp checkbox: server handler,
    ''' shared failure display, configured timeout, no success script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control75(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control76(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf Me.OnDataLocalTimeChecked
        AddHandler __ctrl.[Event], AddressOf Me.OnDataLocalTimeChecked
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control74(ByVal __ctrl As CheckboxAjaxEvents)
        Me.__BuildControl__control75(__ctrl.Check)
    End Sub

    ''' <summary>
    ''' Local-time checkbox, the first row of the global section.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldataLocalTimeCheckbox() As Checkbox
        Dim ctrl As New Checkbox()
        dataLocalTimeCheckbox = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "dataLocalTimeCheckbox"
        ctrl.FieldLabel = "Display data times in local time"
        ctrl.LabelCls = "settingsLabel"
        Me.__BuildControl__control74(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control73(ByVal __ctrl As ItemsCollection(Of Component))
        Dim localTimeCheckbox As Checkbox = Me.__BuildControldataLocalTimeCheckbox()
        __ctrl.Add(localTimeCheckbox)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control72() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control73(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Company-name text field. It has no ajax event of its own; the Save button's click is the
    ''' only request wired in this section.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcompanyNameTextField() As TextField
        Dim ctrl As New TextField()
        companyNameTextField = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "companyNameTextField"
        ctrl.FieldLabel = "Company Name"
        ctrl.LabelCls = "settingsLabel"
        ' Width 160 px, narrower than the 255 px color fields.
        ctrl.Width = New System.Web.UI.WebControls.Unit(160.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control78(ByVal __ctrl As ItemsCollection(Of Component))
        Dim companyField As TextField = Me.__BuildControlcompanyNameTextField()
        __ctrl.Add(companyField)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control77() As Anchor
        Dim ctrl As New Anchor()
        ' The only anchor given a horizontal anchor of 100%; the other anchors leave Horizontal
        ' unset.
        ctrl.Horizontal = "100%"
        Me.__BuildControl__control78(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control83(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' Save click: posts to SaveGlobalSettingsButtonOnClick, with mask, timeout and failure display
    ''' like the other events. There is no Success script, so the form is not refreshed from the
    ''' response.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control82(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control83(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf Me.SaveGlobalSettingsButtonOnClick
        AddHandler __ctrl.[Event], AddressOf Me.SaveGlobalSettingsButtonOnClick
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control81(ByVal __ctrl As ButtonAjaxEvents)
        Me.__BuildControl__control82(__ctrl.Click)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlsaveGlobalSettingsButton() As Button
        Dim ctrl As New Button()
        saveGlobalSettingsButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.ID = "saveGlobalSettingsButton"
        ctrl.Text = "Save"
        Me.__BuildControl__control81(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control80(ByVal __ctrl As ItemsCollection(Of Component))
        Dim saveButton As Button = Me.__BuildControlsaveGlobalSettingsButton()
        __ctrl.Add(saveButton)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control79() As Anchor
        Dim ctrl As New Anchor()
        Me.__BuildControl__control80(ctrl.Items)
        Return ctrl
    End Function

    ''' <summary>
    ''' Global rows in order: local-time checkbox, company name, then Save at the bottom.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control71(ByVal __ctrl As AnchorCollection)
        Dim localTimeAnchor As Anchor = Me.__BuildControl__control72()
        __ctrl.Add(localTimeAnchor)
        Dim companyAnchor As Anchor = Me.__BuildControl__control77()
        __ctrl.Add(companyAnchor)
        Dim saveAnchor As Anchor = Me.__BuildControl__control79()
        __ctrl.Add(saveAnchor)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control70() As FormLayout
        Dim ctrl As New FormLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.LabelWidth = 160
        Me.__BuildControl__control71(ctrl.Anchors)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control69(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab))
        Dim layout As FormLayout = Me.__BuildControl__control70()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab & vbTab))
    End Sub

    ''' <summary>
    ''' Global Settings panel. It is the only one of the three section panels given an ID and stored
    ''' in a field, so code-behind can reach it by name.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlglobalSettingsPanel() As Panel
        Dim ctrl As New Panel()
        globalSettingsPanel = ctrl
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control69))
        ctrl.ID = "globalSettingsPanel"
        ctrl.Border = False
        ctrl.Cls = "settingsSection"
        ctrl.Title = "Global Settings"
        Return ctrl
    End Function

    ''' <summary>
    ''' Main panel body. It places the three sections in order, colors, match data and global, with
    ''' literal whitespace between them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim colorsPanel As Panel = Me.__BuildControl__control3()
        parser.AddParsedSubObject(colorsPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim matchDataPanel As Panel = Me.__BuildControl__control60()
        parser.AddParsedSubObject(matchDataPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim globalPanel As Panel = Me.__BuildControlglobalSettingsPanel()
        parser.AddParsedSubObject(globalPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    ''' <summary>
    ''' The mask for the panel's Activate request is the only one with a "Loading..." message; the
    ''' others mask without text.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control86(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Msg = "Loading..."
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' When the main panel is activated, the browser calls PanelOnActivate on the server and hands
    ''' the result to onSetColors, which presumably fills the color fields each time the tab is
    ''' shown.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control85(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        __ctrl.Success = "$n().Settings.Custom.onSetColors(result)"
        Me.__BuildControl__control86(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf Me.PanelOnActivate
        AddHandler __ctrl.[Event], AddressOf Me.PanelOnActivate
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control84(ByVal __ctrl As PanelAjaxEvents)
        Me.__BuildControl__control85(__ctrl.Activate)
    End Sub

    ''' <summary>
    ''' Main scrolling panel that hosts all three sections. It is stored in the panel field and
    ''' built through its body template.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlpanel() As Panel
        Dim ctrl As New Panel()
        panel = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        ctrl.Border = False
        ctrl.ID = "panel"
        ' AutoScroll lets the three stacked sections scroll when the panel is shorter than its
        ' content.
        ctrl.AutoScroll = True
        Me.__BuildControl__control84(ctrl.AjaxEvents)
        Return ctrl
    End Function

    ''' <summary>
    ''' Client handler for choosing a swatch: the picked color is passed to onSelectColor in the
    ''' browser, alongside the server ajax event on the same Select.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control92(ByVal __ctrl As ComponentListener)
        __ctrl.Handler = "$n().Settings.Custom.onSelectColor(color);"
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control91(ByVal __ctrl As ColorPaletteListeners)
        Me.__BuildControl__control92(__ctrl.[Select])
    End Sub

    ''' <summary>
    ''' Each parameter is named after one action and carries a script expression that reads the CSS
    ''' color of the matching field's element.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control96() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "None"
        ctrl.Value = "#{noneColorTriggerField}.getEl().getColor('color')"
        ' Raw mode sends the value as a JavaScript expression evaluated in the browser at request
        ' time, not as a literal string, so the current field colors are posted.
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control97() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Quarantine"
        ctrl.Value = "#{quarantineColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control98() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Ignore"
        ctrl.Value = "#{ignoreColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control99() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Recycle"
        ctrl.Value = "#{recycleColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control100() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Scrub"
        ctrl.Value = "#{scrubColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control101() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Secure"
        ctrl.Value = "#{secureColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control102() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Shred"
        ctrl.Value = "#{shredColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control103() As Parameter
        Dim ctrl As New Parameter()
        ctrl.Name = "Default"
        ctrl.Value = "#{defaultColorTriggerField}.getEl().getColor('color')"
        ctrl.Mode = ParameterMode.Raw
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the eight color parameters, each sent under its own name, in the order None,
    ''' Quarantine, Ignore, Recycle, Scrub, Secure, Shred, Default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control95(ByVal __ctrl As ParameterCollection)
        Dim noneParam As Parameter = Me.__BuildControl__control96()
        __ctrl.Add(noneParam)
        Dim quarantineParam As Parameter = Me.__BuildControl__control97()
        __ctrl.Add(quarantineParam)
        Dim ignoreParam As Parameter = Me.__BuildControl__control98()
        __ctrl.Add(ignoreParam)
        Dim recycleParam As Parameter = Me.__BuildControl__control99()
        __ctrl.Add(recycleParam)
        Dim scrubParam As Parameter = Me.__BuildControl__control100()
        __ctrl.Add(scrubParam)
        Dim secureParam As Parameter = Me.__BuildControl__control101()
        __ctrl.Add(secureParam)
        Dim shredParam As Parameter = Me.__BuildControl__control102()
        __ctrl.Add(shredParam)
        Dim defaultParam As Parameter = Me.__BuildControl__control103()
        __ctrl.Add(defaultParam)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control104(ByVal __ctrl As EventMask)
        __ctrl.ShowMask = True
        __ctrl.Target = MaskTarget.CustomTarget
        __ctrl.CustomTarget = "#{settingsCustomPanel}"
    End Sub

    ''' <summary>
    ''' Palette Select ajax event: posts the eight parameters to ColorWindowOnSelect under the
    ''' shared mask and timeout, with failures shown by showAjaxError and no success script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control94(ByVal __ctrl As ComponentAjaxEvent)
        __ctrl.Failure = "showAjaxError(result)"
        Me.__BuildControl__control95(__ctrl.ExtraParams)
        Me.__BuildControl__control104(__ctrl.EventMask)
        __ctrl.Timeout = CInt(System.Web.Compilation.AppSettingsExpressionBuilder.GetAppSetting("CooliteAjaxTimeout", GetType(BaseAjaxEvent), "Timeout"))
        RemoveHandler __ctrl.[Event], AddressOf Me.ColorWindowOnSelect
        AddHandler __ctrl.[Event], AddressOf Me.ColorWindowOnSelect
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control93(ByVal __ctrl As ColorPaletteAjaxEvents)
        Me.__BuildControl__control94(__ctrl.[Select])
    End Sub

    ''' <summary>
    ''' Palette inside the window. The same Select gets both the client listener and the server ajax
    ''' event, so a selection runs onSelectColor in the browser and also sends a request.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control90() As ColorPalette
        Dim ctrl As New ColorPalette()
        ctrl.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control91(ctrl.Listeners)
        Me.__BuildControl__control93(ctrl.AjaxEvents)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control89(ByVal __ctrl As ItemsCollection(Of Component))
        Dim palette As ColorPalette = Me.__BuildControl__control90()
        __ctrl.Add(palette)
    End Sub

    ''' <summary>
    ''' Container layout holding only the palette, so the palette fills the window body.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control88() As ContainerLayout
        Dim ctrl As New ContainerLayout()
        ctrl.TemplateControl = Me
        ctrl.ApplyStyleSheetSkin(Me.Page)
        Me.__BuildControl__control89(ctrl.Items)
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControl__control87(ByVal __ctrl As System.Web.UI.Control)
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab & vbTab))
        Dim layout As ContainerLayout = Me.__BuildControl__control88()
        parser.AddParsedSubObject(layout)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & vbTab))
    End Sub

    ''' <summary>
    ''' Color-picker window, a sibling of the main panel rather than a child of it. It holds the
    ''' palette in a padded, fixed-size body.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcolorWindow() As Window
        Dim ctrl As New Window()
        colorWindow = ctrl
        ctrl.ApplyStyleSheetSkin(Me.Page)
        ctrl.Body = New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControl__control87))
        ctrl.ID = "colorWindow"
        ' Hidden at page load; the trigger-click script is the only shown code path that can
        ' display it.
        ctrl.ShowOnLoad = False
        ctrl.Icon = CType(386, Icon)
        ctrl.Resizable = False
        ' Minimum size 165 by 125 pixels, which matters because the window cannot be resized by
        ' the user.
        ctrl.MinWidth = New System.Web.UI.WebControls.Unit(165.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.MinHeight = New System.Web.UI.WebControls.Unit(125.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.Title = "Choose Color"
        ctrl.BodyStyle = "padding:3px;"
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the main panel, then the color window, each followed by a line break, directly to this
    ''' control. Both exist as top-level children of the user control.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As controls_settingscustom_ascx)
        Dim mainPanel As Panel = Me.__BuildControlpanel()
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        parser.AddParsedSubObject(mainPanel)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        Dim paletteWindow As Window = Me.__BuildControlcolorWindow()
        parser.AddParsedSubObject(paletteWindow)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    ''' <summary>
    ''' The base initialization runs first, then the tree is built, so every child control and
    ''' handler exists before the page lifecycle's Init and postback processing reach them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
    End Sub

End Class

End Namespace
