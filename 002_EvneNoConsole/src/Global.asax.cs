/*
 * Sets up the web application by bringing the database up to date at startup and sending errors to
 * ExceptionHelper, either directly or from the application-wide error event.
 */
using System;
using EvneNo.Console.Processing.Filtering;
using EvneNo.Server.Data;
using EvneNo.Server.Data.Security;
using EvneNo.Server.Data.Matches;

namespace EvneNo.Console
{
  public partial class Global : System.Web.HttpApplication
  {
    /// <summary>
    /// Static entry point for reporting an exception under the "General" category.
    /// </summary>
    public static void HandleGeneralException(Exception ex)
    {
      ExceptionHelper.HandleException(ex, "General");
    }

    /// <summary>
    /// The three regenerators are passed together so that permissions, membership and match type
    /// names are all set up before the first request.
    /// </summary>
    protected void Application_Start(Object sender, EventArgs e)
    {
      // Make any updates to schema-regenerated tables that are not covered by Regenerator definition (must always be true)
      DataHelper.InitializeDb
      ( 
        PermissionsHelper.GetRegenerator(),
        MembershipHelper.GetRegenerator(),
        MatchTypeNames.GetRegenerator() 
      );

    }

    protected void Session_Start(Object sender, EventArgs e)
    {
    }

    protected void Application_BeginRequest(Object sender, EventArgs e)
    {
    }

    protected void Application_AuthenticateRequest(Object sender, EventArgs e)
    {
    }

    /// <summary>
    /// Catches exceptions that nothing else handled and passes the server's last error on.
    /// </summary>
    protected void Application_Error(Object sender, EventArgs e)
    {
      ExceptionHelper.HandleApplicationError(Server.GetLastError());
    }

    protected void Session_End(Object sender, EventArgs e)
    {
    }

    protected void Application_End(Object sender, EventArgs e)
    {
    }
  }
}
