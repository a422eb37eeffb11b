/*
 * Provides a master page holding a content placeholder and form, exposing the current request's
 * profile and application instance as typed properties; its load handler does nothing.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

public class Admin_AdminMasterPage : System.Web.UI.MasterPage {
    protected ContentPlaceHolder ContentPlaceHolder1;
    protected HtmlForm form1;

    protected System.Web.Profile.DefaultProfile Profile {
        // The direct cast throws InvalidCastException if the context's profile is another profile
        // type.
        get { return (System.Web.Profile.DefaultProfile)Context.Profile; }
    }

    protected HttpApplication ApplicationInstance {
        get { return Context.ApplicationInstance; }
    }

    protected void Page_Load(object sender, EventArgs e) { }
}
