<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="EditPolicySettingDialog.ascx.vb"
	Inherits="EvneNo.Console.Dialogs.EditPolicySettingDialog" %>
<%@ Register Assembly="Console" Namespace="EvneNo.Console.Dialogs" TagPrefix="ifc" %>
<%@ Register Assembly="Coolite.Ext.Web" Namespace="Coolite.Ext.Web" TagPrefix="ext" %>
<ext:Window runat="server" ID="dialog" Title="Edit Setting" Width="431" Height="511"
	CenterOnLoad="true" ShowOnLoad="false" Modal="true" ButtonAlign="Left" Minimizable="false"
	IconCls="iconChange" DefaultButton="#{okButton}" Resizable="false">
	<Body>
		<ext:FitLayout runat="server" TemplateControl="<%# Me %>">
			<ext:TabPanel runat="server" ID="tabPanel" Border="false">
				<Tabs>
					<ext:Tab runat="server" Title="Setting" BodyStyle="padding:10px" AutoScroll="true">
						<Body>
							<ext:Label runat="server" ID="nameLabel" TemplateControl="<%# Me %>" AutoWidth="false"></ext:Label>
							<div id="editPolicySettingsDialogPlaceholder" style="width: 100%" class="marginTop">
							</div>
						</Body>
					</ext:Tab>
					<ext:Tab runat="server" Title="Explain" BodyStyle="padding:20px 20px;">
						<Body>
							<ext:FitLayout runat="server" TemplateControl="<%# Me %>">
								<ext:HtmlEditor ID="explanationHtmlEditor" runat="server" ReadOnly="true" Enabled="false"
									EnableAlignments="False" EnableColors="False" EnableFont="False" EnableFontSize="False"
									EnableFormat="False" EnableLinks="False" EnableLists="False" EnableSourceEdit="False">
									<CustomConfig>
										<ext:ConfigItem Name="width" Value="75%" Mode="Value" />
									</CustomConfig>
								</ext:HtmlEditor>
							</ext:FitLayout>
						</Body>
					</ext:Tab>
				</Tabs>
			</ext:TabPanel>
		</ext:FitLayout>
	</Body>
	<Plugins>
		<ext:GenericPlugin InstanceOf="Ext.ux.DefaultButton" />
	</Plugins>
	<Buttons>
		<ext:Button ID="okButton" runat="server" Text="Apply">
			<Listeners>
				<Click Handler="$n().Management.Settings.onEditSettingsDone()" />
			</Listeners>
		</ext:Button>
		<ext:Button runat="server" Text="Cancel">
			<Listeners>
				<Click Handler="#{dialog}.hide()" />
			</Listeners>
		</ext:Button>
		<ext:Button ID="resetSettingButton" runat="server" Text="Reset Setting">
			<Listeners>
				<Click Handler="$n().Management.Settings.onEditSettingsDone(true)" />
			</Listeners>
		</ext:Button>
	</Buttons>
</ext:Window>
