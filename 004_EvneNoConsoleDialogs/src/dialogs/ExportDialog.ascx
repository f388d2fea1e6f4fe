<%@ Control Language="VB" EnableTheming="true" AutoEventWireup="false" CodeBehind="ExportDialog.ascx.vb"
    Inherits="EvneNo.Console.Dialogs.ExportDialog" %>
<ext:Window ID="dialog" runat="server" Title="Export Data" Width="350" AutoHeight="True"
    CenterOnLoad="true" ShowOnLoad="false" Modal="true" BodyStyle="padding:10px" ButtonAlign="Right"
    Minimizable="false" IconCls="iconExport" DefaultButton="#{okButton}">
    <Body>
        <ext:FormLayout runat="server">
            <Anchors>
                <ext:Anchor>
                    <ext:RadioGroup ID="formatRadioGroup" runat="server" FieldLabel="Output Format" ColumnsNumber="1">
                        <Items>
                            <ext:Radio runat="server" BoxLabel="CSV">
                                <CustomConfig>
                                    <ext:ConfigItem Name="inputValue" Value="Melviza.OutputFormat.CSV" Mode="Raw" />
                                </CustomConfig>
                            </ext:Radio>
                            <ext:Radio runat="server" BoxLabel="PDF">
                                <CustomConfig>
                                    <ext:ConfigItem Name="inputValue" Value="Melviza.OutputFormat.PDF" Mode="Raw" />
                                </CustomConfig>
                            </ext:Radio>
                        </Items>
                    </ext:RadioGroup>
                </ext:Anchor>
                <ext:Anchor Horizontal="100%">
                    <ext:RadioGroup ID="rangeRadioGroup" runat="server" FieldLabel="Data Range" ColumnsNumber="1">
                        <Items>
                            <ext:Radio ID="allRadio" runat="server" BoxLabel="All">
                                <CustomConfig>
                                    <ext:ConfigItem Name="inputValue" Value="Melviza.DataRange.All" Mode="Raw" />
                                </CustomConfig>
                            </ext:Radio>
                            <ext:Radio ID="filteredRadio" runat="server" BoxLabel="Filtered">
                                <CustomConfig>
                                    <ext:ConfigItem Name="inputValue" Value="Melviza.DataRange.Filtered" Mode="Raw" />
                                </CustomConfig>
                            </ext:Radio>
                            <ext:Radio ID="visibleRadio" runat="server" BoxLabel="Only Visible">
                                <CustomConfig>
                                    <ext:ConfigItem Name="inputValue" Value="Melviza.DataRange.Visible" Mode="Raw" />
                                </CustomConfig>
                            </ext:Radio>
                        </Items>
                    </ext:RadioGroup>
                </ext:Anchor>
                <ext:Anchor Horizontal="100%">
                    <ext:FieldSet ID="emailFieldSet" runat="server" Title="Send by E-mail" Collapsed="true" CheckboxToggle="true">
                        <Body>
                            <ext:FormLayout runat="server">
                                <Anchors>
                                    <ext:Anchor Horizontal="100%">
                                        <ext:TextField ID="recipientsTextField" runat="server" FieldLabel="Recipients" AllowBlank="false"
                                        ></ext:TextField>
                                    </ext:Anchor>
                                    <ext:Anchor Horizontal="100%">
                                        <ext:TextArea ID="bodyTextArea" runat="server" FieldLabel="Message Body"></ext:TextArea>
                                    </ext:Anchor>
                                    <ext:Anchor>
                                        <ext:Checkbox ID="maskCheckbox" runat="server" FieldLabel="Mask Matches"></ext:Checkbox>
                                    </ext:Anchor>
                                    <ext:Anchor Horizontal="100%">
                                        <ext:TriggerField ID="scheduleTriggerField" runat="server" EmptyText="Not scheduled"
                                            FieldLabel="Schedule" ReadOnly="True">
                                            <Listeners>
                                                <TriggerClick Fn="Melviza.ExportDialog.showSchedule" />
                                            </Listeners>
                                        </ext:TriggerField>
                                    </ext:Anchor>
                                </Anchors>
                            </ext:FormLayout>
                        </Body>
                    </ext:FieldSet>
                </ext:Anchor>
            </Anchors>
        </ext:FormLayout>
    </Body>
    <Plugins>
        <ext:GenericPlugin InstanceOf="Ext.ux.DefaultButton"></ext:GenericPlugin>
    </Plugins>
    <Buttons>
        <ext:Button ID="okButton" runat="server" Text="Export">
            <AjaxEvents>
                <Click IsUpload="true" OnEvent="OkButtonOnClick" Timeout="<%$ AppSettings:CooliteAjaxTimeout %>"
                    Success="Melviza.ExportDialog.onExportDone(result, true)" Failure="Melviza.ExportDialog.onExportDone(result, false)">
                    <ExtraParams>
                        <ext:Parameter Name="data" Value="Melviza.ExportDialog.getDataInfo()" Mode="Raw" />
                        <ext:Parameter Name="schedule" Value="Melviza.ExportDialog.hasSchedule()" Mode="Raw" />
                    </ExtraParams>
                </Click>
            </AjaxEvents>
            <Listeners>
                <Click Handler="return Melviza.ExportDialog.onBeforeExport()" />
            </Listeners>
        </ext:Button>
        <ext:Button runat="server" Text="Cancel">
            <Listeners>
                <Click Handler="#{dialog}.hide()" />
            </Listeners>
        </ext:Button>
    </Buttons>
</ext:Window>
