<%@ Page Language="VB" Theme="Blue" CodeBehind="Default.aspx.vb" Inherits="EvneNo.Console.Default" EnableEventValidation="false" %>

<%@ Register Src="Dialogs/MatchDataExcludeDialog.ascx" TagName="MatchDataExcludeDialog"
    TagPrefix="uc2" %>
<%@ Register Src="Dialogs/LogDataExcludeDialog.ascx" TagName="LogDataExcludeDialog"
    TagPrefix="uc2" %>
<%@ Register Src="Dialogs/EditTagDialog.ascx" TagName="EditTagDialog" TagPrefix="uc8" %>
<%@ Register Src="Dialogs/EditEndpointDialog.ascx" TagName="EditEndpointDialog" TagPrefix="uc8" %>
<%@ Register Src="Dialogs/ExportScheduleDialog.ascx" TagName="ExportScheduleDialog"
    TagPrefix="uc7" %>
<%@ Register Src="Dialogs/ExportDialog.ascx" TagName="ExportDialog" TagPrefix="uc8" %>
<%@ Register Src="Dialogs/ScheduleDaysWindow.ascx" TagName="ScheduleDaysWindow" TagPrefix="uc6" %>
<%@ Register Src="Dialogs/ScheduleMonthsWindow.ascx" TagName="ScheduleMonthsWindow" TagPrefix="uc6" %>
<%@ Register Src="Controls/MatchData.ascx" TagName="MatchData" TagPrefix="uc2" %>
<%@ Register Src="Controls/LogData.ascx" TagName="LogData" TagPrefix="uc2" %>
<%@ Register Src="Controls/TreeFilter.ascx" TagName="TreeFilter" TagPrefix="uc2" %>
<%@ Register Src="Controls/Summary.ascx" TagName="Summary" TagPrefix="uc2" %>
<%@ Register Src="Controls/EndpointsStatus.ascx" TagName="EndpointsStatus" TagPrefix="uc2" %>
<%@ Register Src="Dialogs/EditServiceScheduleDialog.ascx" TagName="EditServiceScheduleDialog"
    TagPrefix="uc10" %>
<%@ Register Src="Dialogs/SearchNowDialog.ascx" TagName="SearchNowDialog" TagPrefix="uc11" %>
<%@ Register Src="Dialogs/DataSelectorDialog.ascx" TagName="DataSelectorDialog" TagPrefix="uc12" %>
<%@ Register Src="Dialogs/LocationPropertiesDialog.ascx" TagName="LocationPropertiesDialog"
    TagPrefix="uc13" %>
<%@ Register Src="Dialogs/ClientUpdateDialog.ascx" TagName="ClientUpdateDialog" TagPrefix="uc8" %>
<%@ Register Src="Controls/MatchDataHistory.ascx" TagName="MatchDataHistory" TagPrefix="uc25" %>
<%@ Register Src="Controls/EndpointsTree.ascx" TagName="EndpointsTree" TagPrefix="uc4" %>
<%@ Register Src="Controls/ReportsTree.ascx" TagName="ReportsTree" TagPrefix="uc4" %>
<%@ Register Src="Controls/Reports.ascx" TagName="Reports" TagPrefix="uc4" %>
<%@ Register Src="Controls/PolicyManagementContent.ascx" TagName="PolicyManagementContent"
    TagPrefix="uc4" %>
<%@ Register Src="Controls/PolicyManagmentTree.ascx" TagName="PolicyManagmentTree"
    TagPrefix="uc4" %>
<%@ Register Src="Dialogs/EditPolicySettingDialog.ascx" TagName="EditPolicySettingDialog"
    TagPrefix="uc19" %>
