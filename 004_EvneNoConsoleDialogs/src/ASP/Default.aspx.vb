Imports EvneNo.Console.Dialogs
Imports System
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Namespace Global.ASP
    ''' <summary>
    ''' Page class that builds its whole control tree in code. FrameworkInitialize drives the build
    ''' through __BuildControlTree, which adds the doctype and html literals, the head and the form.
    ''' Each nested __BuildControl method creates one control, usually stores it in its field, and
    ''' hands it up to its caller, so the call chain mirrors the nesting on the page. The form holds
    ''' two script managers, several standalone dialog user controls and a Coolite viewport. The
    ''' viewport's border layout has a header strip, a collapsible sidebar and a center card layout
    ''' with four content areas.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class default_aspx
        Inherits EvneNo.Console.[Default]
        Implements System.Web.SessionState.IRequiresSessionState, System.Web.IHttpHandler

        ''' <summary>
        ''' Shared by every instance and request. It turns True once the first constructor call has
        ''' built the dependency list.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Wrapped list of files that the page depends on. It is built once and handed to every
        ''' later instance in FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        ''' <summary>
        ''' Runs once for each page instance, which means once per request. Only the first call
        ''' fills the shared dependency list. Every call sets the virtual path and the script
        ''' timeout on its own instance. FrameworkInitialize reads the shared list later, so the
        ''' list has to exist before that method runs on any instance.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' Relative URLs on the page, such as favicon.ico and the ~/ paths, resolve against
            ' this location.
            MyBase.AppRelativeVirtualPath = "~/Default.aspx"
            ' While the flag is still False, the block builds the list. After the first pass has
            ' stored the list and set the flag, later instances go straight from the path
            ' assignment to the timeout line.
            If Not default_aspx.__initialized Then
                ' A VB array bound is the highest index, so 42 gives 43 slots, 0 through 42, one
                ' per file. Adding a user control to the page means raising the bound and adding
                ' its path, so that edits to the new file are tracked for this page too.
                Dim dependencies(42) As String
                ' Entries use ~/ paths, so they resolve from the application root whatever folder
                ' the request came from. Three entries have no build method in this class but stay
                ' on the list like the rest: FilterPanel.ascx at index 0, TaskSettings.ascx at 24
                ' and ScheduleControl.ascx at 38.
                dependencies(0) = "~/Controls/FilterPanel.ascx"
                ' Most entries pair one path with one control type built below. Here
                ' MatchData.ascx pairs with controls_matchdata_ascx, the control shown in the
                ' Match Data tab.
                dependencies(1) = "~/Controls/MatchData.ascx"
                dependencies(2) = "~/Controls/PolicyManagementContent.ascx"
                dependencies(3) = "~/Controls/Summary.ascx"
                ' LoginDialog.ascx backs the login control. That dialog is placed directly in
                ' mainForm rather than inside a layout card.
                dependencies(4) = "~/Dialogs/LoginDialog.ascx"
                dependencies(5) = "~/Dialogs/EditTagDialog.ascx"
                dependencies(6) = "~/Controls/SettingsAD.ascx"
                dependencies(7) = "~/Controls/EndpointsTree.ascx"
                dependencies(8) = "~/Dialogs/AddRoleDialog.ascx"
                dependencies(9) = "~/Dialogs/EditServiceScheduleDialog.ascx"
                dependencies(10) = "~/Dialogs/DataSelectorDialog.ascx"
                dependencies(11) = "~/Dialogs/LocationPropertiesDialog.ascx"
                dependencies(12) = "~/Dialogs/SearchNowDialog.ascx"
                dependencies(13) = "~/Dialogs/ExportScheduleDialog.ascx"
                dependencies(14) = "~/Dialogs/EditPolicySettingDialog.ascx"
                dependencies(15) = "~/Controls/SettingsMappings.ascx"
                dependencies(16) = "~/Dialogs/ExportDialog.ascx"
                dependencies(17) = "~/Dialogs/ClientUpdateDialog.ascx"
                dependencies(18) = "~/Controls/MatchDataHistory.ascx"
                dependencies(19) = "~/Controls/SettingsService.ascx"
                dependencies(20) = "~/Dialogs/EditTaskDialog.ascx"
                dependencies(21) = "~/Dialogs/ScheduleDaysWindow.ascx"
                dependencies(22) = "~/Controls/Reports.ascx"
                dependencies(23) = "~/Dialogs/EditPolicyDialog.ascx"
                dependencies(24) = "~/Dialogs/TaskSettings.ascx"
                dependencies(25) = "~/Controls/SettingsUsers.ascx"
                dependencies(26) = "~/Dialogs/LogDataExcludeDialog.ascx"
                dependencies(27) = "~/Controls/EndpointsStatus.ascx"
                dependencies(28) = "~/Controls/SettingsData.ascx"
                ' The page lists itself, so an edit to its own file also counts as a change.
                dependencies(29) = "~/Default.aspx"
                dependencies(30) = "~/Dialogs/AddUserDialog.ascx"
                dependencies(31) = "~/Controls/ReportsTree.ascx"
                dependencies(32) = "~/Controls/SettingsResources.ascx"
                dependencies(33) = "~/Controls/LogData.ascx"
                ' This single entry covers both TreeFilter instances, reportsFilter and
                ' endpointsFilter. The list names each file once, however many times the page uses
                ' it.
                dependencies(34) = "~/Controls/TreeFilter.ascx"
                dependencies(35) = "~/Dialogs/ChangePwdDialog.ascx"
                dependencies(36) = "~/Dialogs/EditEndpointDialog.ascx"
                dependencies(37) = "~/Controls/SettingsRoles.ascx"
                dependencies(38) = "~/Dialogs/ScheduleControl.ascx"
                ' The path keeps the spelling PolicyManagmentTree, matching the type
                ' controls_policymanagmenttree_ascx. That type is used for
                ' policyManagementTreeControl, whose ID is spelled differently.
                dependencies(39) = "~/Controls/PolicyManagmentTree.ascx"
                dependencies(40) = "~/Dialogs/MatchDataExcludeDialog.ascx"
                dependencies(41) = "~/Dialogs/ScheduleMonthsWindow.ascx"
                ' Index 42 is the last slot the declared bound allows. Writing dependencies(43)
                ' without first raising the bound throws IndexOutOfRangeException on the first
                ' request, before the flag is set, so every later request would hit it again.
                dependencies(42) = "~/Controls/SettingsCustom.ascx"
                ' Wrapping happens only here; every later request reuses the result.
                default_aspx.__fileDependencies = MyBase.GetWrappedFileDependencies(dependencies)
                ' Set last, after the list has been stored.
                default_aspx.__initialized = True
            End If
            ' ScriptTimeout is in seconds: 30,000,000 / 86,400 ≈ 347 days. ASP.NET enforces this
            ' limit only when debug compilation is off. It is set on every instance, not only the
            ' first.
            MyBase.Server.ScriptTimeout = 30000000
        End Sub

        #Region "Properties"
        ''' <summary>
        ''' Gets the current Profile object for the logged in user
        ''' </summary>
        Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
            Get
                ' DirectCast throws InvalidCastException if the profile is of any other type; a
                ' Nothing profile passes through as Nothing.
                Return DirectCast(Me.Context.Profile, System.Web.Profile.DefaultProfile)
            End Get
        End Property
        ''' <summary>
        ''' Shadows the base property with the application's global_asax type, so members defined
        ''' there can be reached without a cast at each use.
        ''' </summary>
        Protected Shadows ReadOnly Property ApplicationInstance() As global_asax
            Get
                ' Same cast rule: any other application type throws InvalidCastException.
                Return DirectCast(Me.Context.ApplicationInstance, global_asax)
            End Get
        End Property
        #End Region

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            Dim ctrl As HtmlTitle = New HtmlTitle()
            Dim parser As IParserAccessor = ctrl
            ' The title text is added as a LiteralControl child of HtmlTitle rather than set
            ' through a property. The literal renders as written between the title tags.
            parser.AddParsedSubObject(New LiteralControl("EvneNo Enterprise Console"))
            Return ctrl
        End Function

        ''' <summary>
        ''' Creates the Coolite script container placed in the head. Unlike most Coolite controls in
        ''' this class, it gets no ApplyStyleSheetSkin call and no properties other than its ID.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlextScriptContainer() As Coolite.Ext.Web.ScriptContainer
            Dim ctrl As Coolite.Ext.Web.ScriptContainer = New Coolite.Ext.Web.ScriptContainer()
            ' Storing the control in the field of the same name lets page code use it once the
            ' tree is built. The build methods below that have a matching field assign it straight
            ' after construction, before any property is set.
            Me.extScriptContainer = ctrl
            ctrl.ID = "extScriptContainer"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the link element for the page icon. rel and type go through
        ''' IAttributeAccessor.SetAttribute because HtmlLink exposes only Href as a typed property.
        ''' Both attributes render exactly as given.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlIconLink() As HtmlLink
            Dim ctrl As HtmlLink = New HtmlLink()
            ' The href is relative, so the browser resolves it against the page URL and the icon
            ' file must be reachable next to this page.
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("rel", "icon")
            ctrl.Href = "favicon.ico"
            DirectCast(ctrl, IAttributeAccessor).SetAttribute("type", "image/x-icon")
            Return ctrl
        End Function

        ''' <summary>
        ''' Assembles the head from three child builders. AddParsedSubObject appends in call order,
        ''' so the page renders the title, then the script container, then the icon link.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead() As HtmlHead
            ' ASP.NET needs a server-side head control to emit the style sheet links of the theme
            ' set in __BuildControlTree. A page that has a theme but no such head throws
            ' InvalidOperationException.
            Dim ctrl As HtmlHead = New HtmlHead("head")
            Dim pageTitle As HtmlTitle = __BuildControlTitle()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(pageTitle)
            Dim scriptContainer As Coolite.Ext.Web.ScriptContainer = __BuildControlextScriptContainer()
            parser.AddParsedSubObject(scriptContainer)
            Dim iconLink As HtmlLink = __BuildControlIconLink()
            parser.AddParsedSubObject(iconLink)
            Return ctrl
        End Function

        ''' <summary>
        ''' A page may hold only one System.Web.UI.ScriptManager, and adding a second throws
        ''' InvalidOperationException. It is the first control in mainForm, so controls added after
        ''' it can find it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlscriptManager() As System.Web.UI.ScriptManager
            Dim ctrl As System.Web.UI.ScriptManager = New System.Web.UI.ScriptManager()
            Me.scriptManager = ctrl
            ctrl.ID = "scriptManager"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Coolite script manager. This control is distinct from the ASP.NET
        ''' ScriptManager built just before it, and both sit in mainForm in that order. It is
        ''' skinned, named, and given its state provider and resource URL setting.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlextjsScriptManager() As Coolite.Ext.Web.ScriptManager
            Dim ctrl As Coolite.Ext.Web.ScriptManager = New Coolite.Ext.Web.ScriptManager()
            Me.extjsScriptManager = ctrl
            ' The skin is applied before the assignments below, so StateProvider and
            ' CleanResourceUrl, as set here, override whatever a style sheet theme skin supplies
            ' for them. The other build methods that call ApplyStyleSheetSkin keep the same order:
            ' skin first, then assignments.
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "extjsScriptManager"
            ' The state provider is given as a raw enum number, not a name; the number must match
            ' a defined member of the Coolite enum.
            ctrl.StateProvider = CType(2, Coolite.Ext.Web.StateProvider)
            ctrl.CleanResourceUrl = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the match-data exclude dialog. It is one of two exclude dialogs added to mainForm
        ''' ahead of the viewport, so both sit outside every layout region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmatchDataExclude() As dialogs_matchdataexcludedialog_ascx
            Dim ctrl As dialogs_matchdataexcludedialog_ascx = New dialogs_matchdataexcludedialog_ascx()
            Me.matchDataExclude = ctrl
            ' InitializeAsUserControl binds the code-created user control to this page before it
            ' joins the tree. A UserControl is a naming container, so the ID set next becomes part
            ' of the client IDs of the controls inside it.
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "matchDataExclude"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the log-data exclude dialog. Like matchDataExclude, it sits directly in mainForm,
        ''' just before the viewport.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllogDataExclude() As dialogs_logdataexcludedialog_ascx
            Dim ctrl As dialogs_logdataexcludedialog_ascx = New dialogs_logdataexcludedialog_ascx()
            Me.logDataExclude = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "logDataExclude"
            Return ctrl
        End Function

        ''' <summary>
        ''' Configures both sides of the logout click. The two strings are client script that the
        ''' browser runs after the AJAX request returns. Success calls reloadWindow, and failure
        ''' passes the request's result to showAjaxError.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlLogoutClick(ByVal __ctrl As Coolite.Ext.Web.ComponentAjaxEvent)
            __ctrl.Success = "reloadWindow()"
            __ctrl.Failure = "showAjaxError(result)"
            ' Removing before adding keeps exactly one subscription if this method runs again on
            ' the same event object. One click then never runs the logout handler twice.
            RemoveHandler __ctrl.[Event], AddressOf MyBase.LogoutButtonOnClick
            ' The server side of the click runs in the base class method.
            AddHandler __ctrl.[Event], AddressOf MyBase.LogoutButtonOnClick
        End Sub

        ''' <summary>
        ''' Reached from __BuildControllogoutButton with the button's AjaxEvents collection. It
        ''' hands only the Click event object on to __BuildControlLogoutClick.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlLogoutAjaxEvents(ByVal __ctrl As Coolite.Ext.Web.ButtonAjaxEvents)
            ' Click is the only AJAX event wired on the logout button.
            __BuildControlLogoutClick(__ctrl.Click)
        End Sub

        ''' <summary>
        ''' Builds the logout link button shown in the header. TemplateControl names this page as
        ''' the template that contains the button and is set before skinning. The server handler for
        ''' the click is LogoutButtonOnClick in the base class.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllogoutButton() As Coolite.Ext.Web.LinkButton
            Dim ctrl As Coolite.Ext.Web.LinkButton = New Coolite.Ext.Web.LinkButton()
            Me.logoutButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "logoutButton"
            ctrl.Text = "Logout"
            ' AjaxEvents is read from the button and configured in place. The Click handler is
            ' therefore attached before the button is returned to the north panel body.
            __BuildControlLogoutAjaxEvents(ctrl.AjaxEvents)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the north panel. The HTML literals form a header with a left div and a
        ''' right div, and the logout button is placed inside the right one.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNorthPanelBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The tab runs only indent the emitted HTML; they have no effect on what is shown.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab) & "<div id=""contentHeader"">" & vbCrLf & StrDup(8, vbTab) & "<div id=""contentHeaderLeft"">" & vbCrLf & StrDup(9, vbTab) & "&nbsp;" & vbCrLf & StrDup(8, vbTab) & "</div>" & vbCrLf & StrDup(8, vbTab) & "<div id=""contentHeaderRight"">" & vbCrLf & StrDup(9, vbTab)))
            ' The button is added between the literal that opens contentHeaderRight and the
            ' literal that closes it, so it renders inside that div. The left div holds only a
            ' non-breaking space.
            Dim button As Coolite.Ext.Web.LinkButton = __BuildControllogoutButton()
            parser.AddParsedSubObject(button)
            ' This literal closes both divs opened in the first literal. Changing the markup in
            ' one literal without the other leaves the emitted HTML unbalanced.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(8, vbTab) & "</div>" & vbCrLf & StrDup(7, vbTab) & "</div>" & vbCrLf & StrDup(6, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the header panel of the north region. It has no title bar and no border, a fixed
        ''' height of 45 px, and a transparent body, so whatever lies behind the panel shows
        ''' through.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnorthViewPortPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.northViewPortPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ' The body is a template: __BuildControlNorthPanelBody runs when the panel
            ' instantiates it, not at this line. Every Body assignment in this class works the
            ' same way.
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlNorthPanelBody))
            ctrl.ID = "northViewPortPanel"
            ctrl.Header = False
            ctrl.Height = New Unit(45.0, UnitType.Pixel)
            ctrl.BodyStyle = "background-color:transparent"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Puts the header panel into the north region's items. It is the only item there.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNorthItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlnorthViewPortPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' Configures the north region of the outer border layout and fills it with the header
        ''' panel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNorthRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            ' The header region cannot be collapsed; the west region is the only collapsible one.
            __ctrl.Collapsible = False
            __BuildControlNorthItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Builds the endpoints tree user control that lives in the first sidebar card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsTreeControl() As controls_endpointstree_ascx
            Dim ctrl As controls_endpointstree_ascx = New controls_endpointstree_ascx()
            Me.endpointsTreeControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "endpointsTreeControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the endpoints sidebar card. It wraps the tree in indentation literals,
        ''' and the opening and closing tab counts (18 and 17) only shape the HTML source.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlEndpointsSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(18, vbTab)))
            Dim child As controls_endpointstree_ascx = __BuildControlendpointsTreeControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(17, vbTab)))
        End Sub

        ''' <summary>
        ''' First card, index 0, in the sidebar card layout. It has no border, so it blends into the
        ''' sidebar. Its content comes from __BuildControlEndpointsSidebarBody.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsSidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.endpointsSidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlEndpointsSidebarBody))
            ctrl.ID = "endpointsSidebarPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the reports tree user control shown in the second sidebar card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsTreeControl() As controls_reportstree_ascx
            Dim ctrl As controls_reportstree_ascx = New controls_reportstree_ascx()
            Me.reportsTreeControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "reportsTreeControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the reports sidebar card. It has the same shape as the endpoints body,
        ''' with the reports tree in the middle.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlReportsSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(18, vbTab)))
            Dim child As controls_reportstree_ascx = __BuildControlreportsTreeControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(17, vbTab)))
        End Sub

        ''' <summary>
        ''' Second card, index 1, in the sidebar card layout. Apart from its ID and its body method,
        ''' it is configured like the endpoints card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsSidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.reportsSidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlReportsSidebarBody))
            ctrl.ID = "reportsSidebarPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Resources menu item, the first entry in the settings menu.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingResourcesMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingResourcesMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingResourcesMenuItem"
            ctrl.Text = "Resources"
            ' The icon is picked by numeric Icon value, not by name, and the number must be a
            ' defined member. The last three items use a CSS class instead.
            ctrl.Icon = CType(967, Coolite.Ext.Web.Icon)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Personal Settings item. Its IDs use the word Custom, which matches the
        ''' settingsCustomPanel card at the same position.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingCustomMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingCustomMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingCustomMenuItem"
            ctrl.Text = "Personal Settings"
            ' The same numeric-icon rule applies here as for the Resources item.
            ctrl.Icon = CType(377, Coolite.Ext.Web.Icon)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Data item, the third entry in the settings menu, which pairs with
        ''' settingsDataPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingDataMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingDataMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingDataMenuItem"
            ctrl.Text = "Data"
            ' The icon is again a raw Icon number that must name a defined member.
            ctrl.Icon = CType(478, Coolite.Ext.Web.Icon)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Data Mappings item. Its ID uses Map, while the matching card is
        ''' settingsMappingsPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingMapMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingMapMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingMapMenuItem"
            ctrl.Text = "Data Mappings"
            ctrl.Icon = CType(83, Coolite.Ext.Web.Icon)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Active Directory item. Its ID settingADMenuItem pairs with the card
        ''' settingsADPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingADMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingADMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingADMenuItem"
            ctrl.Text = "Active Directory"
            ctrl.Icon = CType(917, Coolite.Ext.Web.Icon)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Users item. IconCls names a CSS class instead of a numeric Icon, so the
        ''' icon's look depends on the style sheets that define iconUsers.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingUsersMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingUsersMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingUsersMenuItem"
            ctrl.Text = "Users"
            ctrl.IconCls = "iconUsers"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the Roles item, which is styled through the CSS class iconRole.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingRolesMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingRolesMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingRolesMenuItem"
            ctrl.Text = "Roles"
            ctrl.IconCls = "iconRole"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds Service Jobs, the last menu item, which is styled through the CSS class
        ''' iconSchedule.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingServiceMenuItem() As Coolite.Ext.Web.MenuItem
            Dim ctrl As Coolite.Ext.Web.MenuItem = New Coolite.Ext.Web.MenuItem()
            Me.settingServiceMenuItem = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingServiceMenuItem"
            ctrl.Text = "Service Jobs"
            ctrl.IconCls = "iconSchedule"
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the eight items in the same order as the cards in __BuildControlSettingsCards, so
        ''' item n and card n name the same area, from Resources at 0 to Service Jobs at 7. Adding
        ''' an area in one list and not the other breaks that pairing.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsMenuItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.BaseMenuItem))
            Dim resourcesItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingResourcesMenuItem()
            __ctrl.Add(resourcesItem)
            Dim customItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingCustomMenuItem()
            __ctrl.Add(customItem)
            Dim dataItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingDataMenuItem()
            __ctrl.Add(dataItem)
            Dim mapItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingMapMenuItem()
            __ctrl.Add(mapItem)
            Dim adItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingADMenuItem()
            __ctrl.Add(adItem)
            Dim usersItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingUsersMenuItem()
            __ctrl.Add(usersItem)
            Dim rolesItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingRolesMenuItem()
            __ctrl.Add(rolesItem)
            Dim serviceItem As Coolite.Ext.Web.MenuItem = __BuildControlsettingServiceMenuItem()
            __ctrl.Add(serviceItem)
        End Sub

        ''' <summary>
        ''' Receives the MenuPanel's Menu and passes its Items collection on to be filled.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsMenu(ByVal __ctrl As Coolite.Ext.Web.Menu)
            __BuildControlSettingsMenuItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Builds the settings menu panel, which lists the eight settings areas inside the
        ''' sidebar's settings card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsMenuPanel() As Coolite.Ext.Web.MenuPanel
            Dim ctrl As Coolite.Ext.Web.MenuPanel = New Coolite.Ext.Web.MenuPanel()
            Me.settingsMenuPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingsMenuPanel"
            ' Cls adds the class settingsMenu to the panel's element for styling.
            ctrl.Cls = "settingsMenu"
            __BuildControlSettingsMenu(ctrl.Menu)
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the menu panel as the single item of the fit layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsSidebarItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim menuPanel As Coolite.Ext.Web.MenuPanel = __BuildControlsettingsMenuPanel()
            __ctrl.Add(menuPanel)
        End Sub

        ''' <summary>
        ''' Fit layout for the settings sidebar card. An Ext fit layout stretches its single child
        ''' to the container's size, so the menu panel fills the card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSettingsSidebarLayout() As Coolite.Ext.Web.FitLayout
            Dim ctrl As Coolite.Ext.Web.FitLayout = New Coolite.Ext.Web.FitLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            __BuildControlSettingsSidebarItems(ctrl.Items)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the settings sidebar card, wrapping the fit layout in indentation
        ''' literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(18, vbTab)))
            Dim layout As Coolite.Ext.Web.FitLayout = __BuildControlSettingsSidebarLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(17, vbTab)))
        End Sub

        ''' <summary>
        ''' Third card, index 2, in the sidebar card layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsSidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsSidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsSidebarBody))
            ctrl.ID = "settingsSidebarPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the policy management tree user control for the fourth sidebar card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpolicyManagementTreeControl() As controls_policymanagmenttree_ascx
            Dim ctrl As controls_policymanagmenttree_ascx = New controls_policymanagmenttree_ascx()
            Me.policyManagementTreeControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "policyManagementTreeControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the policy sidebar card, wrapping the tree in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlPolicyManagementSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(18, vbTab)))
            Dim child As controls_policymanagmenttree_ascx = __BuildControlpolicyManagementTreeControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(17, vbTab)))
        End Sub

        ''' <summary>
        ''' Fourth card, index 3, in the sidebar card layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpolicyManagementSidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.policyManagementSidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPolicyManagementSidebarBody))
            ctrl.ID = "policyManagementSidebarPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' The sidebar cards go in the order endpoints 0, reports 1, settings 2, policy 3. The
        ''' center content cards go in the order endpoints 0, reports 1, policy 2, settings 3. Index
        ''' 2 and index 3 therefore name different areas in the two card layouts.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavSidebarCards(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim endpointsPanel As Coolite.Ext.Web.Panel = __BuildControlendpointsSidebarPanel()
            __ctrl.Add(endpointsPanel)
            Dim reportsPanel As Coolite.Ext.Web.Panel = __BuildControlreportsSidebarPanel()
            __ctrl.Add(reportsPanel)
            Dim settingsPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsSidebarPanel()
            __ctrl.Add(settingsPanel)
            Dim policyPanel As Coolite.Ext.Web.Panel = __BuildControlpolicyManagementSidebarPanel()
            __ctrl.Add(policyPanel)
        End Sub

        ''' <summary>
        ''' Card layout for the sidebar's upper area. It shows one of the four sidebar cards at a
        ''' time.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlNavSidebarCardLayout() As Coolite.Ext.Web.CardLayout
            Dim ctrl As Coolite.Ext.Web.CardLayout = New Coolite.Ext.Web.CardLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' Index "0" shows the endpoints tree first, matching the endpoint data card shown
            ' first in the center.
            ctrl.ActiveItem = "0"
            __BuildControlNavSidebarCards(ctrl.Items)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of navSidebarPanel, wrapping the sidebar card layout in indentation
        ''' literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim layout As Coolite.Ext.Web.CardLayout = __BuildControlNavSidebarCardLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(14, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds navSidebarPanel, the borderless panel whose body holds the sidebar card layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnavSidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.navSidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlNavSidebarBody))
            ctrl.ID = "navSidebarPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds navSidebarPanel as the only item of the inner center region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavSidebarItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlnavSidebarPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' Center region of the inner border layout, which is the only region that layout defines.
        ''' Nothing beyond its items is configured.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavSidebarRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            __BuildControlNavSidebarItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Border layout with a center region only. Ext border layouts require a center region, and
        ''' with no other region defined, that region takes the whole panel body.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSidebarCenterLayout() As Coolite.Ext.Web.BorderLayout
            Dim ctrl As Coolite.Ext.Web.BorderLayout = New Coolite.Ext.Web.BorderLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            __BuildControlNavSidebarRegion(ctrl.Center)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the unnamed panel, wrapping the inner border layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarCenterBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
            Dim layout As Coolite.Ext.Web.BorderLayout = __BuildControlSidebarCenterLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
        End Sub

        ''' <summary>
        ''' Panel with no ID and no field, so page code cannot reach it by name. It only wraps the
        ''' inner border layout in the upper sidebar area.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSidebarCenterPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSidebarCenterBody))
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the unnamed panel as the only item of the sidebar layout's center region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarCenterItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlSidebarCenterPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' Center region of the sidebar layout, the upper area that shows the current sidebar card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarCenterRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            ' The split lets the user drag the boundary with the navigation area below; this
            ' region never shrinks under 180 px.
            __ctrl.Collapsible = False
            __ctrl.Split = True
            __ctrl.MinHeight = New Unit(180.0, UnitType.Pixel)
            __BuildControlSidebarCenterItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Builds the buttonSelector entry of the endpoints button's custom config.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlEndpointsNavSelector() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "buttonSelector"
            ' buttonSelector tells the Ext button which element of its template is the button
            ' element. With these templates that is the first span, the one that holds the text.
            item.Value = "span:first"
            ' Mode Value sends the setting as a quoted string. The template item built next leaves
            ' Mode unset, and its value is script that constructs an Ext.Template.
            item.Mode = Coolite.Ext.Web.ParameterMode.Value
            Return item
        End Function

        ''' <summary>
        ''' Builds the template entry. Its value is client script that constructs an Ext.Template
        ''' with an icon div followed by a span that holds the text.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlEndpointsNavTemplate() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "template"
            ' {0} in the template is filled with the button text. The inner div id
            ' endpointsNavButton_tipTarget is written out literally, so it must stay unique on the
            ' page. Each of the other three buttons carries its own id of the same form.
            item.Value = "new Ext.Template('<div><div id=endpointsNavButton_tipTarget  class=iconNavEndpoints></div><div><span>{0}</span></div></div>')"
            Return item
        End Function

        ''' <summary>
        ''' Adds the selector entry and then the template entry to the button's CustomConfig
        ''' collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlEndpointsNavConfig(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
            Dim selectorItem As Coolite.Ext.Web.ConfigItem = __BuildControlEndpointsNavSelector()
            __ctrl.Add(selectorItem)
            Dim templateItem As Coolite.Ext.Web.ConfigItem = __BuildControlEndpointsNavTemplate()
            __ctrl.Add(templateItem)
        End Sub

        ''' <summary>
        ''' Builds the Endpoint Data navigation button, the first of four toggle buttons in the
        ''' sidebar's lower area.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsNavButton() As Coolite.Ext.Web.Button
            Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
            Me.endpointsNavButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "endpointsNavButton"
            ctrl.Text = "Endpoint Data"
            ctrl.EnableToggle = True
            ' All four navigation buttons share the toggle group Nav. Ext releases the other
            ' buttons in a group when one is pressed, so at most one stays pressed.
            ctrl.ToggleGroup = "Nav"
            ' Visible is set explicitly only on this button and the policy button. The reports and
            ' settings buttons leave it at its default.
            ctrl.Visible = True
            ' Cls gives each button the shared class navButton plus one of its own, here
            ' epNavButton.
            ctrl.Cls = "navButton epNavButton"
            ctrl.IconCls = "navButtonIcon"
            __BuildControlEndpointsNavConfig(ctrl.CustomConfig)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the buttonSelector entry for the policy button. It matches the endpoints one,
        ''' including Mode Value.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPolicyNavSelector() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "buttonSelector"
            item.Value = "span:first"
            item.Mode = Coolite.Ext.Web.ParameterMode.Value
            Return item
        End Function

        ''' <summary>
        ''' Builds the policy button's template entry.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPolicyNavTemplate() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "template"
            ' The tipTarget id and the class iconNavPolicy are specific to this button. The span
            ' holding {0} is the same in all four templates.
            item.Value = "new Ext.Template('<div><div id=policyManagementNavButton_tipTarget class=iconNavPolicy></div><div><span>{0}</span></div></div>')"
            Return item
        End Function

        ''' <summary>
        ''' Adds the selector entry and then the template entry to the policy button's CustomConfig
        ''' collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlPolicyNavConfig(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
            Dim selectorItem As Coolite.Ext.Web.ConfigItem = __BuildControlPolicyNavSelector()
            __ctrl.Add(selectorItem)
            Dim templateItem As Coolite.Ext.Web.ConfigItem = __BuildControlPolicyNavTemplate()
            __ctrl.Add(templateItem)
        End Sub

        ''' <summary>
        ''' Builds the Policy Management navigation button, second in the button column and in the
        ''' Nav toggle group.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpolicyManagementNavButton() As Coolite.Ext.Web.Button
            Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
            Me.policyManagementNavButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "policyManagementNavButton"
            ctrl.Text = "Policy Management"
            ctrl.EnableToggle = True
            ctrl.ToggleGroup = "Nav"
            ctrl.Visible = True
            ctrl.Cls = "navButton polNavButton"
            ctrl.IconCls = "navButtonIcon"
            __BuildControlPolicyNavConfig(ctrl.CustomConfig)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the buttonSelector entry for the reports button, with the same value and mode as
        ''' the others.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlReportsNavSelector() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "buttonSelector"
            item.Value = "span:first"
            item.Mode = Coolite.Ext.Web.ParameterMode.Value
            Return item
        End Function

        ''' <summary>
        ''' Builds the reports template entry, which uses the id reportsNavButton_tipTarget and the
        ''' class iconNavReports.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlReportsNavTemplate() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "template"
            item.Value = "new Ext.Template('<div><div id=reportsNavButton_tipTarget class=iconNavReports></div><div><span>{0}</span></div></div>')"
            Return item
        End Function

        ''' <summary>
        ''' Adds the selector entry and then the template entry to the reports button's CustomConfig
        ''' collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlReportsNavConfig(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
            Dim selectorItem As Coolite.Ext.Web.ConfigItem = __BuildControlReportsNavSelector()
            __ctrl.Add(selectorItem)
            Dim templateItem As Coolite.Ext.Web.ConfigItem = __BuildControlReportsNavTemplate()
            __ctrl.Add(templateItem)
        End Sub

        ''' <summary>
        ''' Builds the Reports navigation button, third in the column. Unlike the first two buttons,
        ''' it does not set Visible.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsNavButton() As Coolite.Ext.Web.Button
            Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
            Me.reportsNavButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "reportsNavButton"
            ctrl.Text = "Reports"
            ctrl.EnableToggle = True
            ctrl.ToggleGroup = "Nav"
            ctrl.Cls = "navButton repNavButton"
            ctrl.IconCls = "navButtonIcon"
            __BuildControlReportsNavConfig(ctrl.CustomConfig)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the buttonSelector entry for the settings button, with the same value and mode as
        ''' the others.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSettingsNavSelector() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "buttonSelector"
            item.Value = "span:first"
            item.Mode = Coolite.Ext.Web.ParameterMode.Value
            Return item
        End Function

        ''' <summary>
        ''' Builds the settings template entry, which uses the id settingsNavButton_tipTarget and
        ''' the class iconNavSettings.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSettingsNavTemplate() As Coolite.Ext.Web.ConfigItem
            Dim item As Coolite.Ext.Web.ConfigItem = New Coolite.Ext.Web.ConfigItem()
            item.Name = "template"
            item.Value = "new Ext.Template('<div><div id=settingsNavButton_tipTarget class=iconNavSettings></div><div><span>{0}</span></div></div>')"
            Return item
        End Function

        ''' <summary>
        ''' Adds the selector entry and then the template entry to the settings button's
        ''' CustomConfig collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsNavConfig(ByVal __ctrl As Coolite.Ext.Web.ConfigItemCollection)
            Dim selectorItem As Coolite.Ext.Web.ConfigItem = __BuildControlSettingsNavSelector()
            __ctrl.Add(selectorItem)
            Dim templateItem As Coolite.Ext.Web.ConfigItem = __BuildControlSettingsNavTemplate()
            __ctrl.Add(templateItem)
        End Sub

        ''' <summary>
        ''' Builds the Settings navigation button, the last in the column and in the Nav toggle
        ''' group.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsNavButton() As Coolite.Ext.Web.Button
            Dim ctrl As Coolite.Ext.Web.Button = New Coolite.Ext.Web.Button()
            Me.settingsNavButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingsNavButton"
            ctrl.Text = "Settings"
            ctrl.EnableToggle = True
            ctrl.ToggleGroup = "Nav"
            ctrl.Cls = "navButton setNavButton"
            ctrl.IconCls = "navButtonIcon"
            __BuildControlSettingsNavConfig(ctrl.CustomConfig)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of navButtonsPanel. The buttons render in the order endpoints, policy,
        ''' reports, settings, which matches neither the sidebar card order nor the content card
        ''' order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavButtonsBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim endpointsButton As Coolite.Ext.Web.Button = __BuildControlendpointsNavButton()
            parser.AddParsedSubObject(endpointsButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim policyButton As Coolite.Ext.Web.Button = __BuildControlpolicyManagementNavButton()
            parser.AddParsedSubObject(policyButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim reportsButton As Coolite.Ext.Web.Button = __BuildControlreportsNavButton()
            parser.AddParsedSubObject(reportsButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim settingsButton As Coolite.Ext.Web.Button = __BuildControlsettingsNavButton()
            parser.AddParsedSubObject(settingsButton)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(14, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds navButtonsPanel, a borderless panel with a transparent body that holds the four
        ''' navigation buttons.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnavButtonsPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.navButtonsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlNavButtonsBody))
            ctrl.ID = "navButtonsPanel"
            ctrl.Border = False
            ' The value Transparent is capitalised here and lowercase in navThumbsPanel. CSS
            ' keywords are case-insensitive, so the two have the same effect.
            ctrl.BodyStyle = "background-color:Transparent"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavButtonsItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlnavButtonsPanel()
            __ctrl.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavButtonsRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            ' No split inside the navigation area, so the buttons and the strip below them cannot
            ' be resized against each other.
            __ctrl.Split = False
            __BuildControlNavButtonsItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' The template body of navThumbsPanel holds only a whitespace literal, so the panel
        ''' renders with no content.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavThumbsBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(18, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds navThumbsPanel: 30 px tall, no title bar, no border, a transparent background and
        ''' no content.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnavThumbsPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.navThumbsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlNavThumbsBody))
            ctrl.ID = "navThumbsPanel"
            ctrl.Header = False
            ctrl.Border = False
            ctrl.Height = New Unit(30.0, UnitType.Pixel)
            ctrl.BodyStyle = "background:transparent;"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSouthNavAnchorItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlnavThumbsPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' Anchor entry for the single panel in the anchor layout. Vertical and Horizontal are
        ''' given as the string true rather than as sizes.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSouthNavAnchor() As Coolite.Ext.Web.Anchor
            Dim anchor As Coolite.Ext.Web.Anchor = New Coolite.Ext.Web.Anchor()
            anchor.Vertical = "true"
            anchor.Horizontal = "true"
            __BuildControlSouthNavAnchorItems(anchor.Items)
            Return anchor
        End Function

        ''' <summary>
        ''' Adds that single anchor to the layout's Anchors collection.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSouthNavAnchors(ByVal __ctrl As Coolite.Ext.Web.AnchorCollection)
            Dim anchor As Coolite.Ext.Web.Anchor = __BuildControlSouthNavAnchor()
            __ctrl.Add(anchor)
        End Sub

        ''' <summary>
        ''' Anchor layout whose only anchor wraps navThumbsPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSouthNavLayout() As Coolite.Ext.Web.AnchorLayout
            Dim ctrl As Coolite.Ext.Web.AnchorLayout = New Coolite.Ext.Web.AnchorLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            __BuildControlSouthNavAnchors(ctrl.Anchors)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of southNavPanel, wrapping the anchor layout in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSouthNavBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(15, vbTab)))
            Dim layout As Coolite.Ext.Web.AnchorLayout = __BuildControlSouthNavLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(14, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds southNavPanel, a 30 px borderless panel that holds the anchor layout and, through
        ''' it, navThumbsPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsouthNavPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.southNavPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSouthNavBody))
            ctrl.ID = "southNavPanel"
            ctrl.Height = New Unit(30.0, UnitType.Pixel)
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds southNavPanel as the only item of borderlayout2's south region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavThumbsItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlsouthNavPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' South region of borderlayout2. No split, size or collapse setting is made here.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavThumbsRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            __BuildControlNavThumbsItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Inner border layout of the navigation panel. The center region holds the four navigation
        ''' buttons, and the south region holds the 30 px southNavPanel strip.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlborderlayout2() As Coolite.Ext.Web.BorderLayout
            Dim ctrl As Coolite.Ext.Web.BorderLayout = New Coolite.Ext.Web.BorderLayout()
            Me.borderlayout2 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "borderlayout2"
            __BuildControlNavButtonsRegion(ctrl.Center)
            __BuildControlNavThumbsRegion(ctrl.South)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of navigationPanel, wrapping borderlayout2 in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlNavigationBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
            Dim layout As Coolite.Ext.Web.BorderLayout = __BuildControlborderlayout2()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds navigationPanel, the borderless panel in the sidebar's lower area that carries
        ''' the navigation buttons.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlnavigationPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.navigationPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlNavigationBody))
            ctrl.ID = "navigationPanel"
            ' Fixed at 155 px. The enclosing south region allows dragging between 30 and 157 px,
            ' so at most 2 px above this height. At its lowest it matches the 30 px height of
            ' southNavPanel.
            ctrl.Height = New Unit(155.0, UnitType.Pixel)
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds navigationPanel as the only item of the sidebar layout's south region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarSouthItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlnavigationPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' South region of the sidebar layout, the lower area holding the navigation buttons. It
        ''' cannot be collapsed, but its split lets the user resize it.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarSouthRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            __ctrl.Collapsible = False
            __ctrl.Split = True
            __ctrl.MinHeight = New Unit(30.0, UnitType.Pixel)
            ' Drag bounds for the split: 30 px minimum, 157 px maximum.
            __ctrl.MaxHeight = New Unit(157.0, UnitType.Pixel)
            __BuildControlSidebarSouthItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' The sidebar's own border layout. The center region shows the current sidebar card, and
        ''' the south region holds the navigation panel with its buttons.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlSidebarLayout() As Coolite.Ext.Web.BorderLayout
            Dim ctrl As Coolite.Ext.Web.BorderLayout = New Coolite.Ext.Web.BorderLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            __BuildControlSidebarCenterRegion(ctrl.Center)
            __BuildControlSidebarSouthRegion(ctrl.South)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of sidebarPanel, wrapping the sidebar layout in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSidebarBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab)))
            Dim layout As Coolite.Ext.Web.BorderLayout = __BuildControlSidebarLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(6, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds sidebarPanel, the single item of the outer west region, which holds the whole
        ''' sidebar.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsidebarPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.sidebarPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSidebarBody))
            ctrl.ID = "sidebarPanel"
            ' A single-space title is a non-empty string, so Ext renders the panel's header bar,
            ' but with no visible text.
            ctrl.Title = " "
            ' Initial width is 175 px; the west region's split allows narrowing it to 160 px.
            ctrl.Width = New Unit(175.0, UnitType.Pixel)
            ' The CSS class has the same name as the panel's ID.
            ctrl.Cls = "sidebarPanel"
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds sidebarPanel as the only item of the west region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlWestItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlsidebarPanel()
            __ctrl.Add(panel)
        End Sub

        ''' <summary>
        ''' West region of the outer border layout. With Split on, the user can drag its edge, and
        ''' MinWidth stops the drag at 160 px.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlWestRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            ' West is the only region that can be collapsed.
            __ctrl.Collapsible = True
            __ctrl.Split = True
            __ctrl.MinWidth = New Unit(160.0, UnitType.Pixel)
            __BuildControlWestItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Builds the summary user control for the first endpoint data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsummaryControl() As controls_summary_ascx
            Dim ctrl As controls_summary_ascx = New controls_summary_ascx()
            Me.summaryControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "summaryControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the Summary tab, wrapping the summary control in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSummaryDataBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
            Dim child As controls_summary_ascx = __BuildControlsummaryControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the Summary tab, index 0 in endpointsDataTabPanel, which is the tab opened first.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsummaryDataTab() As Coolite.Ext.Web.Tab
            Dim ctrl As Coolite.Ext.Web.Tab = New Coolite.Ext.Web.Tab()
            Me.summaryDataTab = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSummaryDataBody))
            ctrl.ID = "summaryDataTab"
            ctrl.Title = "Summary"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the match data user control for the second endpoint data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmatchDataControl() As controls_matchdata_ascx
            Dim ctrl As controls_matchdata_ascx = New controls_matchdata_ascx()
            Me.matchDataControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "matchDataControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the Match Data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlMatchDataBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
            Dim child As controls_matchdata_ascx = __BuildControlmatchDataControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the Match Data tab, index 1 in endpointsDataTabPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmatchDataTab() As Coolite.Ext.Web.Tab
            Dim ctrl As Coolite.Ext.Web.Tab = New Coolite.Ext.Web.Tab()
            Me.matchDataTab = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlMatchDataBody))
            ctrl.ID = "matchDataTab"
            ctrl.Title = "Match Data"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the log data user control for the third endpoint data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllogDataControl() As controls_logdata_ascx
            Dim ctrl As controls_logdata_ascx = New controls_logdata_ascx()
            Me.logDataControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "logDataControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the Log Data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlLogDataBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
            Dim child As controls_logdata_ascx = __BuildControllogDataControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the Log Data tab, index 2 in endpointsDataTabPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllogDataTab() As Coolite.Ext.Web.Tab
            Dim ctrl As Coolite.Ext.Web.Tab = New Coolite.Ext.Web.Tab()
            Me.logDataTab = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlLogDataBody))
            ctrl.ID = "logDataTab"
            ctrl.Title = "Log Data"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the endpoints status user control for the fourth endpoint data tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsStatusControl() As controls_endpointsstatus_ascx
            Dim ctrl As controls_endpointsstatus_ascx = New controls_endpointsstatus_ascx()
            Me.endpointsStatusControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "endpointsStatusControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the Status tab.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlStatusDataBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
            Dim child As controls_endpointsstatus_ascx = __BuildControlendpointsStatusControl()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(11, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the Status tab, index 3 in endpointsDataTabPanel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlstatusDataTab() As Coolite.Ext.Web.Tab
            Dim ctrl As Coolite.Ext.Web.Tab = New Coolite.Ext.Web.Tab()
            Me.statusDataTab = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlStatusDataBody))
            ctrl.ID = "statusDataTab"
            ctrl.Title = "Status"
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the four tabs in the order Summary 0, Match Data 1, Log Data 2, Status 3.
        ''' ActiveTabIndex counts in this order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlEndpointsDataTabs(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Tab))
            Dim summaryTab As Coolite.Ext.Web.Tab = __BuildControlsummaryDataTab()
            __ctrl.Add(summaryTab)
            Dim matchTab As Coolite.Ext.Web.Tab = __BuildControlmatchDataTab()
            __ctrl.Add(matchTab)
            Dim logTab As Coolite.Ext.Web.Tab = __BuildControllogDataTab()
            __ctrl.Add(logTab)
            Dim statusTab As Coolite.Ext.Web.Tab = __BuildControlstatusDataTab()
            __ctrl.Add(statusTab)
        End Sub

        ''' <summary>
        ''' Builds the endpoint data tab panel, card 0 of the center card layout. It is added as a
        ''' TabPanel directly, with no wrapping panel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsDataTabPanel() As Coolite.Ext.Web.TabPanel
            Dim ctrl As Coolite.Ext.Web.TabPanel = New Coolite.Ext.Web.TabPanel()
            Me.endpointsDataTabPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "endpointsDataTabPanel"
            ctrl.Border = False
            ' Index 0 opens the Summary tab.
            ctrl.ActiveTabIndex = 0
            ' With deferred rendering off, all four tabs render at load, so controls in tabs not
            ' yet opened already exist in the browser.
            ctrl.DeferredRender = False
            __BuildControlEndpointsDataTabs(ctrl.Tabs)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the reports user control for the reports content card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsControl() As controls_reports_ascx
            Dim ctrl As controls_reports_ascx = New controls_reports_ascx()
            Me.reportsControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "reportsControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the TreeFilter instance that belongs to the reports card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsFilter() As controls_treefilter_ascx
            Dim ctrl As controls_treefilter_ascx = New controls_treefilter_ascx()
            Me.reportsFilter = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "reportsFilter"
            ' Section is passed to the filter exactly as given. The two TreeFilter instances on
            ' this page differ only in ID and Section.
            ctrl.Section = "$n().Reports"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the reports card. The reports control comes first and then its filter,
        ''' each preceded by an indentation literal.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlReportsContentBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim reports As controls_reports_ascx = __BuildControlreportsControl()
            parser.AddParsedSubObject(reports)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim filter As controls_treefilter_ascx = __BuildControlreportsFilter()
            parser.AddParsedSubObject(filter)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(9, vbTab)))
        End Sub

        ''' <summary>
        ''' Card 1 of the center card layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlreportsContentPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.reportsContentPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlReportsContentBody))
            ctrl.ID = "reportsContentPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the policy management content control shown in card 2.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpolicyManagementControl() As controls_policymanagementcontent_ascx
            Dim ctrl As controls_policymanagementcontent_ascx = New controls_policymanagementcontent_ascx()
            Me.policyManagementControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "policyManagementControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit policy dialog. This dialog and the two after it live inside the policy
        ''' card rather than at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditPolicy() As dialogs_editpolicydialog_ascx
            Dim ctrl As dialogs_editpolicydialog_ascx = New dialogs_editpolicydialog_ascx()
            Me.editPolicy = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editPolicy"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit policy setting dialog, the second of the policy card's three dialogs.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditPolicySetting() As dialogs_editpolicysettingdialog_ascx
            Dim ctrl As dialogs_editpolicysettingdialog_ascx = New dialogs_editpolicysettingdialog_ascx()
            Me.editPolicySetting = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editPolicySetting"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit task dialog, the last child of the policy card body.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditTask() As dialogs_edittaskdialog_ascx
            Dim ctrl As dialogs_edittaskdialog_ascx = New dialogs_edittaskdialog_ascx()
            Me.editTask = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editTask"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the policy card. It renders the content control, then the edit policy,
        ''' edit policy setting and edit task dialogs, in that order.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlPolicyManagementContentBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim content As controls_policymanagementcontent_ascx = __BuildControlpolicyManagementControl()
            parser.AddParsedSubObject(content)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim policyDialog As dialogs_editpolicydialog_ascx = __BuildControleditPolicy()
            parser.AddParsedSubObject(policyDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim settingDialog As dialogs_editpolicysettingdialog_ascx = __BuildControleditPolicySetting()
            parser.AddParsedSubObject(settingDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim taskDialog As dialogs_edittaskdialog_ascx = __BuildControleditTask()
            parser.AddParsedSubObject(taskDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(9, vbTab)))
        End Sub

        ''' <summary>
        ''' Card 2 of the center card layout, holding the policy content and its three dialogs.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlpolicyManagementContentPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.policyManagementContentPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlPolicyManagementContentBody))
            ctrl.ID = "policyManagementContentPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the resources settings control for settings card 0.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsResources() As controls_settingsresources_ascx
            Dim ctrl As controls_settingsresources_ascx = New controls_settingsresources_ascx()
            Me.settingsResources = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsResources"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the client update dialog, which lives inside the resources settings card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlclientUpdate() As dialogs_clientupdatedialog_ascx
            Dim ctrl As dialogs_clientupdatedialog_ascx = New dialogs_clientupdatedialog_ascx()
            Me.clientUpdate = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "clientUpdate"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the resources card. The settings control comes first, then the client
        ''' update dialog.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsResourcesBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim resources As controls_settingsresources_ascx = __BuildControlsettingsResources()
            parser.AddParsedSubObject(resources)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim updateDialog As dialogs_clientupdatedialog_ascx = __BuildControlclientUpdate()
            parser.AddParsedSubObject(updateDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 0, the card shown first in settingsCardLayout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsResourcesPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsResourcesPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsResourcesBody))
            ctrl.ID = "settingsResourcesPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the custom settings control for settings card 1.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsCustom() As controls_settingscustom_ascx
            Dim ctrl As controls_settingscustom_ascx = New controls_settingscustom_ascx()
            Me.settingsCustom = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsCustom"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the custom settings card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsCustomBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim child As controls_settingscustom_ascx = __BuildControlsettingsCustom()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 1, which pairs with the Personal Settings menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsCustomPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsCustomPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsCustomBody))
            ctrl.ID = "settingsCustomPanel"
            ctrl.Border = False
            ' Only this panel and settingsContentPanel set HideMode, given as a raw enum number.
            ctrl.HideMode = CType(1, Coolite.Ext.Web.HideMode)
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the data settings control for settings card 2.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsData() As controls_settingsdata_ascx
            Dim ctrl As controls_settingsdata_ascx = New controls_settingsdata_ascx()
            Me.settingsData = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsData"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the data settings card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsDataBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim child As controls_settingsdata_ascx = __BuildControlsettingsData()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 2, which pairs with the Data menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsDataPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsDataPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsDataBody))
            ctrl.ID = "settingsDataPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the mappings settings control for settings card 3.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsMappings() As controls_settingsmappings_ascx
            Dim ctrl As controls_settingsmappings_ascx = New controls_settingsmappings_ascx()
            Me.settingsMappings = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsMappings"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the mappings settings card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsMappingsBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim child As controls_settingsmappings_ascx = __BuildControlsettingsMappings()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 3, which pairs with the Data Mappings menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsMappingsPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsMappingsPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsMappingsBody))
            ctrl.ID = "settingsMappingsPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the settingsAD control for settings card 4.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsAD() As controls_settingsad_ascx
            Dim ctrl As controls_settingsad_ascx = New controls_settingsad_ascx()
            Me.settingsAD = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsAD"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the settingsAD card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsADBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim child As controls_settingsad_ascx = __BuildControlsettingsAD()
            parser.AddParsedSubObject(child)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 4, which pairs with settingADMenuItem.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsADPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsADPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsADBody))
            ctrl.ID = "settingsADPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the users settings control for settings card 5.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsUsers() As controls_settingsusers_ascx
            Dim ctrl As controls_settingsusers_ascx = New controls_settingsusers_ascx()
            Me.settingsUsers = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsUsers"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the add user dialog, which is placed inside the users card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControladdUser() As dialogs_adduserdialog_ascx
            Dim ctrl As dialogs_adduserdialog_ascx = New dialogs_adduserdialog_ascx()
            Me.addUser = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "addUser"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the change password dialog, which is also placed inside the users card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlchangePassword() As dialogs_changepwddialog_ascx
            Dim ctrl As dialogs_changepwddialog_ascx = New dialogs_changepwddialog_ascx()
            Me.changePassword = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "changePassword"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the users card. It renders the users control, then the add user dialog,
        ''' then the change password dialog.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsUsersBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim users As controls_settingsusers_ascx = __BuildControlsettingsUsers()
            parser.AddParsedSubObject(users)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim addUserDialog As dialogs_adduserdialog_ascx = __BuildControladdUser()
            parser.AddParsedSubObject(addUserDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim passwordDialog As dialogs_changepwddialog_ascx = __BuildControlchangePassword()
            parser.AddParsedSubObject(passwordDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 5, which pairs with the Users menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsUsersPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsUsersPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsUsersBody))
            ctrl.ID = "settingsUsersPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the roles settings control for settings card 6.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsRoles() As controls_settingsroles_ascx
            Dim ctrl As controls_settingsroles_ascx = New controls_settingsroles_ascx()
            Me.settingsRoles = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsRoles"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the add role dialog, which is placed inside the roles card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControladdRole() As dialogs_addroledialog_ascx
            Dim ctrl As dialogs_addroledialog_ascx = New dialogs_addroledialog_ascx()
            Me.addRole = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "addRole"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the roles card. The roles control comes first, then the add role
        ''' dialog.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsRolesBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim roles As controls_settingsroles_ascx = __BuildControlsettingsRoles()
            parser.AddParsedSubObject(roles)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim addRoleDialog As dialogs_addroledialog_ascx = __BuildControladdRole()
            parser.AddParsedSubObject(addRoleDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 6, which pairs with the Roles menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsRolesPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsRolesPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsRolesBody))
            ctrl.ID = "settingsRolesPanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the service settings control for settings card 7.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsService() As controls_settingsservice_ascx
            Dim ctrl As controls_settingsservice_ascx = New controls_settingsservice_ascx()
            Me.settingsService = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "settingsService"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit service schedule dialog, which is placed inside the service card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditServiceSchedule() As dialogs_editservicescheduledialog_ascx
            Dim ctrl As dialogs_editservicescheduledialog_ascx = New dialogs_editservicescheduledialog_ascx()
            Me.editServiceSchedule = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editServiceSchedule"
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the service card. The service control comes first, then the schedule
        ''' dialog.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsServiceBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim service As controls_settingsservice_ascx = __BuildControlsettingsService()
            parser.AddParsedSubObject(service)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(13, vbTab)))
            Dim scheduleDialog As dialogs_editservicescheduledialog_ascx = __BuildControleditServiceSchedule()
            parser.AddParsedSubObject(scheduleDialog)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(12, vbTab)))
        End Sub

        ''' <summary>
        ''' Settings card 7, the last card, which pairs with the Service Jobs menu item.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsServicePanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsServicePanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsServiceBody))
            ctrl.ID = "settingsServicePanel"
            ctrl.Border = False
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the eight settings cards. A card's position here is its index in
        ''' settingsCardLayout, so ActiveItem "0" selects the resources panel.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsCards(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim resourcesPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsResourcesPanel()
            __ctrl.Add(resourcesPanel)
            Dim customPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsCustomPanel()
            __ctrl.Add(customPanel)
            Dim dataPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsDataPanel()
            __ctrl.Add(dataPanel)
            Dim mappingsPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsMappingsPanel()
            __ctrl.Add(mappingsPanel)
            Dim adPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsADPanel()
            __ctrl.Add(adPanel)
            Dim usersPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsUsersPanel()
            __ctrl.Add(usersPanel)
            Dim rolesPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsRolesPanel()
            __ctrl.Add(rolesPanel)
            Dim servicePanel As Coolite.Ext.Web.Panel = __BuildControlsettingsServicePanel()
            __ctrl.Add(servicePanel)
        End Sub

        ''' <summary>
        ''' Card layout inside the settings content area. It is stored in settingsCardLayout, unlike
        ''' the sidebar and center card layouts, which get no field.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsCardLayout() As Coolite.Ext.Web.CardLayout
            Dim ctrl As Coolite.Ext.Web.CardLayout = New Coolite.Ext.Web.CardLayout()
            Me.settingsCardLayout = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "settingsCardLayout"
            ' With deferred rendering off, all eight settings cards and the dialogs inside them
            ' render at load, not when first selected.
            ctrl.DeferredRender = False
            ' Index "0" shows the Resources card first.
            ctrl.ActiveItem = "0"
            __BuildControlSettingsCards(ctrl.Items)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the settings content card, wrapping settingsCardLayout in indentation
        ''' literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlSettingsContentBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(10, vbTab)))
            Dim layout As Coolite.Ext.Web.CardLayout = __BuildControlsettingsCardLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(9, vbTab)))
        End Sub

        ''' <summary>
        ''' Card 3 of the center card layout, which wraps the settings card layout.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsettingsContentPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.settingsContentPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlSettingsContentBody))
            ctrl.ID = "settingsContentPanel"
            ctrl.Border = False
            ' Uses the same raw HideMode number as settingsCustomPanel.
            ctrl.HideMode = CType(1, Coolite.Ext.Web.HideMode)
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds the center cards in the order endpoint data tabs 0, reports 1, policy 2, settings
        ''' 3.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContentCards(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim tabPanel As Coolite.Ext.Web.TabPanel = __BuildControlendpointsDataTabPanel()
            __ctrl.Add(tabPanel)
            Dim reportsPanel As Coolite.Ext.Web.Panel = __BuildControlreportsContentPanel()
            __ctrl.Add(reportsPanel)
            Dim policyPanel As Coolite.Ext.Web.Panel = __BuildControlpolicyManagementContentPanel()
            __ctrl.Add(policyPanel)
            Dim settingsPanel As Coolite.Ext.Web.Panel = __BuildControlsettingsContentPanel()
            __ctrl.Add(settingsPanel)
        End Sub

        ''' <summary>
        ''' Center card layout that switches among the four content areas.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlContentCardLayout() As Coolite.Ext.Web.CardLayout
            Dim ctrl As Coolite.Ext.Web.CardLayout = New Coolite.Ext.Web.CardLayout()
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ' Index "0" shows the endpoint data tabs first.
            ctrl.ActiveItem = "0"
            ' With deferred rendering off, all four cards and the controls and dialogs inside them
            ' render at page load.
            ctrl.DeferredRender = False
            __BuildControlContentCards(ctrl.Items)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of contentPanel, wrapping the center card layout in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContentBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(7, vbTab)))
            Dim layout As Coolite.Ext.Web.CardLayout = __BuildControlContentCardLayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(6, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds contentPanel, the single item of the outer center region, which holds all four
        ''' content areas.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlcontentPanel() As Coolite.Ext.Web.Panel
            Dim ctrl As Coolite.Ext.Web.Panel = New Coolite.Ext.Web.Panel()
            Me.contentPanel = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContentBody))
            ctrl.ID = "contentPanel"
            ' ChrW(&HA0) is a non-breaking space, so the header bar renders with no visible title
            ' text.
            ctrl.Title = ChrW(&HA0)
            Return ctrl
        End Function

        ''' <summary>
        ''' Adds contentPanel as the only item of the center region.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlCenterItems(ByVal __ctrl As Coolite.Ext.Web.ItemsCollection(Of Coolite.Ext.Web.Component))
            Dim panel As Coolite.Ext.Web.Panel = __BuildControlcontentPanel()
            __ctrl.Add(panel)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlCenterRegion(ByVal __ctrl As Coolite.Ext.Web.BorderLayoutRegion)
            ' The center region keeps at least 200 px when the west split is dragged.
            __ctrl.MinWidth = New Unit(200.0, UnitType.Pixel)
            __BuildControlCenterItems(__ctrl.Items)
        End Sub

        ''' <summary>
        ''' Outer border layout inside the viewport, which defines only the north, west and center
        ''' regions. Ext border layouts require a center region, and here that region holds the
        ''' content.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlborderlayout() As Coolite.Ext.Web.BorderLayout
            Dim ctrl As Coolite.Ext.Web.BorderLayout = New Coolite.Ext.Web.BorderLayout()
            Me.borderlayout = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "borderlayout"
            ' The regions are configured in the order north, west, center. No east or south region
            ' is set, so the west sidebar and the center content share the width below the header.
            __BuildControlNorthRegion(ctrl.North)
            __BuildControlWestRegion(ctrl.West)
            __BuildControlCenterRegion(ctrl.Center)
            Return ctrl
        End Function

        ''' <summary>
        ''' Template body of the viewport, wrapping the outer border layout in indentation literals.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlViewPortBody(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(3, vbTab)))
            Dim layout As Coolite.Ext.Web.BorderLayout = __BuildControlborderlayout()
            parser.AddParsedSubObject(layout)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & StrDup(2, vbTab)))
        End Sub

        ''' <summary>
        ''' Builds the viewport. An Ext viewport sizes itself to the browser window and lays out its
        ''' content again when the window is resized.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlviewPort() As Coolite.Ext.Web.ViewPort
            Dim ctrl As Coolite.Ext.Web.ViewPort = New Coolite.Ext.Web.ViewPort()
            Me.viewPort = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.Body = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlViewPortBody))
            ctrl.ID = "viewPort"
            ' CtCls puts the class viewportContainer on the viewport's container element for
            ' styling.
            ctrl.CtCls = "viewportContainer"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the schedule days window, one of the dialogs placed directly in mainForm after
        ''' the viewport.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlscheduleDays() As dialogs_scheduledayswindow_ascx
            Dim ctrl As dialogs_scheduledayswindow_ascx = New dialogs_scheduledayswindow_ascx()
            Me.scheduleDays = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "scheduleDays"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the schedule months window, which sits in mainForm next to the schedule days
        ''' window.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlscheduleMonths() As dialogs_schedulemonthswindow_ascx
            Dim ctrl As dialogs_schedulemonthswindow_ascx = New dialogs_schedulemonthswindow_ascx()
            Me.scheduleMonths = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "scheduleMonths"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit tag dialog, which sits at form level outside the viewport.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditTag() As dialogs_edittagdialog_ascx
            Dim ctrl As dialogs_edittagdialog_ascx = New dialogs_edittagdialog_ascx()
            Me.editTag = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editTag"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the edit endpoint dialog, which sits at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControleditEndpoint() As dialogs_editendpointdialog_ascx
            Dim ctrl As dialogs_editendpointdialog_ascx = New dialogs_editendpointdialog_ascx()
            Me.editEndpoint = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "editEndpoint"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the export schedule dialog, which sits at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlexportSchedule() As dialogs_exportscheduledialog_ascx
            Dim ctrl As dialogs_exportscheduledialog_ascx = New dialogs_exportscheduledialog_ascx()
            Me.exportSchedule = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "exportSchedule"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the export dialog. Its field and its ID are both export.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlexport() As dialogs_exportdialog_ascx
            Dim ctrl As dialogs_exportdialog_ascx = New dialogs_exportdialog_ascx()
            Me.export = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "export"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the match data history control. It is the only non-dialog user control in the
        ''' form-level run after the viewport, apart from endpointsFilter.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmatchDataHistoryControl() As controls_matchdatahistory_ascx
            Dim ctrl As controls_matchdatahistory_ascx = New controls_matchdatahistory_ascx()
            Me.matchDataHistoryControl = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "matchDataHistoryControl"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the data selector dialog, which sits at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldataSelector() As dialogs_dataselectordialog_ascx
            Dim ctrl As dialogs_dataselectordialog_ascx = New dialogs_dataselectordialog_ascx()
            Me.dataSelector = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "dataSelector"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the login dialog, which sits at form level outside every layout card.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllogin() As dialogs_logindialog_ascx
            Dim ctrl As dialogs_logindialog_ascx = New dialogs_logindialog_ascx()
            Me.login = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "login"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the search now dialog, which sits at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlsearchNow() As dialogs_searchnowdialog_ascx
            Dim ctrl As dialogs_searchnowdialog_ascx = New dialogs_searchnowdialog_ascx()
            Me.searchNow = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "searchNow"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the location properties dialog, which sits at form level.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllocationProperties() As dialogs_locationpropertiesdialog_ascx
            Dim ctrl As dialogs_locationpropertiesdialog_ascx = New dialogs_locationpropertiesdialog_ascx()
            Me.locationProperties = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "locationProperties"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the second TreeFilter instance. Its Section string differs from the reports one
        ''' and is passed exactly as written.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlendpointsFilter() As controls_treefilter_ascx
            Dim ctrl As controls_treefilter_ascx = New controls_treefilter_ascx()
            Me.endpointsFilter = ctrl
            ctrl.InitializeAsUserControl(Me.Page)
            ctrl.ID = "endpointsFilter"
            ctrl.Section = "$n().Endpoints"
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the page's only form. Children render in the order added: the ASP.NET script
        ''' manager, the Coolite script manager, the two exclude dialogs, the viewport, and then the
        ''' remaining dialogs, the history control and the endpoints filter.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlmainForm() As HtmlForm
            Dim ctrl As HtmlForm = New HtmlForm()
            Me.mainForm = ctrl
            ctrl.ID = "mainForm"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            ' The ASP.NET script manager is the form's first control, so every control after it
            ' can find it.
            Dim scriptManagerCtl As System.Web.UI.ScriptManager = __BuildControlscriptManager()
            parser.AddParsedSubObject(scriptManagerCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim extjsScriptManagerCtl As Coolite.Ext.Web.ScriptManager = __BuildControlextjsScriptManager()
            parser.AddParsedSubObject(extjsScriptManagerCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim matchDataExcludeCtl As dialogs_matchdataexcludedialog_ascx = __BuildControlmatchDataExclude()
            parser.AddParsedSubObject(matchDataExcludeCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim logDataExcludeCtl As dialogs_logdataexcludedialog_ascx = __BuildControllogDataExclude()
            parser.AddParsedSubObject(logDataExcludeCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            ' The viewport comes after the two exclude dialogs and before the rest of the
            ' form-level dialogs.
            Dim viewPortCtl As Coolite.Ext.Web.ViewPort = __BuildControlviewPort()
            parser.AddParsedSubObject(viewPortCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim scheduleDaysCtl As dialogs_scheduledayswindow_ascx = __BuildControlscheduleDays()
            parser.AddParsedSubObject(scheduleDaysCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim scheduleMonthsCtl As dialogs_schedulemonthswindow_ascx = __BuildControlscheduleMonths()
            parser.AddParsedSubObject(scheduleMonthsCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim editTagCtl As dialogs_edittagdialog_ascx = __BuildControleditTag()
            parser.AddParsedSubObject(editTagCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim editEndpointCtl As dialogs_editendpointdialog_ascx = __BuildControleditEndpoint()
            parser.AddParsedSubObject(editEndpointCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim exportScheduleCtl As dialogs_exportscheduledialog_ascx = __BuildControlexportSchedule()
            parser.AddParsedSubObject(exportScheduleCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim exportCtl As dialogs_exportdialog_ascx = __BuildControlexport()
            parser.AddParsedSubObject(exportCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim matchDataHistoryCtl As controls_matchdatahistory_ascx = __BuildControlmatchDataHistoryControl()
            parser.AddParsedSubObject(matchDataHistoryCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim dataSelectorCtl As dialogs_dataselectordialog_ascx = __BuildControldataSelector()
            parser.AddParsedSubObject(dataSelectorCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            Dim loginCtl As dialogs_logindialog_ascx = __BuildControllogin()
            parser.AddParsedSubObject(loginCtl)
            ' The extra tab at the start of this literal only changes the whitespace in the
            ' emitted HTML.
            parser.AddParsedSubObject(New LiteralControl(vbTab & vbCrLf & vbTab))
            Dim searchNowCtl As dialogs_searchnowdialog_ascx = __BuildControlsearchNow()
            parser.AddParsedSubObject(searchNowCtl)
            parser.AddParsedSubObject(New LiteralControl(vbTab & vbCrLf & vbTab))
            Dim locationPropertiesCtl As dialogs_locationpropertiesdialog_ascx = __BuildControllocationProperties()
            parser.AddParsedSubObject(locationPropertiesCtl)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            ' The endpoints filter sits at form level, unlike reportsFilter, which lives in the
            ' reports card.
            Dim endpointsFilterCtl As controls_treefilter_ascx = __BuildControlendpointsFilter()
            parser.AddParsedSubObject(endpointsFilterCtl)
            parser.AddParsedSubObject(New LiteralControl(vbTab & vbCrLf & vbTab))
            Return ctrl
        End Function

        ''' <summary>
        ''' Builds the page's top level. Page settings come first, then the doctype and opening html
        ''' literal, the head, the body literal with the form inside, and the closing tags.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As default_aspx)
            ' Theme may only be set before PreInit finishes, and this runs during
            ' FrameworkInitialize, which is early enough. Setting it later throws
            ' InvalidOperationException.
            __ctrl.Theme = "Blue"
            ' With event validation off, posted-back values and event arguments are not checked
            ' against the ones the page registered when it rendered.
            __ctrl.EnableEventValidation = False
            ' InitializeCulture runs before the child tree is built, so a culture chosen there is
            ' already in effect for the construction below.
            Me.InitializeCulture()
            ' The page itself receives the top-level children through IParserAccessor, the same
            ' way every container below receives its children.
            Dim parser As IParserAccessor = __ctrl
            ' A full doctype with a system identifier puts browsers in standards mode rather than
            ' quirks mode, and the layout sizes below render under that mode.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            ' The head is added between the opening html literal and the body literal, so it
            ' renders before the body.
            Dim pageHead As HtmlHead = __BuildControlHead()
            parser.AddParsedSubObject(pageHead)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & vbTab))
            Dim form As HtmlForm = __BuildControlmainForm()
            parser.AddParsedSubObject(form)
            ' The closing literal ends the body and html elements opened in the earlier literals.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' ASP.NET calls this override before the page's Init phase. The control tree, the file
        ''' dependencies and input validation are all set up here.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            ' The base method runs before the tree is built, so anything it sets up is already in
            ' place for __BuildControlTree.
            MyBase.FrameworkInitialize()
            ' Builds the top-level tree at this point, so the head, the form and the controls
            ' created directly in the form exist before Init.
            __BuildControlTree(Me)
            ' The shared list is always filled by the time this runs, because the constructor that
            ' builds it runs first.
            MyBase.AddWrappedFileDependencies(default_aspx.__fileDependencies)
            ' Turns on request validation for this page. Form values, query string and cookies are
            ' checked when first read, and markup-like input raises
            ' HttpRequestValidationException.
            MyBase.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed integer that is the same for every instance and request; it is not
        ''' computed from the type.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1251930990
        End Function

        ''' <summary>
        ''' Entry point that IHttpHandler requires, through which ASP.NET hands the request to the
        ''' page.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Forwards straight to the base class, which runs the full page lifecycle for this
            ' request.
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
