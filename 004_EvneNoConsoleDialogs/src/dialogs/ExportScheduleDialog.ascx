<%@ Control Language="VB" AutoEventWireup="false" Inherits="EvneNo.Console.Dialogs.ExportScheduleDialog" CodeBehind="ExportScheduleDialog.ascx.vb" %>
<%@ Import Namespace="Coolite.Ext.Web" %>
<ext:Window
    ID="dialog"
    runat="server"
    Title="Edit Export Schedule"
    Width="350"
    AutoHeight="true"
    CenterOnLoad="true"
    ShowOnLoad="false"
    Modal="true"
    BodyStyle="padding:10px"
    ButtonAlign="Right"
    Minimizable="False"
    IconCls="iconScheduleEdit"
    DefaultButton="#{okButton}"
    >
	<Body>
		<ext:FormLayout runat="server" LabelWidth="60">
			<Anchors>
				<ext:Anchor Horizontal="100%">
					<Items>
				<ext:Panel
					runat="server"
					Border="false">
					<Body>
						<melviza:ScheduleControl runat="server" ID="schedule" ParentJsPage="Melviza.ExportDialog" ShowRepetition="True"></melviza:ScheduleControl>
					</Body>
				</ext:Panel>
					</Items>
				</ext:Anchor>
			</Anchors>
		</ext:FormLayout>
	</Body>


    <AjaxEvents>
        <BeforeShow OnEvent="DialogOnBeforeShow" Failure="showAjaxError(result)" Timeout="<%$ AppSettings:CooliteAjaxTimeout %>">
            <EventMask ShowMask="true" />
			<ExtraParams>
                <ext:Parameter Name="clear" Value="!Melviza.ExportDialog.hasSchedule()" Mode="Raw"/>
            </ExtraParams>
        </BeforeShow>
    </AjaxEvents>

    <Plugins>
        <ext:GenericPlugin  InstanceOf="Ext.ux.DefaultButton" />
    </Plugins>

    <Buttons>
        <ext:Button
            ID="okButton"
            runat="server"
            Text="Apply">
            <AjaxEvents>
	                <Click OnEvent="OkButtonOnClick" Failure="showAjaxError(result)" Success="Melviza.ExportDialog.onSchedule(result)" Timeout="<%$ AppSettings:CooliteAjaxTimeout %>">
                        <EventMask ShowMask="true" />
                    </Click>
            </AjaxEvents>
            <Listeners>
		        <Click Handler="return Melviza.ExportDialog.schedule.onValidate();"></Click>
            </Listeners>
        </ext:Button>
        <ext:Button runat="server" Text="Cancel" >
			<Listeners>
                <Click Handler="#{dialog}.hide()"></Click>
            </Listeners>
        </ext:Button>
    </Buttons>
</ext:Window>
