/*
 * Handles the export dialog's OK request for three grids: match data, log data and reports. The
 * JSON parameters name the grid, and that choice fixes the source name, the title and the grid
 * state object that WebExportConfig uses to build the export. When the e-mail section is
 * collapsed, the file is written straight into the HTTP response. Otherwise the export is mailed
 * at once or, when a schedule stored in the session was requested, queued as a scheduled job. When
 * ExportReport returns false, the failure is logged and reported as a generic error.
 */
using System;
using System.Net.Mail;
using EvneNo.Console.Processing.EndpointsData;
using EvneNo.Console.Processing.Reports;
using EvneNo.Console.Web;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Export;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.Security;
using EvneNo.Web;
using Ext = Coolite.Ext;

namespace EvneNo.Console.Dialogs
{
    public partial class ExportDialog : System.Web.UI.UserControl
    {
        protected void Page_Load(object sender, EventArgs e)
        {

        }

        protected void OkButtonOnClick(object sender, Ext.Web.AjaxEventArgs e)
        {
            try
            {
                var data = e.ExtraParams["data"];
                // The "ExportSchedule" session value is used only when the schedule flag is
                // "true". A null schedule means the e-mail is sent immediately.
                var schedule = bool.Parse( e.ExtraParams["schedule"] ) ? Session["ExportSchedule"] as ServiceSchedule : null;

                // On success the handler returns here. Empty data or a false result falls through
                // to logging.
                if ( !string.IsNullOrEmpty( data ) && ExportReport( WebExportParams.FromJson( data ), schedule, e.ExtraParamsResponse ) )
                    return;

                LogHelper log = LogHelper.CreateInternalLog();
                log.Context.Add( "Request Parameters: ", data ?? string.Empty );
                log.LogError( "Export was not successful." );
                throw new InformationException( "An error ocurred. Please review the application's error log." );
            }
            catch( Exception ex )
            {
                // Response.End in the download callback finishes the request by raising
                // ThreadAbortException. This is the normal end of a file download, so it is not
                // reported as an error.
                if ( ex is System.Threading.ThreadAbortException )
                    return; // Don't log this as exception. End the whole processing.

                CooliteHelper.HandleException( ex, e );
            }
        }

        private const string GridMatchDataID = "matchDataControl_grid";
        private const string GridLogDataID = "logDataControl_grid";
        private const string GridReportsID = "reportsControl_grid";

        private bool ExportReport( WebExportParams param, ServiceSchedule schedule, Ext.Web.ParameterCollection responseParameters )
        {
            if ( param == null )
                return false;

            string sourceName;
            DataGridState state = null;
            WebExportConfig config = new WebExportConfig();
            
            using ( DataHelper db = new DataHelper() )
            {
                if( param.ExportId.Equals( GridMatchDataID ) ) // --- Match data ---
                {
                    sourceName = "MatchData";

                    // Construct the state object
                    state = new MatchesGridState() { MaskData = maskCheckbox.Checked };

                    // Add extra export information
                    config.Title = "Match Data Export";
                }
                else if( param.ExportId.Equals( GridLogDataID ) ) // --- Log data ---
                {
                    sourceName = "LogData";

                    // Construct the state object
                    state = new LogsGridState();

                    // Add export information
                    config.Title = "Log Data Export";
                }
                else if( param.ExportId.Equals( GridReportsID ) ) // --- Reports ---
                {
                    // Report exports carry exactly three entries: the report node data, a chart
                    // flag and a grid flag.
                    if( param.Data.Count != 3 )
                        throw new ApplicationException( "Unexpected report export data." );

                    sourceName = "Report";

                    ReportNodeData nodeData = new ReportNodeData( param.Data[0] );

                    // The flags must equal "True" exactly. Chart and grid are independent; with
                    // the grid flag false, state stays null and no state is applied to the config.
                    if( param.Data[1].Equals( bool.TrueString ) ) // --- Chart ---
                    {
                        ReportInfo info = ReportsCache.CreateReportInfo( db, nodeData, param.Filter );

                        config.SqlChart = info.Sql.ToString();
                        config.ChartStyle = info.Style;
                        config.Title = info.Title;
                    }

                    if( param.Data[2].Equals( bool.TrueString ) ) // --- Grid ---
                    {
                        var gridState = EndpointsControlsHandler.CreateReportsGridState( db, nodeData, param.Filter );
                        gridState.MaskData = maskCheckbox.Checked;
                        state = gridState;
                    }
                }
                else
                    throw new ApplicationException( "Unrecognized grid ID." );

                // Create can reject the parameters, and a false result turns into the generic
                // error message.
                if ( !config.Create( param, sourceName, state ) )
                    return false;

                // The extra config update runs only for PDF output and only when a grid state
                // exists.
                if ( state != null && config.Format == OutputFormat.PDF )
                    state.UpdateExportConfig( db, config );
            }

            if ( emailFieldSet.Collapsed ) // Regular export to a file
            {
                // For a download, the headers and the whole buffer are written and then
                // Response.End is called. If writing fails, the error is handled and the response
                // is closed without calling Response.End.
                return config.Export( ( exporter, stream ) =>
                {
                    try
                    {
                        Response.Clear();
                        Response.ContentType = exporter.ContentType;
                        Response.StatusCode = 200;
                        Response.AddHeader( "Content-Disposition", string.Format( "attachment; filename={0}", config.GetFileName( exporter ) ) );
                        Response.AddHeader( "Content-Length", stream.Length.ToString() );
                        Response.BinaryWrite( stream.ToArray() );
                    }
                    catch( Exception ex )
                    {
                        Global.HandleGeneralException( ex );
                        Response.Clear();
                        Response.Close();
                        return; // Don't continue.
                    }

                    Response.End();
                } );
            }

            // Export by e-mail!
            string mailRecipient = recipientsTextField.Text.Trim();
            MailAddressCollection recipients = new MailAddressCollection();
            try
            {
                recipients.Add( mailRecipient );
            }
            catch( Exception )
            {
                throw new InformationException( "E-mail in the recipients field has an invalid format. Separate multiple e-mails with a comma character" );
            }

            string mailMessage = bodyTextArea.Text;

            if( schedule == null )
                return config.SendByEmail( mailRecipient, mailMessage );

            // Scheduling requires its own permission, which is checked only on this path.
            WebHelper.Authorization.Verify( Permission.WebConsoleExportScheduling );

            ServicesHelper.Schedule<ExportReportContract>( new ExportReportContract( config ) { MailRecipients = mailRecipient, MailBody = mailMessage }, schedule );

            // "Schedule" set to "1" tells the client that the export was queued instead of sent.
            responseParameters["Schedule"] = "1";

            return true;
        }
    }
}
