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
    /// Empty by design; ASP.NET still binds it via AutoEventWireup, so removing it changes nothing.
    /// </summary>
    protected void Page_Load(object sender, EventArgs e) {
    }
    /// <summary>
    /// Wired from markup; deleting it requires removing the OnLoad attribute too.
    /// </summary>
    protected void UserLogin1_Load(object sender, EventArgs e) {
    }
}
