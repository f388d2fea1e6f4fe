/*
 * Offers shared helpers for web pages and controls. They keep the authorization object and both
 * settings objects cached per session, tell whether an async postback came from inside a given
 * panel or control, check a type for repeated public static member names, and resolve paths under
 * App_Data. The cached objects are loaded on first access and reused for the rest of the session.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using EvneNo.Console.Processing;
using EvneNo.Server.Data.ServiceJobs;
using EvneNo.Server.Data.Processing;
using EvneNo.Server.Data.Security;

namespace EvneNo.Console.Web
{
    public static class WebHelper
    {
        public const string ContentTypeJson = "text/json";

        /// <summary>
        /// Without an HTTP context a new unstored Authorization is returned. Otherwise the one kept
        /// in session under "Permissions" is used and created if absent; forceRefresh invalidates
        /// only an existing object, never a new one.
        /// </summary>
        public static Authorization GetAuthorization(Boolean forceRefresh) {
            var context = HttpContext.Current;
            if (context == null) {
                return new Authorization();
            }

            var session = context.Session;
            var auth = session["Permissions"] as Authorization;
            if (auth == null) {
                auth = new Authorization();
                session["Permissions"] = auth;
            }
            else if (forceRefresh) {
                auth.Invalidate();
            }

            return auth;
        }

        public static Authorization Authorization => GetAuthorization(false);

        public static Boolean CheckAsyncPostBack(params UpdatePanel[] panels) {
            return CheckAsyncPostBack(null, panels);
        }

        /// <summary>
        /// Throws on the first name that appears twice among the type's public static members.
        /// </summary>
        internal static void ValidateUniqueKeys(Type keysType) {
            var takenKeys = new List<string>();
            foreach (var field in keysType.GetMembers(BindingFlags.Public | BindingFlags.Static | BindingFlags.GetField)) {
                if (takenKeys.Contains(field.Name)) {
                    throw new ApplicationException($"The keys in the '{keysType.Name}' type are not unique.");
                }

                takenKeys.Add(field.Name);
            }
        }

        /// <summary>
        /// The script manager and source element id come from the first panel; not being in an
        /// async postback, or having an empty source id, gives false at once.
        /// </summary>
        public static Boolean CheckAsyncPostBack(Control container, params UpdatePanel[] panels) {
            String id = null;

            foreach (var panel in panels) {
                if (id == null) {
                    var manager = ScriptManager.GetCurrent(panel.Page);
                    if (!manager.IsInAsyncPostBack) {
                        return false;
                    }

                    id = manager.AsyncPostBackSourceElementID;
                    if (String.IsNullOrEmpty(id)) {
                        return false;
                    }
                }

                // A container, when given, replaces each panel's own UniqueID as the prefix to
                // test.
                var containerId = container == null ? panel.UniqueID : container.UniqueID;
                if (!id.StartsWith(containerId)) {
                    continue;
                }

                // The match must end at the prefix or at a '$' separator: with container
                // "ctl00$Panel1", the source "ctl00$Panel1$btn" matches, while "ctl00$Panel10"
                // does not.
                if (id.Length <= containerId.Length || id[containerId.Length] == '$') {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Read once per session through ProfileSettings.Read and then served from session state
        /// under "Settings".
        /// </summary>
        public static ProfileSettings Settings
        {
            get {
                var session = HttpContext.Current.Session;
                var settings = session["Settings"] as ProfileSettings;
                if (settings == null) {
                    settings = ProfileSettings.Read();
                    session["Settings"] = settings;
                }

                return settings;
            }
        }

        /// <summary>
        /// Loaded on first access per session and kept under "GlobalSettings", like Settings.
        /// </summary>
        public static GlobalSettings GlobalSettings
        {
            get {
                var session = HttpContext.Current.Session;
                var settings = session["GlobalSettings"] as GlobalSettings;
                if (settings == null) {
                    settings = GlobalSettings.Read();
                    session["GlobalSettings"] = settings;
                }

                return settings;
            }
        }

        /// <summary>
        /// Maps the name under ~/App_Data and throws FileNotFoundException if no file exists there,
        /// so callers get only paths to files that exist.
        /// </summary>
        public static String GetDataFilePath(String file) {
            var path = HttpContext.Current.Server.MapPath($"~/App_Data/{file}");
            if (!System.IO.File.Exists(path)) {
                throw new System.IO.FileNotFoundException("The file in the data folder could not be found", file);
            }

            return path;
        }
    }
}