<%@ Register Src="Dialogs/EditPolicyDialog.ascx" TagName="EditPolicyDialog" TagPrefix="uc23" %>
<%@ Register Src="Dialogs/EditTaskDialog.ascx" TagName="EditTaskDialog" TagPrefix="uc5" %>
<%@ Register Src="Controls/SettingsResources.ascx" TagName="SettingsResources" TagPrefix="uc1" %>
<%@ Register Src="Controls/SettingsCustom.ascx" TagName="SettingsCustom" TagPrefix="uc1" %>
<%@ Register Src="Controls/SettingsData.ascx" TagName="SettingsData" TagPrefix="uc1" %>
<%@ Register Src="Controls/SettingsMappings.ascx" TagName="SettingsMappings" TagPrefix="uc1" %>
<%@ Register Src="Controls/SettingsAD.ascx" TagName="SettingsAD" TagPrefix="uc1" %>
<%@ Register Src="Controls/SettingsUsers.ascx" TagName="SettingsUsers" TagPrefix="uc1" %>
<%@ Register Src="Dialogs/AddUserDialog.ascx" TagName="AddUserDialog" TagPrefix="uc10" %>
<%@ Register Src="Dialogs/ChangePwdDialog.ascx" TagName="ChangePwdDialog" TagPrefix="uc14" %>
<%@ Register Src="Controls/SettingsRoles.ascx" TagName="SettingsRoles" TagPrefix="uc11" %>
<%@ Register Src="Dialogs/AddRoleDialog.ascx" TagName="AddRoleDialog" TagPrefix="uc11" %>
<%@ Register Src="Controls/SettingsService.ascx" TagName="SettingsService" TagPrefix="uc1" %>
<%@ Register Src="Dialogs/LoginDialog.ascx" TagName="LoginDialog" TagPrefix="uc2" %>
<%@ Register Assembly="Coolite.Ext.Web" Namespace="Coolite.Ext.Web" TagPrefix="ext" %>
<%@ Import Namespace="Coolite.Ext.Web" %>
<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>EvneNo Enterprise Console</title>
    <ext:ScriptContainer ID="extScriptContainer" runat="server" />
    <link rel="icon" href="favicon.ico" type="image/x-icon"/>
