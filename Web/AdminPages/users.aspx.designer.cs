//------------------------------------------------------------------------------
// Control fields of the page (the designer file), named as the markup's control IDs.
//------------------------------------------------------------------------------

public partial class Users {
    protected global::System.Web.UI.WebControls.TreeView TreeView1;
    protected global::System.Web.UI.WebControls.Panel PanelNavigatour;
    protected global::System.Web.UI.WebControls.Label lbl_UserNamePanel;
    protected global::System.Web.UI.WebControls.Button btn_Details;
    protected global::System.Web.UI.WebControls.Button Button2;
    protected global::System.Web.UI.WebControls.Button btn_MemperOff;
    protected global::System.Web.UI.WebControls.Button btn_AddtoRoles;
    protected global::System.Web.UI.WebControls.Button btn_Rights;
    protected global::System.Web.UI.WebControls.Button btn_New;
    protected global::System.Web.UI.WebControls.Button btn_Delet;
    protected global::System.Web.UI.WebControls.HyperLink hlk_Groups;
    protected global::System.Web.UI.WebControls.Label lbl_Error;
    protected global::System.Web.UI.WebControls.MultiView MV_Users;
    protected global::System.Web.UI.WebControls.View UserDetails;
    protected global::System.Web.UI.WebControls.TextBox txt_UserName;
    protected global::System.Web.UI.WebControls.TextBox txt_Email;
    protected global::System.Web.UI.WebControls.Label lbl_AccountDate;
    protected global::System.Web.UI.WebControls.Label lbl_LastLogin;
    protected global::System.Web.UI.WebControls.Label lbl_SaveResult;
    protected global::System.Web.UI.WebControls.View UserChangePassword;
    protected global::System.Web.UI.WebControls.TextBox txt_OldPassword;
    protected global::System.Web.UI.WebControls.TextBox txt_NewPassword;
    protected global::System.Web.UI.WebControls.Button Button7;
    protected global::System.Web.UI.WebControls.Label lbl_PasswordResult;
    protected global::System.Web.UI.WebControls.View Memberof;
    protected global::System.Web.UI.WebControls.ListBox LB_Groups;
    protected global::System.Web.UI.WebControls.View AddToGroups;
    protected global::System.Web.UI.WebControls.CheckBoxList CBL_Groupes;
    protected global::System.Web.UI.WebControls.View UserRights;
    protected global::System.Web.UI.WebControls.CheckBoxList cbl_UserRights;
    protected global::System.Web.UI.WebControls.View AddNew;
    protected global::System.Web.UI.WebControls.TextBox txt_AddUserName;
    protected global::System.Web.UI.WebControls.TextBox txt_Password;
    protected global::System.Web.UI.WebControls.TextBox txt_AddEmail;
    protected global::System.Web.UI.WebControls.Label lbl_AddNewResult;
}
