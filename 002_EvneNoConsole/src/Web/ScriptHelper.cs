using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Text;
using Coolite.Ext.Web;
using EvneNo.Console.Web;
using Newtonsoft.Json;

namespace EvneNo.Web
{
	/// <summary>
	/// Builds the scripts that the pages hand to the client.
	/// </summary>
	public static class ScriptHelper
	{
		public enum EnumScriptType
		{
			/// <summary>
			/// The names with their values, and each value with its name.
			/// </summary>
			Default,

			/// <summary>
			/// The names with their values only (for enums whose values have several names).
			/// </summary>
			TrimIndices
		}

		/// <summary>
		/// Declares the script namespace.
		/// </summary>
		public static readonly string NsScript = string.Format("var {0} = window.{0} || {{}};", ServerConstants.ScriptNs);

		/// <summary>
		/// The timeout of the AJAX requests (appSettings CooliteAjaxTimeout, in milliseconds).
		/// </summary>
		public static string CooliteTimeOutDefinition
		{
			get
			{
				int timeout;
				int.TryParse(ConfigurationManager.AppSettings["CooliteAjaxTimeout"], out timeout);
				return string.Format("{0}.AjaxTimeout = {1};", ServerConstants.ScriptNs, timeout);
			}
		}

		public static string GetEnumScript(string name, Dictionary<string, object> props)
		{
			return string.Format("{0}.{1} = {2};", ServerConstants.ScriptNs, name, JsonConvert.SerializeObject(props));
		}

		public static string GetEnumScript<T>()
		{
			return GetEnumScript<T>(EnumScriptType.Default);
		}

		public static string GetEnumScript<T>(EnumScriptType type)
		{
			var props = new Dictionary<string, object>();
			foreach (string name in Enum.GetNames(typeof(T)))
				props[name] = Convert.ToInt64(Enum.Parse(typeof(T), name));

			if (type == EnumScriptType.Default)
			{
				foreach (T value in Enum.GetValues(typeof(T)))
					props[Convert.ToInt64(value).ToString()] = EnumUtility.GetNameFromValue(value);
			}

			return GetEnumScript(typeof(T).Name, props);
		}

		/// <summary>
		/// Gets the script that calls a method of the client object named by the control's client ID
		/// (or the given script when the ID is null).
		/// </summary>
		public static StringBuilder GetScript(string clientId, string method)
		{
			return GetScript(clientId, method, GetScriptReturnType.None);
		}

		public static StringBuilder GetScript(string clientId, string method, GetScriptReturnType returnType)
		{
			var sb = new StringBuilder();
			if (returnType == GetScriptReturnType.Method)
				sb.Append("return ");
			if (!string.IsNullOrEmpty(clientId))
				sb.Append(clientId).Append('.');
			sb.Append(method);
			if (method.IndexOf('(') < 0)
				sb.Append("()");
			sb.Append(';');
			if (returnType == GetScriptReturnType.False)
				sb.Append("return false;");
			return sb;
		}

		/// <summary>
		/// Hands the script to the page (the script manager renders it, or returns it with the AJAX answer).
		/// </summary>
		public static void Register(StringBuilder script)
		{
			Observable manager = new ScriptManager();
			manager.AddScript(script.ToString());
		}
	}
}
