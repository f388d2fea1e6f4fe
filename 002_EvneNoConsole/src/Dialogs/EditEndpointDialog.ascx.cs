/*
 * Loads and edits an endpoint's name and its IP and MAC address lists. Before the dialog opens,
 * the endpoint is read under a snapshot transaction and its sorted addresses are bound to two
 * stores. On OK, the texts of the items selected in two multiselects go to EditEndpoint. Within
 * one transaction, EditEndpoint compares the stored addresses with the submitted ones: it keeps
 * matches, deletes stored rows nobody selected, and inserts submitted addresses that have no
 * stored match. IP changes also refresh IP-based tags and flag the endpoint for policy
 * recalculation. A rename tells the client to reload.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using EvneNo.Server.Data;
using EvneNo.Server.Data.SqlBuilder;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Tags;
using EvneNo.Console.Web;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Server.Data.Security;
using EvneNo.Web;
using Ext = Coolite.Ext;

namespace EvneNo.Console.Dialogs
{
    public partial class EditEndpointDialog : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Load addresses associated with an endpoint with the given ID.
        /// </summary>
        private static EndpointDataNode GetEndpointInfo( int id )
        {
            // This overload opens its own connection. The snapshot transaction lets the name, IP
            // and MAC queries below all see one consistent state.
            using( DataHelper db = new DataHelper() )
            {
                db.BeginTransaction( System.Data.IsolationLevel.Snapshot );
                EndpointDataNode node = GetEndpointInfo( db, id );
                db.CommitTransaction();
                return node;
            }
        }

        /// <summary>
        /// Load addresses associated with an endpoint with the given ID.
        /// </summary>
        private static EndpointDataNode GetEndpointInfo( DataHelper db, int id )
        {
            SqlSelect sql = new SqlSelect( DbSchema.Endpoints );
            sql.AddField( DbSchema.Endpoints.Name );
            sql.Where.Add( DbSchema.Endpoints.Id, SqlComparisonOperator.Equals, id );

            EndpointDataNode node;

            using( var reader = new RowReader( sql, System.Data.CommandBehavior.SingleRow, db ) )
            {
                // An unknown ID gives null, which DialogOnBeforeShow reports as an Ajax failure.
                if( !reader.Read() )
                    return null;

                node = new EndpointDataNode( id, reader.GetString( 0 ) );
            }

            // Addresses are stored as bytes and converted to text here. Each keeps its row ID in
            // First, which EditEndpoint later uses to delete rows that are no longer wanted.
            node.IPs.AddRange(
                from pair in EndpointsDataHandler.SelectIps( db, id ) select new IntStringPair( pair.First, ConversionHelper.IPAddressToString( pair.Second ) ) );

            node.Macs.AddRange(
                from pair in EndpointsDataHandler.SelectMacs( db, id ) select new IntStringPair( pair.First, ConversionHelper.MacAddressToString( pair.Second ) ) );

            return node;
        }

        /// <param name="nameChanged">
        /// Indicates if the endpoint's name was changed. This is because when the name changes, the tag cache must be reloaded (due to {name+X} tags).
        /// </param>
        internal static bool EditEndpoint( int id, string newName, List<string> ips, List<string> macs, out bool nameChanged )
        {
            nameChanged = false;

            // The submitted strings are converted to byte arrays before any database work starts.
            List<byte[]> ipsToAdd = EndpointsDataHandler.ParseIps( ips );
            List<byte[]> macsToAdd = EndpointsDataHandler.ParseMacs( macs );

            using( DataHelper db = new DataHelper() )
            {
                db.BeginTransaction();

                // The current state is read inside the same transaction that applies the changes,
                // so the comparison runs against the rows being modified.
                EndpointDataNode data = GetEndpointInfo( db, id );

                // Change the endpoint's name
                newName = newName.Trim();
                // The comparison of the trimmed name is case-sensitive, so changing only letter
                // case, such as "pc1" to "PC1", still counts as a rename and updates the row.
                if( string.Compare( newName, data.Name ) != 0 )
                {
                    nameChanged = true;

                    SqlUpdate sqlU = new SqlUpdate( DbSchema.Endpoints );
                    sqlU.AddField( DbSchema.Endpoints.Name, newName );
                    sqlU.Where.Add( DbSchema.Endpoints.Id, SqlComparisonOperator.Equals, id );
                    
                    db.ExecuteNonQuery( sqlU );
                }

                // Check for the existing IPs if they were changed
                List<int> ipIdsToRemove = new List<int>();
                foreach( IntStringPair ipPair in data.IPs )
                {
                    // Stored text is parsed back to bytes so that stored and submitted addresses
                    // are compared as bytes, independent of how they were formatted.
                    byte[] ipAddress = ConversionHelper.ParseIPAddress( ipPair.Second );
                    if( ipAddress == null )
                        throw new ApplicationException( "The IP address could not be parsed." );

                    // Find the existing data in the new IP set
                    bool found = false;
                    // Example: stored IPs A and B, submitted B and C. B matches and is removed
                    // from ipsToAdd. A matches nothing, so its row ID goes to ipIdsToRemove. After
                    // the loop, ipsToAdd holds only C. Because of RemoveAt and break, each
                    // submitted entry can be matched by at most one stored row.
                    for( int h = 0; h < ipsToAdd.Count; h++ )
                        if( ipsToAdd[h].Compare( ipAddress ) )
                        {
                            // When the data was located, remove it from newIps list to indicate that the value already exists in the database.
                            // When we're done with the iteration, the list will contain new addresses that must be inserted.
                            ipsToAdd.RemoveAt( h );
                            found = true;
                            break;
                        }

                    // If the data was not found, remove the current IP from the database because it's not used anymore
                    if( !found )
                        ipIdsToRemove.Add( ipPair.First );
                }

                // Check for the existing MAC addresses if they were changed
                List<int> macIdsToRemove = new List<int>();
                foreach( IntStringPair macPair in data.Macs )
                {
                    byte[] macAddress = ConversionHelper.ParseMacAddress( macPair.Second );

                    if( macAddress == null )
                        throw new ApplicationException( "The MAC address could not be parsed." );

                    // Find the existing data in the new MAC address set
                    bool found = false;
                    // MACs use the same matching as IPs: a matched entry leaves macsToAdd, and an
                    // unmatched stored row is queued for deletion by its ID.
                    for( int h = 0; h < macsToAdd.Count; h++ )
                        if( macsToAdd[h].Compare( macAddress ) )
                        {
                            macsToAdd.RemoveAt( h );
                            found = true;
                            break;
                        }

                    if( !found )
                        macIdsToRemove.Add( macPair.First );
                }

                // Insert new IPs
                EndpointsDataHandler.InsertIps( db, id, ipsToAdd );

                // Delete missing IPs
                if( ipIdsToRemove.Count > 0 )
                {
                    // All queued rows are removed in a single statement with an IN list. The
                    // statement is skipped when nothing is queued, which avoids an empty IN list.
                    SqlDelete sqlD = new SqlDelete( DbSchema.EndpointsIps );
                    sqlD.Where.Add( DbSchema.EndpointsIps.Id, SqlComparisonOperator.In, ValueMode.None, ipIdsToRemove );
                    db.ExecuteNonQuery( sqlD );
                }

                // Insert new MAC addresses
                EndpointsDataHandler.InsertMacs( db, id, macsToAdd );

                // Delete missing MAC addresses
                if( macIdsToRemove.Count > 0 )
                {
                    SqlDelete sqlD = new SqlDelete( DbSchema.EndpointsMacs );
                    sqlD.Where.Add( DbSchema.EndpointsMacs.Id, SqlComparisonOperator.In, ValueMode.None, macIdsToRemove );
                    db.ExecuteNonQuery( sqlD );
                }

                // Only IP inserts or deletions trigger the tag update and policy recalculation.
                // Renames and MAC-only edits do not.
                if( ipsToAdd.Count > 0 || ipIdsToRemove.Count > 0 )
                {
                    TagProcessor tagProcessor = new TagProcessor( db );
                    tagProcessor.UpdateEndpointInIPTags( id );
                    PolicyRecalculationHandler.SetPolicyRecalculation( db, id );
                }

                // Nothing is committed before this point, so the rename, inserts, deletes and tag
                // work all stay inside the single transaction.
                db.CommitTransaction();
                // The method returns true whenever it gets this far; failures reach the caller as
                // exceptions.
                return true;
            }
        }

        /// <summary>
        /// Load the endpoint's name and addresses before the dialog is shown.
        /// </summary>
        protected void DialogOnBeforeShow(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                // The entry fields are cleared so that text typed during an earlier opening of the
                // dialog does not reappear.
                ipTextField.Text = macTextField.Text = string.Empty;

                WebHelper.Authorization.Verify( Permission.EndpointEditing );

                EndpointDataNode node = GetEndpointInfo( UIHelper.GetEndpointId( e ) );

                if( node == null )
                {
                    CooliteHelper.SetAjaxFailure( e );
                    return;
                }
                
                // Sorts case-insensitively by address text. The same comparison is reused for MACs
                // because both lists hold IntStringPair items.
                Comparison<IntStringPair> ipComparison = (p1, p2) => string.Compare( p1.Second, p2.Second, true );
                node.IPs.Sort( ipComparison );
                node.Macs.Sort( ipComparison );

                // Each store row gets Name set to the address text and Value set to its position
                // after sorting. OkButtonOnClick reads back only the item texts.
                Action<Ext.Web.Store, List<IntStringPair>> loadList = ( store, list ) =>
                {
                    List<object> dataSource = new List<object>();

                    for( int i = 0; i < list.Count; i++ )
                        dataSource.Add( new { Name = list[i].Second, Value = i } );

                    store.DataSource = dataSource;
                    store.DataBind();
                };

                loadList( ipsStore, node.IPs );
                loadList( macsStore, node.Macs );
                
                nameTextField.Text = node.Name;
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }

        protected void OkButtonOnClick(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                WebHelper.Authorization.Verify( Permission.EndpointEditing );

                Func<Ext.Web.MultiSelect, List<string>> getSelection = ( control ) =>
                {
                    List<string> list = new List<string>();

                    foreach( var item in control.SelectedItems )
                        list.Add( item.Text );

                    return list;
                };

                bool nameChanged;

                // Only the selected items' texts become the new address lists, so any address left
                // unselected is deleted by EditEndpoint.
                if( !EditEndpoint( UIHelper.GetEndpointId( e ), nameTextField.Text, getSelection( ipsMultiSelect ), getSelection( macsMultiSelect ), out nameChanged ) )
                    CooliteHelper.SetAjaxFailure( e );
                else
                {
                    // The reload flag is sent only when EditEndpoint reports a changed name.
                    if( nameChanged )
                        e.ExtraParamsResponse["reload"] = "1";
                }
            }
            catch( Exception ex )
            {
                CooliteHelper.HandleException( ex, e );
            }
        }
    }
}
