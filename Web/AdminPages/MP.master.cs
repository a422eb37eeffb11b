/*
 * Master page for the admin pages. On load it greets the session's user by name, if one is set.
 * When the query string carries a "BE" value, it points the Security, web mailer and Logout links
 * at URLs with a CFG value from QueryStringMngr. Without that value it hides the body on the admin
 * default page and sends every other page to Default.aspx. Before rendering, it sets the page
 * title in the head.
 */
using System;

public class MP : System.Web.UI.MasterPage
{
    protected System.Web.UI.WebControls.Label lbl_UserName;
    protected System.Web.UI.WebControls.HyperLink hlk_Security;
    protected System.Web.UI.WebControls.HyperLink hlk_WebMailer;
    protected System.Web.UI.WebControls.HyperLink hlk_Logout;
    protected System.Web.UI.WebControls.ContentPlaceHolder ContentPlaceHolder1;
    protected System.Web.UI.WebControls.ContentPlaceHolder ContentPlaceHolder2;
    protected System.Web.UI.WebControls.ContentPlaceHolder ContentPlaceHolder3;
    protected System.Web.UI.WebControls.Panel pnlBody;
    protected Admin_Admin_Page_Authentication Admin_Page_Authentication1;
    protected System.Web.UI.HtmlControls.HtmlForm form1;

    #region protected properties

    protected System.Web.Profile.DefaultProfile Profile
    {
        get
        {
            return (System.Web.Profile.DefaultProfile)Context.Profile;
        }
    }

    protected System.Web.HttpApplication ApplicationInstance
    {
        get
        {
            return Context.ApplicationInstance;
        }
    }

    #endregion
    protected void Page_Load(object sender, EventArgs e)
    {
        if (Session["UserName"] != null)
        {
            lbl_UserName.Visible = true;
            lbl_UserName.Text = "Welcome " + Session["UserName"].ToString();
        }

        // The "BE" value only picks the branch below; its content is not used anywhere else.
        string userID = QueryStringMngr.GetValue(this.Page, "BE");

        if (!String.IsNullOrEmpty(userID))
        {
            // The same CFG value serves both the Security and the web mailer links; Logout gets
            // its own value built with "L=1".
            string CFG_EXT = QueryStringMngr.Add(Page, true);

            hlk_Security.NavigateUrl = "Users.aspx?CFG=" + CFG_EXT;
            // The link runs script, so the mailer page opens in a new window; ResolveUrl resolves
            // the path against this master's location.
            hlk_WebMailer.NavigateUrl = "javascript:window.open('" + ResolveUrl("VELVIRA.aspx") + "?CFG=" + CFG_EXT + "')";
            hlk_Logout.NavigateUrl = "Default.aspx?CFG=" + QueryStringMngr.Add(Page, "L=1");
        }
        else
        {
            // Lowercasing makes "/Admin/Default.aspx" match too; this exception keeps the default
            // page from redirecting to itself.
            if (Request.Path.ToLower().EndsWith("/admin/default.aspx"))
            {
                pnlBody.Visible = false;
            }
            else
                Response.Redirect("Default.aspx");
        }
    }

    private void Page_PreRender(object sender, EventArgs e)
    {
        // Only direct children of the master are scanned for the head, and only the head's direct
        // children for the title.
        foreach (System.Web.UI.Control Ctrl in Controls)
        {
            if (Ctrl is System.Web.UI.HtmlControls.HtmlHead)
                foreach (System.Web.UI.Control Ctrl2 in Ctrl.Controls)
                    if (Ctrl2 is System.Web.UI.HtmlControls.HtmlTitle)
                        ((System.Web.UI.HtmlControls.HtmlTitle)Ctrl2).Text = "Content Management System - Contoso";
        }
    }
}
