<%@ Control Language="VB" AutoEventWireup="false" CodeFile="MatchData.ascx.vb" Inherits="EvneNo.Console.Controls.MatchData" %>
<%@ Register Src="FilterPanel.ascx" TagName="FilterPanel" TagPrefix="uc2" %>
<uc2:FilterPanel runat="server" ID="filterPanel" RequiresNodes="true" />
<ext:Store ID="store" runat="server" ShowWarningOnFailure="false" AutoLoad="false" RemoteSort="true" RemoteGroup="true" OnRefreshData="StoreOnRefreshData" OnBeforeStoreChanged="StoreOnBeforeChanged">
    <AjaxEventConfig Timeout="<%$ AppSettings:CooliteAjaxTimeout %>" />
    <AutoLoadParams>
        <ext:Parameter Name="start" Value="={0}" />
        <ext:Parameter Name="limit" Value="={100}" />
    </AutoLoadParams>
    <BaseParams>
        <ext:Parameter Name="data" Value="$n().Endpoints.getSelectedNodesIds()" Mode="Raw" />
        <ext:Parameter Name="filter" Value="$n().Endpoints.MatchData.getFilterValue()" Mode="Raw" />
    </BaseParams>
    <Proxy>
        <ext:DataSourceProxy />
    </Proxy>
    <Reader>
        <ext:JsonReader ReaderID="Id">
            <Fields>
                <ext:RecordField Name="Timestamp" Type="Date" />
                <ext:RecordField Name="Endpoint" />
                <ext:RecordField Name="FileOwner" />
                <ext:RecordField Name="User" />
                <ext:RecordField Name="Match" />
                <ext:RecordField Name="MatchType" />
                <ext:RecordField Name="Count" />
                <ext:RecordField Name="Location" />
                <ext:RecordField Name="LocationType" />        
                <ext:RecordField Name="ActionName" />
                <ext:RecordField Name="ActionColor" Type="Int" />
                <ext:RecordField Name="MatchTypeId" Type="Int" />                                                
            </Fields>
        </ext:JsonReader>
    </Reader>
    <SortInfo Field="Timestamp" Direction="ASC" />
</ext:Store>
<ext:FitLayout runat="server">
<ext:GridPanel ID="grid" runat="server" StoreID="store" StripeRows="true" Height="100" AutoExpandColumn="Location" Border="false">
    <ColumnModel>
        <Columns>
            <ext:Column DataIndex="Timestamp" Header="Time" Width="120" Sortable="true" Groupable="false">
                <Renderer Fn="Ext.util.Format.DefaultDateRenderer" />
            </ext:Column>
            <ext:Column DataIndex="Endpoint" Header="Endpoint" Sortable="true" Width="75" />
            <ext:Column DataIndex="FileOwner" Header="Owner" Sortable="true" Width="60" />
            <ext:Column DataIndex="User" Header="User" Sortable="true" Width="60" Hidden="true" />
            <ext:Column DataIndex="MatchType" Header="Type" Sortable="true" Width="50" Tooltip="Identity Type">
                <Renderer Fn="Melviza.MatchDataPage.matchTypeIconRenderer" />
            </ext:Column>            
            <ext:Column ColumnID="Match" DataIndex="Match" Header="Match" Sortable="true" Groupable="false" />
            <ext:GroupingSummaryColumn ColumnID="Count" DataIndex="Count" Header="Count" Sortable="true" Align="Right" Width="45" Groupable="false" SummaryType="Sum" />
            <ext:Column ColumnID="Location" DataIndex="Location" Header="Location" Sortable="true" />
            <ext:Column DataIndex="LocationType" Header="Location Type" Sortable="true" />
            <ext:Column DataIndex="ActionName" Header="Last Action" Sortable="true" />

        </Columns>
    </ColumnModel>
    <View >
        <ext:GroupingView runat="server" HideGroupedColumn="true" ForceFit="true" StartCollapsed="false" GroupTextTpl="{text}" EnableRowBody="true">        
            <GetRowClass Fn="Melviza.MatchDataPage.getGridRowClass" />                    
        </ext:GroupingView>
    </View>  
    <Plugins>
        <ext:GenericPlugin InstanceOf="Ext.ux.GridToolTipPlugin" />
        <ext:GenericPlugin InstanceOf="Ext.ux.CustomGroupSummary" />
    </Plugins>
    <SelectionModel>
        <ext:RowSelectionModel />
    </SelectionModel>
    <LoadMask ShowMask="true" />
    <BottomBar>
        <ext:PagingToolbar runat="server" PageSize="100" StoreID="store">
            <Plugins>
                <ext:GenericPlugin InstanceOf="Ext.ux.PageSize" />
            </Plugins>
                           
        </ext:PagingToolbar>
    </BottomBar>
</ext:GridPanel>
</ext:FitLayout>
