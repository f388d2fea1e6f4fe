<%@ Control Language="VB" AutoEventWireup="false" Inherits="EvneNo.Console.Controls.SettingsService" %>
<ext:Store runat="server" ID="storeJobs" AutoLoad="false" UseIdConfirmation="true" RefreshAfterSaving="Records" ShowWarningOnFailure="false" OnBeforeStoreChanged="JobsStoreOnBeforeChanged" OnRefreshData="JobsStoreOnRefreshData">
    <Reader>
       <ext:JsonReader ReaderID="Id">
            <Fields>
                <ext:RecordField Name="Timestamp" Type="Date" />
                <ext:RecordField Name="Type" />
                <ext:RecordField Name="Info" />
            </Fields>
        </ext:JsonReader>
    </Reader>
    <SortInfo Field="Timestamp" Direction="ASC" />
</ext:Store>
<ext:Store runat="server" ID="storeSchedules" AutoLoad="false" UseIdConfirmation="true" RefreshAfterSaving="Records" ShowWarningOnFailure="false" OnBeforeStoreChanged="SchedulesStoreOnBeforeChanged" OnRefreshData="SchedulesStoreOnRefreshData">
    <Reader>
       <ext:JsonReader ReaderID="Id">
            <Fields>
                <ext:RecordField Name="Type" />
                <ext:RecordField Name="Info" />
                <ext:RecordField Name="Schedule" />
                <ext:RecordField Name="LastRun" Type="Date" />
            </Fields>
        </ext:JsonReader>
    </Reader>
    <SortInfo Field="Type" Direction="ASC" />
</ext:Store>
<ext:FitLayout runat="server">
            <ext:TabPanel runat="server" DeferredRender="false">
                <Tabs>
                    <ext:Tab runat="server" Title="Queued Jobs">
                        <Body>
                            <ext:FitLayout runat="server">
                                <ext:GridPanel 
                                    ID="gridJobs"
                                    runat="server" 
                                    StoreID="storeJobs" 
                                    StripeRows="true" 
                                    AutoExpandColumn="Info" 
                                    Border="false"
                                >
                                <ColumnModel>
                                    <Columns>
                                        <ext:Column DataIndex="Timestamp" Header="Timestamp" Sortable="true" Width="120">
                                             <Renderer Fn="Ext.util.Format.DefaultDateRenderer" />
                                        </ext:Column>
                                        <ext:Column DataIndex="Type" Header="Job Type" Sortable="true" Width="120" />
                                        <ext:Column ColumnID="Info" DataIndex="Info" Header="Information" Sortable="false" />
                                    </Columns>
                                </ColumnModel>
                                <Plugins>
                                    <ext:GenericPlugin InstanceOf="Ext.ux.GridToolTipPlugin" />
                                </Plugins>
                                <SelectionModel>
                                    <ext:RowSelectionModel />
                                </SelectionModel>
                                <LoadMask ShowMask="true" />
                                <SaveMask ShowMask="true" />
                                <BottomBar>
                                    <ext:Toolbar runat="server">

                                        
                                    </ext:Toolbar>
                                </BottomBar>
                            </ext:GridPanel>
                            </ext:FitLayout>
                        </Body>
                    </ext:Tab>

                    <ext:Tab runat="server" Title="Schedules">
                        <Body>
                            <ext:FitLayout runat="server">
                                <ext:GridPanel 
                                    ID="gridSchedules"
                                    runat="server" 
                                    StoreID="storeSchedules" 
                                    StripeRows="true" 
                                    AutoExpandColumn="Schedule" 
                                    Border="false"
                                >
                                <ColumnModel>
                                    <Columns>
                                        <ext:Column DataIndex="Type" Header="Job Type" Sortable="true" Width="120" />
                                        <ext:Column DataIndex="Info" Header="Information" Sortable="false" Width="150" />
                                        <ext:Column ColumnID="Schedule" DataIndex="Schedule" Header="Schedule" Sortable="false" />
                                        <ext:Column DataIndex="LastRun" Header="Last Run" Sortable="true" Width="120">
                                             <Renderer Fn="Ext.util.Format.DefaultDateRenderer" />
                                        </ext:Column>
                                    </Columns>
                                </ColumnModel>
                                <Plugins>
                                    <ext:GenericPlugin InstanceOf="Ext.ux.GridToolTipPlugin" />
                                </Plugins>
                                <SelectionModel>
                                    <ext:RowSelectionModel />
                                </SelectionModel>
                                <LoadMask ShowMask="true" />
                                <SaveMask ShowMask="true" />
                                <BottomBar>
                                    <ext:Toolbar runat="server">

                                        
                                    </ext:Toolbar>
                                </BottomBar>
                            </ext:GridPanel>
                            </ext:FitLayout>
                        </Body>
                    </ext:Tab>
                </Tabs>
            </ext:TabPanel>
</ext:FitLayout>
