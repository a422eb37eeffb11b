/*
 * Handles a login form: it looks up the account by the entered name and password, checks that the
 * account holds at least one right, stores the name in session and redirects to the welcome page.
 * Otherwise it shows a failure message.
 */
using System;
using BEService;

public partial class UserLogin : System.Web.UI.UserControl
{
    #region Event_Handlers_Region

    protected void Page_Load(object sender, EventArgs e)
    {
        // The click handler runs after this, so a message it sets still shows on that postback.
        lbl_Result.Visible = false;
    }
    protected void btn_login_Click(object sender, EventArgs e)
    {
        Users_cls oUser = new Users_cls();
        // The name is trimmed but the password is passed as typed.
        BEService.DAL.DS_Users.UsersDataTable oUserInfoDt = oUser.GetLoginID(txt_UserName.Text.Trim(), txt_password.Text);
        if (oUserInfoDt.Rows.Count > 0)
        {
            BEService.UserRights objUserRights = new UserRights();

            // Uses the first matching row's ID, which int.Parse requires to be an integer.
            BEService.DAL.DS_UserRight.UserRightsDataTable oUserRight = objUserRights.GetAllRightsByUserID(int.Parse(oUserInfoDt.Rows[0]["ID"].ToString()));
            if (oUserRight.Rows.Count > 0)
            {
                string strPortalInfo = string.Format("BE={0}", oUserInfoDt.Rows[0]["ID"].ToString());                
                Session["UserName"] = txt_UserName.Text.Trim();                
             
                    // Passing false lets the request continue instead of ending the response here.
                    Response.Redirect("../Admin/VELVIRA/WelcomePage.aspx?CFG=" + QueryStringMngr.Add(Page, strPortalInfo), false);
                   
                
            }
            else
            {
                lbl_Result.Visible = true;                
                lbl_Result.Text = " Sorry' You don't have rights to access the backend system.";
            }
        }
        else
        {
            txt_password.Text = "";
            txt_UserName.Text = "";
            lbl_Result.Visible = true;
            lbl_Result.Text = "Login Failed";
        }
    }


    #endregion //Event_Handlers_Region
}
