<%@ Control Language="VB" AutoEventWireup="false" Inherits="EvneNo.Console.Dialogs.ScheduleDaysWindow" %>

<ext:Window runat="server" ID="dialog" ShowOnLoad="false" AutoHeight="true" Width="320" Title="Select Days" Modal="true"
	DefaultButton="#{okButton}" BodyStyle="padding:10px">
	<Body>
		<ext:ContainerLayout runat="server">
			<Items>
				<ext:FieldSet runat="server" ID="daysFieldSet" CheckboxToggle="true" Title="Only Selected">
					<Body>
					<ext:CheckboxGroup runat="server" ID="daysCheckboxGroup" Vertical="true" ColumnsWidths="35,35,35,35,35,35,45" />
				</Body>
				</ext:FieldSet>
			</Items>
		</ext:ContainerLayout>
	</Body>
	<Buttons>
		<ext:Button runat="server" ID="okButton" Text="Accept">
			<Listeners>
				<Click Handler="Melviza.ScheduleControl.currentSchedule.onAcceptDays()" />
			</Listeners>
		</ext:Button>
		<ext:Button runat="server" Text="Cancel">
			<Listeners>
				<Click Handler="#{dialog}.hide()" />
			</Listeners>
		</ext:Button>
	</Buttons>
</ext:Window>
