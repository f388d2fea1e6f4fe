<%@ Control Language="VB" AutoEventWireup="false" Inherits="EvneNo.Console.Controls.Summary" CodeBehind="Summary.ascx.vb" %>

<ext:Store 
runat="server"
ID="store1">
	<AjaxEventConfig Timeout="<%$ AppSettings:CooliteAjaxTimeout %>" />
	
	<Reader>
		<ext:JsonReader>
			<Fields>
				<ext:RecordField Name="FactName">
				</ext:RecordField>
				<ext:RecordField Name="FactValue">
				</ext:RecordField>
			</Fields>
		</ext:JsonReader>
	</Reader>
</ext:Store>
<ext:Store 
runat="server"
ID="store2">
	<AjaxEventConfig Timeout="<%$ AppSettings:CooliteAjaxTimeout %>" />
	
	<Reader>
		<ext:JsonReader>
			<Fields>
				<ext:RecordField Name="FactName">
				</ext:RecordField>
				<ext:RecordField Type="Date" Name="FactValue">
				</ext:RecordField>
			</Fields>
		</ext:JsonReader>
	</Reader>
</ext:Store>
<ext:FitLayout runat="server">
	<Items>
		<ext:Portal runat="server" Border="false">
			<Body>
			<ext:ColumnLayout runat="server">
				<Columns>
					<ext:LayoutColumn ColumnWidth=".50">
						<Items>
							<ext:PortalColumn runat="server" StyleSpec="padding:8px 0 8px 8px">
								<Body>
							<ext:AnchorLayout runat="server">
								<Anchors>
									<ext:Anchor>
										<Items>
											<ext:Portlet 
	Title="Statistics"
	runat="server"
	Hidden="True"
	ID="portletGrid1"
	BodyStyle="padding:0">
												<Body>
											<ext:FitLayout runat="server">
												<Items>
													<ext:GridPanel 
	runat="server"
	ID="grid1"   
	StoreID="store1"
	StripeRows="true"
	TrackMouseOver="true" 
	AutoWidth="true"
	Height="148"
	HideHeaders="true"
	Border="false"
	AutoExpandColumn="FactName"
	EnableHdMenu="false"
	BodyStyle="padding:0"
	AutoScroll="false">
														<ColumnModel runat="server">
															<Columns>
																<ext:Column ColumnID="FactName" DataIndex="FactName" Header="Name"/>
																<ext:Column DataIndex="FactValue" Header="Value" Width="45" Align="Left"/>
															</Columns>
														</ColumnModel>
														<SelectionModel>
															<ext:RowSelectionModel runat="server" SingleSelect="true" />
														</SelectionModel>
														<View>
															<ext:GridView runat="server" ForceFit="True" ScrollOffset="0" />
														</View>
													</ext:GridPanel>
												</Items>
											</ext:FitLayout>
										</Body>
											</ext:Portlet>
										</Items>
									</ext:Anchor>
									<ext:Anchor>
										<Items>
											<ext:Portlet 
	Hidden="True" 
	Title="Identity Match Types" 
	runat="server" 
	ID="portletChart"
	BodyStyle="padding:0">
												<Body>
											<ext:Panel runat="server" Border="false" BodyStyle="padding:0" ID="chartWrapper">
												<Body>
													<div id="summaryChartContent">
													</div>
												</Body>
											</ext:Panel>
										</Body>
											</ext:Portlet>
										</Items>
									</ext:Anchor>
								</Anchors>
							</ext:AnchorLayout>
						</Body>
							</ext:PortalColumn>
						</Items>
					</ext:LayoutColumn>
					<ext:LayoutColumn ColumnWidth=".50">
						<Items>
							<ext:PortalColumn runat="server" StyleSpec="padding:8px 8px 8px 8px">
								<Body>
							<ext:AnchorLayout runat="server">
								<Anchors>
									<ext:Anchor>
										<Items>
											<ext:Portlet 
	Hidden="True" 
	Title="Last Searched Time" 
	runat="server" 
	ID="portletGrid2" 
	BodyStyle="padding:0">
												<Body>
											<ext:FitLayout runat="server">
												<Items>
													<ext:GridPanel 
	runat="server"
	ID="grid2"   
	StoreID="store2"
	StripeRows="true"
	TrackMouseOver="true" 
	AutoWidth="true"
	HideHeaders="false"
	Border="false"
	AutoExpandColumn="FactName"
	AutoScroll="true"
	EnableHdMenu="false"
	AutoHeight="false"
	BodyStyle="padding:0">
														<ColumnModel runat="server">
															<Columns>
																<ext:Column ColumnID="FactName" DataIndex="FactName" Header="Endpoint Name" Width="50" Sortable="true" />
																<ext:Column DataIndex="FactValue" Header="Last Searched" Width="150" Sortable="true" Align="Right">
																	<Renderer Fn="Ext.util.Format.DefaultDateRenderer" />
																</ext:Column>
															</Columns>
														</ColumnModel>
														<SelectionModel>
															<ext:RowSelectionModel runat="server" SingleSelect="true" />
														</SelectionModel>
													</ext:GridPanel>
												</Items>
											</ext:FitLayout>
										</Body>
											</ext:Portlet>
										</Items>
									</ext:Anchor>
								</Anchors>
							</ext:AnchorLayout>
						</Body>
							</ext:PortalColumn>
						</Items>
					</ext:LayoutColumn>
				</Columns>
			</ext:ColumnLayout>
		</Body>
		</ext:Portal>
	</Items>
</ext:FitLayout>
