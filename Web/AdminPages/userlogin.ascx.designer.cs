//------------------------------------------------------------------------------
// Control fields of the page (the designer file), named as the markup's control IDs.
//------------------------------------------------------------------------------

public partial class UserLogin {
    protected global::System.Web.UI.WebControls.TextBox txt_UserName;
    protected global::System.Web.UI.WebControls.TextBox txt_password;
    protected global::System.Web.UI.WebControls.Button btn_login;
    protected global::System.Web.UI.WebControls.Label lbl_Result;
}
