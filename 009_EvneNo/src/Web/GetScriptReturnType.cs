/*
 * Script return modes, where ReturnFalse and AfterCreate share the values of False and Method.
 */
using System.Web.UI;
using System.Web;
using System.Web.UI.HtmlControls;

namespace EvneNo.Web
{
    public enum GetScriptReturnType
    {
        None = 0,
        Method = 1,
        False = 2,

        // Names the console uses
        ReturnFalse = False,
        AfterCreate = Method
    }
}
