<%@ Control Language="VB" AutoEventWireup="false" CodeBehind="AddRoleDialog.ascx.vb" Inherits="EvneNo.Console.Dialogs.AddRoleDialog" %><%@ Register Assembly="Coolite.Ext.Web" Namespace="Coolite.Ext.Web" TagPrefix="ext" %><ext:Window ID="dialog" Icon="Add" Title="Add New Role" 
    Width="350" AutoHeight="true" CenterOnLoad="True" ShowOnLoad="False" 
    runat="server" Modal="true" bodystyle="padding:10px" 
    ButtonAlign="Left" Minimizable="false" DefaultButton="#{okButton}">
	<body>
		<ext:FormLayout runat="server">
			<Anchors>
				<ext:Anchor Horizontal="100%">
					<ext:TextField ID="nameTextField" runat="server" FieldLabel="Role Name" AllowBlank="false" />
				</ext:Anchor>
			</Anchors>
		</ext:FormLayout>
	</body>
	<Plugins>
		<ext:GenericPlugin InstanceOf="Ext.ux.DefaultButton" />
	</Plugins>
	<Buttons>
		<ext:Button runat="server" ID="okButton" Text="Add">
			<AjaxEvents>
				<Click OnEvent="OkButtonOnClick" Failure="$n().Settings.Roles.onAddRoleDone(result, false)"
					Success="$n().Settings.Roles.onAddRoleDone(result, true)" Timeout="<%$AppSettings:CooliteAjaxTimeout %>">
					<EventMask ShowMask="true" />
				</Click>
			</AjaxEvents>
			<Listeners>
				<Click Handler="return validateFields(#{nameTextField})" />
			</Listeners>
		</ext:Button>
		<ext:Button runat="server" Text="Cancel">
			<Listeners>
				<Click Handler="#{dialog}.hide()" />
			</Listeners>
		</ext:Button>
	</Buttons>
</ext:Window>
