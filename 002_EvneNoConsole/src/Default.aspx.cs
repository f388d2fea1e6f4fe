/*
 * Serves the console's main page. On first load it adds the client script reference and registers
 * icons. It then shows or hides navigation buttons, settings panels and tabs according to the
 * caller's permissions, and builds one client script block with permission values and enum
 * definitions. Every request, Ajax calls included, first checks for an expired login and whether
 * the browser should cache the page. LogoutButtonOnClick ends the forms login and the session.
 * PurgeFilteredRows lets client script call EndpointsControlsHandler directly.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Diagnostics;
using System.Data;
using System.DirectoryServices;
using System.Threading;

using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

using EvneNo.Server;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.Matches;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Tags;

using EvneNo.Console.Processing;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Dialogs;
using EvneNo.Console.Controls;
using EvneNo.Console.Web;

using EvneNo.ClientSettings.Core;

using EvneNo.Config;

using Coolite.Ext.Web;
using EvneNo.Web;

namespace EvneNo.Console
{
	/// <summary>
	/// Control fields are page members that the markup fills in; the load and event handlers below
	/// read and change them.
	/// </summary>
	public class Default : System.Web.UI.Page
	{
		protected Coolite.Ext.Web.ScriptContainer extScriptContainer;
		protected HtmlForm mainForm;
		protected System.Web.UI.ScriptManager scriptManager;
		protected Coolite.Ext.Web.ScriptManager extjsScriptManager;
		protected Dialogs.MatchDataExcludeDialog matchDataExclude;
		protected Dialogs.LogDataExcludeDialog logDataExclude;
		protected Coolite.Ext.Web.ViewPort viewPort;
		protected Coolite.Ext.Web.BorderLayout borderlayout;
		protected Coolite.Ext.Web.Panel northViewPortPanel;
		protected Coolite.Ext.Web.LinkButton logoutButton;
		protected Coolite.Ext.Web.Panel sidebarPanel;
		protected Coolite.Ext.Web.Panel navSidebarPanel;
		protected Coolite.Ext.Web.Panel endpointsSidebarPanel;
		protected Controls.EndpointsTree endpointsTreeControl;
		protected Coolite.Ext.Web.Panel reportsSidebarPanel;
		protected Controls.ReportsTree reportsTreeControl;
		protected Coolite.Ext.Web.Panel settingsSidebarPanel;
		protected Coolite.Ext.Web.MenuPanel settingsMenuPanel;
		protected Coolite.Ext.Web.MenuItem settingResourcesMenuItem;
		protected Coolite.Ext.Web.MenuItem settingCustomMenuItem;
		protected Coolite.Ext.Web.MenuItem settingDataMenuItem;
		protected Coolite.Ext.Web.MenuItem settingMapMenuItem;
		protected Coolite.Ext.Web.MenuItem settingADMenuItem;
		protected Coolite.Ext.Web.MenuItem settingUsersMenuItem;
		protected Coolite.Ext.Web.MenuItem settingRolesMenuItem;
		protected Coolite.Ext.Web.MenuItem settingServiceMenuItem;
		protected Coolite.Ext.Web.Panel policyManagementSidebarPanel;
		protected Controls.PolicyManagmentTree policyManagementTreeControl;
		protected Coolite.Ext.Web.Panel navigationPanel;
		protected Coolite.Ext.Web.BorderLayout borderlayout2;
		protected Coolite.Ext.Web.Panel navButtonsPanel;
		protected Coolite.Ext.Web.Button endpointsNavButton;
		protected Coolite.Ext.Web.Button policyManagementNavButton;
		protected Coolite.Ext.Web.Button reportsNavButton;
		protected Coolite.Ext.Web.Button settingsNavButton;
		protected Coolite.Ext.Web.Panel southNavPanel;
		protected Coolite.Ext.Web.Panel navThumbsPanel;
		protected Coolite.Ext.Web.Panel contentPanel;
		protected Coolite.Ext.Web.TabPanel endpointsDataTabPanel;
		protected Coolite.Ext.Web.Tab summaryDataTab;
		protected Controls.Summary summaryControl;
		protected Coolite.Ext.Web.Tab matchDataTab;
		protected Controls.MatchData matchDataControl;
		protected Coolite.Ext.Web.Tab logDataTab;
		protected Controls.LogData logDataControl;
		protected Coolite.Ext.Web.Tab statusDataTab;
		protected Controls.EndpointsStatus endpointsStatusControl;
		protected Coolite.Ext.Web.Panel reportsContentPanel;
		protected Controls.Reports reportsControl;
		protected Controls.TreeFilter reportsFilter;
		protected Coolite.Ext.Web.Panel policyManagementContentPanel;
		protected Controls.PolicyManagementContent policyManagementControl;
		protected Dialogs.EditPolicyDialog editPolicy;
		protected Dialogs.EditPolicySettingDialog editPolicySetting;
		protected Dialogs.EditTaskDialog editTask;
		protected Coolite.Ext.Web.Panel settingsContentPanel;
		protected Coolite.Ext.Web.CardLayout settingsCardLayout;
		protected Coolite.Ext.Web.Panel settingsResourcesPanel;
		protected Controls.SettingsResources settingsResources;
		protected Dialogs.ClientUpdateDialog clientUpdate;
		protected Coolite.Ext.Web.Panel settingsCustomPanel;
		protected Controls.SettingsCustom settingsCustom;
		protected Coolite.Ext.Web.Panel settingsDataPanel;
		protected Controls.SettingsData settingsData;
		protected Coolite.Ext.Web.Panel settingsMappingsPanel;
		protected Controls.SettingsMappings settingsMappings;
		protected Coolite.Ext.Web.Panel settingsADPanel;
		protected Controls.SettingsAD settingsAD;
		protected Coolite.Ext.Web.Panel settingsUsersPanel;
		protected Controls.SettingsUsers settingsUsers;
		protected Dialogs.AddUserDialog addUser;
		protected Dialogs.ChangePwdDialog changePassword;
		protected Coolite.Ext.Web.Panel settingsRolesPanel;
		protected Controls.SettingsRoles settingsRoles;
		protected Dialogs.AddRoleDialog addRole;
		protected Coolite.Ext.Web.Panel settingsServicePanel;
		protected Controls.SettingsService settingsService;
		protected Dialogs.EditServiceScheduleDialog editServiceSchedule;
		protected Dialogs.ScheduleDaysWindow scheduleDays;
		protected Dialogs.ScheduleMonthsWindow scheduleMonths;
		protected Dialogs.EditTagDialog editTag;
		protected Dialogs.EditEndpointDialog editEndpoint;
		protected Dialogs.ExportScheduleDialog exportSchedule;
		protected Dialogs.ExportDialog export;
		protected Controls.MatchDataHistory matchDataHistoryControl;
		protected Dialogs.DataSelectorDialog dataSelector;
		protected Dialogs.LoginDialog login;
		protected Dialogs.SearchNowDialog searchNow;
		protected Dialogs.LocationPropertiesDialog locationProperties;
		protected Controls.TreeFilter endpointsFilter;

		protected void Page_Load(object sender, EventArgs e)
		{
			// For Firefox, SetNoStore sends Cache-Control: no-store, so the browser does not keep
			// a cached copy of the page to show again.
			if (Request.Browser.Browser == "Firefox")
				Response.Cache.SetNoStore();

			// This runs on every request, not only the first. An Ajax event that arrives after the
			// login has lapsed gets a call to authenticationExpired() added to its response, so
			// the client side can react to it.
			if (Ext.IsAjaxRequest && !Request.IsAuthenticated)
				extjsScriptManager.AjaxEvents.ScriptManager.AddScript("authenticationExpired();");

			// Scripts, icons, panel visibility and the client script block are set up on the first
			// load only. Later postbacks rely on the state already built.
			if (!IsPostBack)
			{
				// Adds a single reference to ~/Scripts/EnterpriseConsole.js through AddScriptRef.
				ReleaseRegScripts();

				// Register needed icons
				extjsScriptManager.RegisterIcon(Icon.ArrowJoin);
				extjsScriptManager.RegisterIcon(Icon.ArrowDivide);
				extjsScriptManager.RegisterIcon(Icon.ArrowBranch);
				extjsScriptManager.RegisterIcon(Icon.ImageDelete);
				extjsScriptManager.RegisterIcon(Icon.Bricks);
				extjsScriptManager.RegisterIcon(Icon.FolderStar);
				extjsScriptManager.RegisterIcon(Icon.FolderEdit);

				// With debugging enabled, ExtJS is served in development mode with formatted
				// source, which is easier to read in the browser.
				if (Context.IsDebuggingEnabled)
				{
					extjsScriptManager.ScriptMode = Coolite.Ext.Web.ScriptMode.Development;
					extjsScriptManager.SourceFormatting = true;
				}

				#region Security

				// Everything in the Security region is decided from this one Authorization object.
				Authorization auth = WebHelper.GetAuthorization(true);

				// We don't want to hide permissions categories whose permissions are hidden. That would be wrong.
				// We only need to hide a whole permissions category if all of its permissions are disallowed.

				statusDataTab.Hidden = !auth.Check(Permission.ManagePolicies);

				// The Users panel depends on PermissionsHelper.CanManageUsers. The Roles panel
				// shows if any one of the three role permissions is granted.
				settingsUsersPanel.Visible = PermissionsHelper.CanManageUsers(auth);
				settingsRolesPanel.Visible = (PermissionsHelper.HasAnyOfPermissions(auth, p => p == Permission.ManageRolePermissions
					|| p == Permission.ManageRoleMembers || p == Permission.ManageRoles));

				// The Data panel shows with either of its two permissions, so granting just one is
				// enough.
				settingsDataPanel.Visible = auth.Check(Permission.ReadResultData) || auth.Check(Permission.ManageSearchStatus);
				settingsMappingsPanel.Visible = auth.Check(Permission.ManageCustomMappingsSettings);
				settingsADPanel.Visible = auth.Check(Permission.ManageADSettings);
				settingsServicePanel.Visible = auth.Check(Permission.ManageServiceSettings);

				// Without ManagePolicies, the navigation button and the content panel are both
				// hidden. Hiding only one would leave a button to an empty section, or a section
				// with no button.
				if (!auth.Check(Permission.ManagePolicies))
				{
					policyManagementNavButton.Hidden = true;
					policyManagementContentPanel.Visible = false;
				}

				// This must run after the Visible assignments above, because it decides from the
				// final visibility of the settings cards. If no card is visible, the Settings
				// button and its content panel are removed as well.
				if (!settingsCardLayout.Items.Any(c => c.Visible))
				{
					settingsNavButton.Hidden = true;
					settingsContentPanel.Visible = false;
				}

				#endregion


				#region Register Client Scripts

				// Collects, in order, the namespace script, the timeout definition, each enum
				// script and the authentication flag. Everything is registered once at the end.
				StringBuilder sb = new StringBuilder();

				sb.Append(ScriptHelper.NsScript);
				sb.Append(ScriptHelper.CooliteTimeOutDefinition);

				Dictionary<string, object> permissionProps = new Dictionary<string, object>();


				// Only the permissions in this array reach the client-side Permissions enum. A
				// permission left out of the list is not sent to the client at all.
				foreach (Permission p in new Permission[]
				{
					Permission.Administrator, // first
					Permission.ReadResultData, Permission.ManageCustomMappingsSettings, Permission.ManageLocations, Permission.ManageLocationTags,
					Permission.ManageLDAPTags, Permission.ManageEndpointTags, Permission.ManageEvneNoServiceSettings,
					Permission.ManagePolicies, Permission.ManageClientSettings, Permission.ManageSearchStatus, Permission.ManageRolePermissions,
					Permission.ManageRoleMembers, Permission.ManageFilters, Permission.ManageExportSchedules
				})
				{
					// The raw value from the caller's permission infos. If it is already
					// NoPermission, the special cases below are skipped.
					int permissionValue = auth.Infos.GetValue(p);
					if (permissionValue != PermissionInfo.NoPermission)
					{
						if (p == Permission.ManageUsers) // Special case because it can be the case that the membership provider doesn't support the permission
						{
							if (!MembershipHelper.MembershipProvider.CanManageUsers)
								permissionValue = PermissionInfo.NoPermission;
						}
						else if (p == Permission.ManageLDAPTags) // Special case because it can be the case we don't want to allow LDAP tags
						{
							// A granted ManageLDAPTags is sent to the client as NoPermission when
							// the AD configuration does not allow LDAP tags. The role grant is
							// then ignored on the client side.
							if (!ADConfiguration.Current.AllowLdapTags)
								permissionValue = PermissionInfo.NoPermission;
						}
					}
					// The key is the enum member name, for example "ManagePolicies", and the value
					// is the possibly downgraded permission value.
					permissionProps[p.ToString()] = permissionValue;
				}

				sb.Append(ScriptHelper.GetEnumScript("Permissions", permissionProps));

				// DataNode and TreeNodeId are built from the dictionaries that NodesIdsHelper
				// supplies. The generic calls that follow build each enum from its own type.
				sb.Append(ScriptHelper.GetEnumScript("DataNode", NodesIdsHelper.GetDataPropsForScript()));
				sb.Append(ScriptHelper.GetEnumScript("TreeNodeId", NodesIdsHelper.GetTreePropsForScript()));
				sb.Append(ScriptHelper.GetEnumScript<TagType>());
				sb.Append(ScriptHelper.GetEnumScript<EndpointsTree.CanRemoveEndpoint>());
				sb.Append(ScriptHelper.GetEnumScript<EndpointsTree.RemoveEndpointResult>());
				sb.Append(ScriptHelper.GetEnumScript<DataRange>());
				sb.Append(ScriptHelper.GetEnumScript<OutputFormat>());
				sb.Append(ScriptHelper.GetEnumScript<MoveDirection>());
				sb.Append(ScriptHelper.GetEnumScript<SettingType>());
				sb.Append(ScriptHelper.GetEnumScript<MatchActionColor>());
				sb.Append(ScriptHelper.GetEnumScript<LoadNodesMode>());
				// MatchAction is emitted with the TrimIndices option, unlike the other generic
				// enum scripts.
				sb.Append(ScriptHelper.GetEnumScript<MatchAction>(ScriptHelper.EnumScriptType.TrimIndices));
				sb.Append(ScriptHelper.GetEnumScript("MatchTypeId", EndpointsControlsHandler.GetMatchTypeIdPropsForScript()));
				sb.Append(ScriptHelper.GetEnumScript<EditTagDialog.EditTagMode>());

				// Authenticated callers get an IsAuthenticated flag in the script namespace.
				// Otherwise the logout button is removed and the sidebar and content panels are
				// hidden.
				if (Request.IsAuthenticated)
				{
					sb.AppendFormat("{0}.IsAuthenticated = 1;", ServerConstants.ScriptNs);
				}
				else
				{
					logoutButton.Visible = false;
					sidebarPanel.Hidden = contentPanel.Hidden = true;
				}

				// Registers the whole accumulated script as one block.
				ScriptHelper.Register(sb);

				#endregion
			}
		}

		/// <summary>
		/// Signs the forms login out, empties the session and abandons it, then redirects to the
		/// configured login page.
		/// </summary>
		protected void LogoutButtonOnClick(object sender, AjaxEventArgs e)
		{
			FormsAuthentication.SignOut();
			Session.Clear();
			Session.Abandon();
			FormsAuthentication.RedirectToLoginPage();
		}

		/// <summary>
		/// AjaxMethod lets client script call this on the page. It returns whatever
		/// EndpointsControlsHandler reports for the given filter id.
		/// </summary>
		[AjaxMethod]
		public bool PurgeFilteredRows(string filterId)
		{
			return EndpointsControlsHandler.PurgeFilteredRows(filterId);
		}

		private void AddScriptRef(string scriptName)
		{
			// Maps a script name to a path under ~/Scripts. For example, "Ext/ExtJS" becomes
			// "~/Scripts/Ext/ExtJS.js".
			scriptManager.Scripts.Add(new ScriptReference(string.Format("~/Scripts/{0}.js", scriptName)));
		}

		protected void ReleaseRegScripts()
		{
			AddScriptRef("EnterpriseConsole");
		}

		/// <summary>
		/// Conditional("DEBUG") keeps calls to this method only in builds where DEBUG is defined.
		/// Its references are added in the order listed, with the base ExtJS file ahead of the Ext
		/// extensions.
		/// </summary>
		[Conditional("DEBUG")]
		protected void DebugRegScripts()
		{
			AddScriptRef("CssBrowserSelector");
			scriptManager.Scripts.Add(new ScriptReference("~/flash/swfobject.js"));
			AddScriptRef("Common");
			AddScriptRef("Various");
			AddScriptRef("Stopper");

			#region EXT

			AddScriptRef("Ext/ExtJS");
			AddScriptRef("Ext/CalendarController");
			AddScriptRef("Ext/ColumnNodeUI");
			AddScriptRef("Ext/ColumnTreePlugin");
			AddScriptRef("Ext/CustomGroupSummary");
			AddScriptRef("Ext/CollapsedPanelTitlePlugin");
			AddScriptRef("Ext/DefaultButton");
			AddScriptRef("Ext/GridToolTip");
			AddScriptRef("Ext/MultiTreeDragZone");
			AddScriptRef("Ext/MultiTreeDropZone");
			AddScriptRef("Ext/PageSize");
			AddScriptRef("Ext/TreeMultiSelectionModel");
			AddScriptRef("Timer");

			#endregion

			AddScriptRef("ChartInfo");
			AddScriptRef("FilterTextField");
			AddScriptRef("NavigationManager");
			AddScriptRef("ContentPage");
			AddScriptRef("FilterPanel");
			AddScriptRef("ScheduleControl");
			AddScriptRef("ExportDialog");

			#region Actions

			AddScriptRef("BaseActions");
			AddScriptRef("PanelAction");
			AddScriptRef("GridActions");
			AddScriptRef("TreeActions");

			#endregion

			AddScriptRef("GridController");

			#region Endpoints

			AddScriptRef("SummaryPage");
			AddScriptRef("ExcludeController");
			AddScriptRef("MatchExcludeController");
			AddScriptRef("MatchDataPage");
			AddScriptRef("EndpointsStatusPage");
			AddScriptRef("LogDataPage");

			AddScriptRef("NavigationSection");
			AddScriptRef("TreeController");
			AddScriptRef("TreeSectionController");
			AddScriptRef("EndpointsSection");

			#endregion

			#region Reports

			AddScriptRef("ReportsPage");
			AddScriptRef("ReportsSection");

			#endregion

			AddScriptRef("DataSelectorDialog");

			#region Policy Management

			AddScriptRef("PolicyManagementSection");
			AddScriptRef("PolicySettingsPage");
			AddScriptRef("PolicyAssociationsPage");
			AddScriptRef("PolicyTasksPage");

			#endregion

			#region Settings

			AddScriptRef("SettingsUsersPage");
			AddScriptRef("SettingsRolesPage");
			AddScriptRef("SettingsDataPage");
			AddScriptRef("SettingsMappingsPage");
			AddScriptRef("SettingsADPage");
			AddScriptRef("SettingsSection");
			AddScriptRef("SettingsCustomPage");
			AddScriptRef("SettingsResourcesPage");
			AddScriptRef("SettingsServicePage");

			#endregion
		}
	}
}
