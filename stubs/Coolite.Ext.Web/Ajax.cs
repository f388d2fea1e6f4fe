// Stand-in for Coolite.Ext.Web (Coolite Toolkit, not served): the AJAX side. The protocol is described in PROTOCOL.md.
// A POST carrying a non-empty __EVENTARGUMENT or an __AjaxMethod field is an AJAX request: the page lifecycle runs as
// usual (posted fields reach the controls, Page_Load, the handlers) and the page then renders a JSON answer instead of HTML.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Web.UI;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Coolite.Ext.Web
{
    public static class Ext
    {
        public static bool IsAjaxRequest
        {
            get { return AjaxRequest.IsAjax(HttpContext.Current); }
        }
    }

    /// <summary>The answer of one AJAX request, kept in HttpContext.Items.</summary>
    internal class AjaxRequest
    {
        private static readonly object Key = typeof(AjaxRequest);

        public readonly List<string> Scripts = new List<string>();
        public bool Success = true;
        public string ErrorMessage;
        public ParameterCollection ExtraParamsResponse;
        public object Data;
        public int? Total;
        private bool hooked;

        public static bool IsAjax(HttpContext context)
        {
            if (context == null || context.Request.HttpMethod != "POST")
            {
                return false;
            }
            return !String.IsNullOrEmpty(context.Request.Form["__EVENTARGUMENT"]) || context.Request.Form["__AjaxMethod"] != null;
        }

        public static AjaxRequest Current
        {
            get
            {
                HttpContext context = HttpContext.Current;
                if (context == null)
                {
                    return null;
                }
                AjaxRequest request = (AjaxRequest)context.Items[Key];
                if (request == null)
                {
                    context.Items[Key] = request = new AjaxRequest();
                }
                return request;
            }
        }

        public static void AddScript(string script)
        {
            AjaxRequest request = Current;
            if (request != null)
            {
                request.Scripts.Add(script);
            }
        }

        /// <summary>On an AJAX request, has the page call AjaxMethods after its postback events and render the answer.</summary>
        public static void Hook(Page page)
        {
            AjaxRequest request = Current;
            if (page == null || request == null || request.hooked || !IsAjax(HttpContext.Current))
            {
                return;
            }
            request.hooked = true;
            page.LoadComplete += delegate { request.CallAjaxMethod(page); };
            page.PreRenderComplete += delegate { page.SetRenderMethodDelegate(request.Render); };
            page.Error += delegate
            {
                request.Fail(page.Server.GetLastError());
                page.Server.ClearError();
                page.Response.Clear();
                request.Render(new HtmlTextWriter(page.Response.Output), page);
            };
        }

        public void Fail(Exception ex)
        {
            while (ex is HttpUnhandledException || ex is TargetInvocationException)
            {
                ex = ex.InnerException;
            }
            this.Success = false;
            this.ErrorMessage = ex.Message;
        }

        /// <summary>Runs a handler; an exception becomes the answer's error.</summary>
        public void Run(Action handler)
        {
            try
            {
                handler();
            }
            catch (System.Threading.ThreadAbortException) when (HttpContext.Current.Response.RedirectLocation != null)
            {
                // A redirect that ends the response (e.g. to the login page) is answered as its script.
                System.Threading.Thread.ResetAbort();
            }
            catch (Exception ex)
            {
                this.Fail(ex);
            }
        }

        public void Take(AjaxEventArgs e)
        {
            this.Success &= e.Success;
            this.ErrorMessage = this.ErrorMessage ?? e.ErrorMessage;
            this.ExtraParamsResponse = e.ExtraParamsResponse;
        }

        private void CallAjaxMethod(Page page)
        {
            string name = page.Request.Form["__AjaxMethod"];
            if (name == null)
            {
                return;
            }
            int dot = name.LastIndexOf('.');
            Control target = FindProxy(page, dot < 0 ? "Page" : name.Substring(0, dot));
            MethodInfo method = target == null ? null : target.GetType().GetMethods(BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static)
                .FirstOrDefault(m => m.Name == name.Substring(dot + 1) && m.IsDefined(typeof(AjaxMethodAttribute), true));
            if (method == null)
            {
                this.Fail(new HttpException(404, "The AjaxMethod " + name + " was not found."));
                return;
            }
            this.Run(delegate
            {
                ParameterInfo[] parameters = method.GetParameters();
                JToken args = JToken.Parse(page.Request.Form["args"] ?? "[]");
                object[] values = new object[parameters.Length];
                for (int i = 0; i < parameters.Length; i++)
                {
                    JToken arg = args is JArray ? (i < ((JArray)args).Count ? args[i] : null) : args[parameters[i].Name];
                    values[i] = arg == null || arg.Type == JTokenType.Null ? null : arg.ToObject(parameters[i].ParameterType);
                }
                this.Data = method.Invoke(method.IsStatic ? null : target, values);
            });
        }

        /// <summary>The page is the proxy "Page"; a control is named by its AjaxMethodProxyID alias, else by its ID.</summary>
        private static Control FindProxy(Control control, string proxy)
        {
            AjaxMethodProxyIDAttribute attribute = (AjaxMethodProxyIDAttribute)Attribute.GetCustomAttribute(control.GetType(), typeof(AjaxMethodProxyIDAttribute));
            string name = control is Page ? "Page" : attribute != null && attribute.Alias != null ? attribute.Alias : control.ID;
            if (name == proxy)
            {
                return control;
            }
            foreach (Control child in control.Controls)
            {
                Control found = FindProxy(child, proxy);
                if (found != null)
                {
                    return found;
                }
            }
            return null;
        }

        private void Render(HtmlTextWriter writer, Control page)
        {
            HttpResponse response = HttpContext.Current.Response;
            // A handler that answered with a type of its own (a download that it ended) keeps its answer.
            if (response.ContentType != "text/html")
            {
                return;
            }
            if (response.RedirectLocation != null)
            {
                this.Scripts.Add("window.location=" + JsonConvert.ToString(response.RedirectLocation) + ";");
                response.ClearContent();
                response.RedirectLocation = null;
                response.StatusCode = 200;
            }
            response.ContentType = "application/json";
            JObject answer = new JObject();
            answer["success"] = this.Success;
            answer["errorMessage"] = this.ErrorMessage;
            answer["extraParamsResponse"] = this.ExtraParamsResponse == null ? null : this.ExtraParamsResponse.ToJson();
            answer["data"] = this.Data == null ? null : this.Data as JToken ?? JToken.FromObject(this.Data);
            answer["total"] = this.Total;
            answer["scripts"] = new JArray(this.Scripts);
            writer.Write(answer.ToString(Formatting.None));
        }
    }

    /// <summary>
    /// In this stub Mode changes nothing, since neither Parse nor ToJson reads it. In Coolite, a
    /// Raw parameter's value is a JavaScript expression evaluated on the client instead of a quoted
    /// string.
    /// </summary>
    public enum ParameterMode
    {
        Value,
        Raw
    }

    public class Parameter
    {
        public Parameter()
        {
        }

        public Parameter(string name, string value)
            : this(name, value, ParameterMode.Value)
        {
        }

        public Parameter(string name, string value, ParameterMode mode)
        {
            this.Name = name;
            this.Value = value;
            this.Mode = mode;
        }

        public string Name { get; set; }

        public string Value { get; set; }

        public ParameterMode Mode { get; set; }
    }

    public class ParameterCollection : Collection<Parameter>
    {
        /// <summary>Reads a posted JSON object: strings as they are, other values as their JSON text.</summary>
        internal static ParameterCollection Parse(string json)
        {
            ParameterCollection parameters = new ParameterCollection();
            if (!String.IsNullOrEmpty(json))
            {
                foreach (JProperty property in JObject.Parse(json).Properties())
                {
                    JToken value = property.Value;
                    parameters.Add(new Parameter(property.Name, value.Type == JTokenType.Null ? null
                        : value.Type == JTokenType.String ? (string)value : value.ToString(Formatting.None)));
                }
            }
            return parameters;
        }

        public string this[string name]
        {
            get
            {
                Parameter parameter = this.FirstOrDefault(p => p.Name == name);
                return parameter == null ? null : parameter.Value;
            }
            set
            {
                Parameter parameter = this.FirstOrDefault(p => p.Name == name);
                if (parameter == null)
                {
                    this.Add(new Parameter(name, value));
                }
                else
                {
                    parameter.Value = value;
                }
            }
        }

        internal JObject ToJson()
        {
            JObject json = new JObject();
            foreach (Parameter parameter in this)
            {
                json[parameter.Name] = parameter.Value;
            }
            return json;
        }
    }

    public class AjaxEventArgs : EventArgs
    {
        public AjaxEventArgs(ParameterCollection extraParams)
        {
            this.ExtraParams = extraParams;
            this.ExtraParamsResponse = new ParameterCollection();
            this.Success = true;
        }

        public ParameterCollection ExtraParams { get; private set; }

        public ParameterCollection ExtraParamsResponse { get; private set; }

        public bool Success { get; set; }

        public string ErrorMessage { get; set; }
    }

    [AttributeUsage(AttributeTargets.Method)]
    public class AjaxMethodAttribute : Attribute
    {
    }

    public enum AjaxMethodProxyIDMode
    {
        None,
        Alias,
        IdAliasOnly,
        Explicit,
        ExplicitThenStatic,
        Static
    }

    [AttributeUsage(AttributeTargets.Class)]
    public class AjaxMethodProxyIDAttribute : Attribute
    {
        public string Alias { get; set; }

        public AjaxMethodProxyIDMode IDMode { get; set; }
    }

    /// <summary>Marks a property that goes into the client config (for tree nodes: into their JSON).</summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class ClientConfigAttribute : Attribute
    {
    }

    public enum MaskTarget
    {
        Page,
        Parent,
        CustomTarget
    }

    /// <summary>
    /// This stub only holds these settings and never shows a mask. Coolite covers the page, the
    /// parent or the custom target with a loading mask showing Msg while the call runs.
    /// </summary>
    public class EventMask
    {
        public bool ShowMask { get; set; }

        public string Msg { get; set; }

        public MaskTarget Target { get; set; }

        public string CustomTarget { get; set; }
    }

    /// <summary>The client side of an AJAX call (callbacks, mask, extra parameters); the server side is in its owner.</summary>
    public class BaseAjaxEvent
    {
        public BaseAjaxEvent()
        {
            this.EventMask = new EventMask();
            this.ExtraParams = new ParameterCollection();
        }

        /// <summary>
        /// Before, Success and Failure are kept as text but never sent to the browser in this stub,
        /// so none of them runs. In Coolite they are JavaScript handlers run before the call and on
        /// its success or failure.
        /// </summary>
        public string Before { get; set; }

        public string Success { get; set; }

        public string Failure { get; set; }

        public int Timeout { get; set; }

        public bool IsUpload { get; set; }

        public EventMask EventMask { get; private set; }

        public ParameterCollection ExtraParams { get; private set; }
    }

    public class ComponentAjaxEvent : BaseAjaxEvent
    {
        public delegate void AjaxEventHandler(object sender, AjaxEventArgs e);

        public event AjaxEventHandler Event;

        internal bool Raise(object sender)
        {
            if (this.Event == null)
            {
                return false;
            }
            AjaxRequest request = AjaxRequest.Current;
            AjaxEventArgs e = new AjaxEventArgs(ParameterCollection.Parse(HttpContext.Current.Request.Form["extraParams"]));
            request.Run(() => this.Event(sender, e));
            request.Take(e);
            return true;
        }
    }

    /// <summary>A control's named AJAX events, found by name as posted in __EVENTARGUMENT.</summary>
    public abstract class ComponentAjaxEvents
    {
        internal ComponentAjaxEvent Find(string name)
        {
            PropertyInfo property = this.GetType().GetProperty(name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
            return property == null ? null : property.GetValue(this, null) as ComponentAjaxEvent;
        }
    }

    public class ButtonAjaxEvents : ComponentAjaxEvents
    {
        public ComponentAjaxEvent Click { get; } = new ComponentAjaxEvent();
    }

    public class PanelAjaxEvents : ComponentAjaxEvents
    {
        public ComponentAjaxEvent Activate { get; } = new ComponentAjaxEvent();
    }

    public class WindowAjaxEvents : PanelAjaxEvents
    {
        public ComponentAjaxEvent BeforeShow { get; } = new ComponentAjaxEvent();
    }

    public class CheckboxAjaxEvents : ComponentAjaxEvents
    {
        public ComponentAjaxEvent Check { get; } = new ComponentAjaxEvent();
    }

    public class ColorPaletteAjaxEvents : ComponentAjaxEvents
    {
        public ComponentAjaxEvent Select { get; } = new ComponentAjaxEvent();
    }

    /// <summary>A client-side listener: JavaScript only, nothing runs on the server.</summary>
    public class ComponentListener
    {
        /// <summary>
        /// Nothing in this stub renders Handler or Fn, so listener script never reaches the page.
        /// Coolite writes it into the component's client config.
        /// </summary>
        public string Handler { get; set; }

        public string Fn { get; set; }
    }

    public class ButtonListeners
    {
        public ComponentListener Click { get; } = new ComponentListener();
    }

    public class BaseMenuItemListeners
    {
        public ComponentListener Click { get; } = new ComponentListener();
    }

    public class ComboBoxListeners
    {
        public ComponentListener Render { get; } = new ComponentListener();

        public ComponentListener Select { get; } = new ComponentListener();
    }

    public class DateFieldListeners
    {
        public ComponentListener Render { get; } = new ComponentListener();
    }

    public class WindowListeners
    {
        public ComponentListener BeforeShow { get; } = new ComponentListener();
    }

    public class JFunction
    {
        public string Fn { get; set; }
    }

    public class Renderer : JFunction
    {
    }
}
