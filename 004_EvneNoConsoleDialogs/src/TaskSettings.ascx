<%@ Control Language="vb" AutoEventWireup="false" CodeBehind="TaskSettings.ascx.vb" Inherits="EvneNo.Console.Dialogs.TaskSettings" %>
<%@ Register Assembly="Console" Namespace="EvneNo.Console.Dialogs" TagPrefix="ifc" %>
<%@ Register Assembly="Coolite.Ext.Web" Namespace="Coolite.Ext.Web" TagPrefix="ext" %>
<ext:Store ID="stopTaskStore" runat="server">
	<Reader>
		<ext:JsonReader>
			<Fields>
				<ext:RecordField Name="Name" />
				<ext:RecordField Name="Value" />
			</Fields>
		</ext:JsonReader>
	</Reader>
</ext:Store>
<ext:FieldSet runat="server" Title="Settings">
	<Body>
		<ext:Panel Border="false" runat="server" TemplateControl="<%# Me %>">
			<Body>
				<ext:ComboBox ID="stopTaskComboBox" runat="server" TemplateControl="<%# Me %>" StoreID="stopTaskStore"
					ValueField="Value" DisplayField="Name" Editable="false" Width="294">
				</ext:ComboBox>
				<ext:Checkbox ID="userContextCheckBox" runat="server" TemplateControl="<%# Me %>"
					BoxLabel="Run in the user's context">
				</ext:Checkbox>
			</Body>
		</ext:Panel>
	</Body>
</ext:FieldSet>
