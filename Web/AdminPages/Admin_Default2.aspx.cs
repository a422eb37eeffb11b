using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using System.Web.Profile;
using System.Web.SessionState;

public partial class Admin_Default2 : System.Web.UI.Page {
    /// <summary>
    /// The master's Logout link comes here with L=1 in CFG: that ends the signed-in session.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e) {
        if (!IsPostBack && QueryStringMngr.GetValue(this, "L") == "1")
            Session.Abandon();
    }
    /// <summary>
    /// Wired from markup; deleting it requires removing the OnLoad attribute too.
    /// </summary>
    protected void UserLogin1_Load(object sender, EventArgs e) {
    }
}
