<%@ Control Language="VB" AutoEventWireup="false" Inherits="EvneNo.Console.Dialogs.LogDataExcludeDialog" %>

<ext:Window 
	runat="server" 
	ID="dialog"
	Collapsible="true" 
	Icon="PageSide"
	Title="Exclude Rows from Import"
	Width="520"
	AutoHeight="true" 
	CenterOnLoad="true"
	ShowOnLoad="false" 
	Modal="true" 
	BodyStyle="padding:10px"
	ButtonAlign="Left"
	Minimizable="false"
	DefaultButton="#{okButton}">
	
	<Body>
		<ext:FormLayout runat="server" LabelWidth="120">
			<Anchors>
				<ext:Anchor>
					<ext:FieldSet>
						<Body>
						<ext:Label runat="server" Text="You may exclude the current message from future client data as well as all existing messages in the database. Additionally, you may use the asterisk (*) to match on partial messages." />
					</Body>
					</ext:FieldSet>
				</ext:Anchor>
				<ext:Anchor Horizontal="100%">
					<ext:TextField runat="server" ID="messageTextField" FieldLabel="Message to Exclude" AllowBlank="false" />
				</ext:Anchor>
			</Anchors>
		</ext:FormLayout>
	</Body>
	<Plugins>
		<ext:GenericPlugin InstanceOf="Ext.ux.DefaultButton" />
	</Plugins>
	<AjaxEvents>
		<BeforeShow OnEvent="DialogOnShow" Timeout="<%$ AppSettings:CooliteAjaxTimeout %>">
			<Failure Handler="showAjaxError(result)" />
			<ExtraParams>
				<ext:Parameter Name="data" Value="Melviza.LogDataPage.ExclCtrl.getData()" mode="Raw" />
				<ext:Parameter Name="isNew" Value="Melviza.LogDataPage.ExclCtrl.getIsNew()" mode="Raw" />
			</ExtraParams>
			<EventMask ShowMask="true" />
		</BeforeShow>
	</AjaxEvents>
	<BottomBar>
		<ext:Toolbar>
			<Items>
				<ext:Checkbox runat="server" id="removeCheckbox" boxLabel="Also remove existing rows from the database" />
			</Items>
		</ext:Toolbar>
	</BottomBar>
	
	<Buttons>
		<ext:Button runat="server" ID="okButton" Text="Exclude">
			<AjaxEvents>
				<Click OnEvent="OnExclude" Timeout="<%$ AppSettings:CooliteAjaxTimeout %>">
					<Success Handler="Melviza.LogDataPage.ExclCtrl.onDone(result)"/>
					<Failure Handler="showAjaxError(result)" />
					<ExtraParams>
						<ext:Parameter Name="data" Value="Melviza.LogDataPage.ExclCtrl.getData()" mode="Raw" />
						<ext:Parameter Name="isNew" Value="Melviza.LogDataPage.ExclCtrl.getIsNew()" mode="Raw" />
					</ExtraParams>
					<EventMask ShowMask="true"/>
				</Click>
			</AjaxEvents>
			<Listeners>
				<Click Handler="return validateFields(#{messageTextField});" />
			</Listeners>
		</ext:Button>
		<ext:Button runat="server" Text="Cancel">
			<Listeners>
				<Click Handler="#{dialog}.hide()" />
			</Listeners>
		</ext:Button>
	</Buttons>
</ext:Window>
