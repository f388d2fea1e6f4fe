/*
 * Routes exceptions through Enterprise Library exception policies named in configuration, then
 * rethrows the policy's replacement exception, the original exception or a generic
 * InformationException. Each overload fills in defaults, the Web policy and no failure info, and
 * ends in the four-argument HandleException. HandleApplicationError only logs: it picks the
 * internal log for ApplicationException and the general log otherwise.
 */
using System;
using System.Data.SqlClient;
using Microsoft.Practices.EnterpriseLibrary.ExceptionHandling;

namespace EvneNo
{
    /// <summary>
    /// Provides consolidated exception handling.
    /// </summary>
    public static class ExceptionHelper
    {
        #region Handling types

        // Policies defined the configuration file.
        public const string GeneralPolicyName = "General";
        /// <summary>
        /// These policy names must match the policies defined in the exception handling
        /// configuration.
        /// </summary>
        public const string DataAccessPolicyName = "Data Access";
        public const string WebPolicyName = "Web";

        public const string GenericErrorMessage = "An error ocurred. Please review the application's error log.";

        #endregion Handling types


        #region Methods

        public static void HandleException(Exception ex)
        {
            HandleException(ex, WebPolicyName);
        }

        public static void HandleException(Exception ex, bool throwFailureInfo)
        {
            HandleException(ex, WebPolicyName, throwFailureInfo);
        }

        public static void HandleException(Exception ex, string exceptionPolicy)
        {
            HandleException(ex, exceptionPolicy, false);
        }

        public static void HandleException(Exception ex, string exceptionPolicy, bool throwFailureInfo)
        {
            if (ex == null)
            {
                throw new ArgumentNullException("ex", "ex is null.");
            }

            Exception exposedException;

            // The call returns true when the policy asks for a rethrow, and exposedException then
            // holds any replacement exception the policy produced.
            if (ExceptionPolicy.HandleException(ex, exceptionPolicy, out exposedException))
            {
                // Fault handled.
                if (exposedException == null)
                {
                    // Most likely a selective suppression or the replace policy was used to externalize the exception. 
                    if (ex.GetType() != typeof(SqlException))
                        throw ex;
                }
                else
                {
                    throw exposedException;
                }
                
            }

            // Control reaches here when the policy swallowed the exception, or when a SqlException
            // was not rethrown, so callers can still choose to surface a generic message.
            if (throwFailureInfo)
            {
                throw new InformationException(GenericErrorMessage);
            }
        }



        /// <summary>
        /// Logs an unhandled application error.
        /// </summary>
        /// <param name="ex"></param>
        public static void HandleApplicationError(Exception ex)
        {
            // A null exception is still recorded, as an unknown error, in the internal log.
            if (ex == null)
            {
                LogHelper.CreateInternalLog().LogError("An unknown error occurred.");
                return;
            }


            LogHelper logger;
            if (ex is ApplicationException)
                logger = LogHelper.CreateInternalLog();
            else
                logger = LogHelper.CreateGeneralLog();

            logger.AddExceptionContext(ex);
            logger.LogError("An unhandled exception was thrown.");

        }

        #endregion Methods
    }
}
