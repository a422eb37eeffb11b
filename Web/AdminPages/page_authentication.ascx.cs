using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.Profile;

public class Admin_Admin_Page_Authentication : System.Web.UI.UserControl
{
    protected Label Label1;

    protected DefaultProfile Profile
    {
        get
        {
            return (DefaultProfile)Context.Profile;
        }
    }
    protected HttpApplication ApplicationInstance
    {
        get
        {
            return Context.ApplicationInstance;
        }
    }
    
    protected void Page_Init(object sender, EventArgs e)
    {
        // Only a null "UserName" session entry counts as signed out. The type-name check exempts
        // the generated login page class, otherwise it would redirect to itself endlessly. It runs
        // at Init, before the page's own Load reads the session.
        if (Session["UserName"] == null && Page.GetType().ToString() != "ASP.admin_default_aspx")
            Response.Redirect("Default.aspx?CFG=" + QueryStringMngr.Add(Page, "L=1"));

    }
}