</head>
<body>
	<form id="mainForm" runat="server">
	<asp:ScriptManager ID="scriptManager" runat="server">
	</asp:ScriptManager>
	<ext:ScriptManager ID="extjsScriptManager" runat="server" StateProvider="2" CleanResourceUrl="false" />
	<uc2:MatchDataExcludeDialog ID="matchDataExclude" runat="server" />
	<uc2:LogDataExcludeDialog ID="logDataExclude" runat="server" />
	<ext:ViewPort ID="viewPort" runat="server" CtCls="viewportContainer">
		<Body>
			<ext:BorderLayout ID="borderlayout" runat="server">
				<North Collapsible="false">
					<ext:Panel ID="northViewPortPanel" runat="server" Header="false" Height="45" BodyStyle="background-color:transparent" Border="false">
						<Body>
							<div id="contentHeader">
								<div id="contentHeaderLeft">
									&nbsp;
								</div>
								<div id="contentHeaderRight">
									<ext:LinkButton ID="logoutButton" runat="server" Text="Logout">
										<AjaxEvents>
											<Click OnEvent="LogoutButtonOnClick" Success="reloadWindow()" Failure="showAjaxError(result)" />
										</AjaxEvents>
									</ext:LinkButton>
								</div>
							</div>
						</Body>
					</ext:Panel>
				</North>
				<West Collapsible="true" Split="true" MinWidth="160">
					<ext:Panel ID="sidebarPanel" runat="server" Title=" " Width="175" Cls="sidebarPanel">
						<Body>
							<ext:BorderLayout runat="server">
								<Center Collapsible="false" Split="true" MinHeight="180">
									<ext:Panel runat="server" Border="false">
										<Body>
											<ext:BorderLayout runat="server">
												<Center>
													<ext:Panel ID="navSidebarPanel" runat="server" Border="false">
														<Body>
															<ext:CardLayout runat="server" ActiveItem="0">
																<ext:Panel ID="endpointsSidebarPanel" runat="server" Border="false">
																	<Body>
																		<uc4:EndpointsTree ID="endpointsTreeControl" runat="server" />
																	</Body>
																</ext:Panel>
																<ext:Panel ID="reportsSidebarPanel" runat="server" Border="false">
																	<Body>
																		<uc4:ReportsTree ID="reportsTreeControl" runat="server" />
																	</Body>
																</ext:Panel>
																<ext:Panel ID="settingsSidebarPanel" runat="server" Border="false">
																	<Body>
																		<ext:FitLayout runat="server">
																			<ext:MenuPanel ID="settingsMenuPanel" runat="server" Cls="settingsMenu">
																				<Menu>
																					<Items>
																						<ext:MenuItem ID="settingResourcesMenuItem" runat="server" Text="Resources" Icon="967" />
																						<ext:MenuItem ID="settingCustomMenuItem" runat="server" Text="Personal Settings" Icon="377" />
																						<ext:MenuItem ID="settingDataMenuItem" runat="server" Text="Data" Icon="478" />
																						<ext:MenuItem ID="settingMapMenuItem" runat="server" Text="Data Mappings" Icon="83" />
																						<ext:MenuItem ID="settingADMenuItem" runat="server" Text="Active Directory" Icon="917" />
																						<ext:MenuItem ID="settingUsersMenuItem" runat="server" Text="Users" IconCls="iconUsers" />
																						<ext:MenuItem ID="settingRolesMenuItem" runat="server" Text="Roles" IconCls="iconRole" />
																						<ext:MenuItem ID="settingServiceMenuItem" runat="server" Text="Service Jobs" IconCls="iconSchedule" />
																					</Items>
																				</Menu>
																			</ext:MenuPanel>
																		</ext:FitLayout>
																	</Body>
																</ext:Panel>
																<ext:Panel ID="policyManagementSidebarPanel" runat="server" Border="false">
																	<Body>
																		<uc4:PolicyManagmentTree ID="policyManagementTreeControl" runat="server" />
																	</Body>
																</ext:Panel>
															</ext:CardLayout>
														</Body>
													</ext:Panel>
												</Center>
											</ext:BorderLayout>
										</Body>
									</ext:Panel>
								</Center>
								<South Collapsible="false" Split="true" MinHeight="30" MaxHeight="157">
									<ext:Panel ID="navigationPanel" runat="server" Height="155" Border="false">
										<Body>
											<ext:BorderLayout ID="borderlayout2" runat="server">
												<Center Split="false">
													<ext:Panel ID="navButtonsPanel" runat="server" Border="false" BodyStyle="background-color:Transparent">
														<Body>
															<ext:Button ID="endpointsNavButton" runat="server" Text="Endpoint Data" EnableToggle="true" ToggleGroup="Nav" Visible="true" Cls="navButton epNavButton" IconCls="navButtonIcon">
																<CustomConfig>
																	<ext:ConfigItem Name="buttonSelector" Value="span:first" Mode="Value" />
																	<ext:ConfigItem Name="template" Value="new Ext.Template('<div><div id=endpointsNavButton_tipTarget  class=iconNavEndpoints></div><div><span>{0}</span></div></div>')" />
																</CustomConfig>
															</ext:Button>
															<ext:Button ID="policyManagementNavButton" runat="server" Text="Policy Management" EnableToggle="true" ToggleGroup="Nav" Visible="true" Cls="navButton polNavButton" IconCls="navButtonIcon">
																<CustomConfig>
																	<ext:ConfigItem Name="buttonSelector" Value="span:first" Mode="Value" />
																	<ext:ConfigItem Name="template" Value="new Ext.Template('<div><div id=policyManagementNavButton_tipTarget class=iconNavPolicy></div><div><span>{0}</span></div></div>')" />
																</CustomConfig>
															</ext:Button>
															<ext:Button ID="reportsNavButton" runat="server" Text="Reports" EnableToggle="true" ToggleGroup="Nav" Cls="navButton repNavButton" IconCls="navButtonIcon">
																<CustomConfig>
																	<ext:ConfigItem Name="buttonSelector" Value="span:first" Mode="Value" />
																	<ext:ConfigItem Name="template" Value="new Ext.Template('<div><div id=reportsNavButton_tipTarget class=iconNavReports></div><div><span>{0}</span></div></div>')" />
																</CustomConfig>
															</ext:Button>
															<ext:Button ID="settingsNavButton" runat="server" Text="Settings" EnableToggle="true" ToggleGroup="Nav" Cls="navButton setNavButton" IconCls="navButtonIcon">
																<CustomConfig>
																	<ext:ConfigItem Name="buttonSelector" Value="span:first" Mode="Value" />
																	<ext:ConfigItem Name="template" Value="new Ext.Template('<div><div id=settingsNavButton_tipTarget class=iconNavSettings></div><div><span>{0}</span></div></div>')" />
																</CustomConfig>
															</ext:Button>
														</Body>
													</ext:Panel>
												</Center>
												<South>
													<ext:Panel ID="southNavPanel" runat="server" Height="30" Border="false">
														<Body>
															<ext:AnchorLayout runat="server">
																<Anchors>
																	<ext:Anchor Vertical="true" Horizontal="true">
																		<ext:Panel ID="navThumbsPanel" runat="server" Header="false" Border="false" Height="30" BodyStyle="background:transparent;">
																			<Body>
																		</Body>
																		</ext:Panel>
																	</ext:Anchor>
																</Anchors>
															</ext:AnchorLayout>
														</Body>
													</ext:Panel>
												</South>
											</ext:BorderLayout>
										</Body>
									</ext:Panel>
								</South>
							</ext:BorderLayout>
						</Body>
					</ext:Panel>
				</West>
				<Center MinWidth="200">
					<ext:Panel ID="contentPanel" runat="server" Title=" ">
						<Body>
							<ext:CardLayout runat="server" ActiveItem="0" DeferredRender="false">
								<ext:TabPanel ID="endpointsDataTabPanel" runat="server" Border="false" ActiveTabIndex="0" DeferredRender="false">
									<Tabs>
										<ext:Tab ID="summaryDataTab" runat="server" Title="Summary">
											<Body>
												<uc2:Summary ID="summaryControl" runat="server" />
											</Body>
										</ext:Tab>
										<ext:Tab ID="matchDataTab" runat="server" Title="Match Data">
											<Body>
												<uc2:MatchData ID="matchDataControl" runat="server" />
											</Body>
										</ext:Tab>
										<ext:Tab ID="logDataTab" runat="server" Title="Log Data">
											<Body>
												<uc2:LogData ID="logDataControl" runat="server" />
											</Body>
										</ext:Tab>
										<ext:Tab ID="statusDataTab" runat="server" Title="Status">
											<Body>
												<uc2:EndpointsStatus ID="endpointsStatusControl" runat="server" />
											</Body>
										</ext:Tab>
									</Tabs>
								</ext:TabPanel>
								<ext:Panel ID="reportsContentPanel" runat="server" Border="false">
									<Body>
										<uc4:Reports ID="reportsControl" runat="server" />
										<uc2:TreeFilter ID="reportsFilter" runat="server" Section="$n().Reports" />
									</Body>
								</ext:Panel>
								<ext:Panel ID="policyManagementContentPanel" runat="server" Border="false">
									<Body>
										<uc4:PolicyManagementContent ID="policyManagementControl" runat="server" />
										<uc23:EditPolicyDialog ID="editPolicy" runat="server" />
										<uc19:EditPolicySettingDialog ID="editPolicySetting" runat="server" />
										<uc5:EditTaskDialog ID="editTask" runat="server" />
									</Body>
								</ext:Panel>
								<ext:Panel ID="settingsContentPanel" runat="server" Border="false" HideMode="1">
									<Body>
										<ext:CardLayout ID="settingsCardLayout" runat="server" DeferredRender="false" ActiveItem="0">
											<ext:Panel ID="settingsResourcesPanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsResources ID="settingsResources" runat="server" />
													<uc8:ClientUpdateDialog ID="clientUpdate" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsCustomPanel" runat="server" Border="false" HideMode="1">
												<Body>
													<uc1:SettingsCustom ID="settingsCustom" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsDataPanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsData ID="settingsData" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsMappingsPanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsMappings ID="settingsMappings" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsADPanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsAD ID="settingsAD" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsUsersPanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsUsers ID="settingsUsers" runat="server" />
													<uc10:AddUserDialog ID="addUser" runat="server" />
													<uc14:ChangePwdDialog ID="changePassword" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsRolesPanel" runat="server" Border="false">
												<Body>
													<uc11:SettingsRoles ID="settingsRoles" runat="server" />
													<uc11:AddRoleDialog ID="addRole" runat="server" />
												</Body>
											</ext:Panel>
											<ext:Panel ID="settingsServicePanel" runat="server" Border="false">
												<Body>
													<uc1:SettingsService ID="settingsService" runat="server" />
													<uc10:EditServiceScheduleDialog ID="editServiceSchedule" runat="server" />
												</Body>
											</ext:Panel>
										</ext:CardLayout>
									</Body>
								</ext:Panel>
							</ext:CardLayout>
						</Body>
					</ext:Panel>
				</Center>
			</ext:BorderLayout>
		</Body>
	</ext:ViewPort>
	<uc6:ScheduleDaysWindow ID="scheduleDays" runat="server" />
	<uc6:ScheduleMonthsWindow ID="scheduleMonths" runat="server" />
	<uc8:EditTagDialog ID="editTag" runat="server" />
	<uc8:EditEndpointDialog ID="editEndpoint" runat="server" />
	<uc7:ExportScheduleDialog ID="exportSchedule" runat="server" />
	<uc8:ExportDialog ID="export" runat="server" />
	<uc25:MatchDataHistory ID="matchDataHistoryControl" runat="server" />
	<uc12:DataSelectorDialog ID="dataSelector" runat="server" />
	<uc2:LoginDialog ID="login" runat="server" />	
	<uc11:SearchNowDialog ID="searchNow" runat="server" />	
	<uc13:LocationPropertiesDialog ID="locationProperties" runat="server" />
	<uc2:TreeFilter ID="endpointsFilter" runat="server" Section="$n().Endpoints" />	
	</form>
</body>
</html>
