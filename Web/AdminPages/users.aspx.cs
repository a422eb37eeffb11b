/*
 * Runs an admin page that lists users in a tree and edits one user at a time: details, password,
 * group membership and per-control rights. Page_Init sends requests with no "BE" query value to
 * Default.aspx. Page_Load fills the tree on the first request and sets button visibility from the
 * logged-in name in Session["UserName"]. Selecting a node loads that user and switches the
 * MV_Users views, and every later handler reads the user ID from TreeView1.SelectedNode.Value.
 * Handlers that add, rename or delete users rebuild the tree from GetAllUsers so the names stay
 * current.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using BEService.DAL;
using System.Security.Cryptography;
using TalneTix;
using BEService.DAL.DS_UserRightTableAdapters;
using System.Web.Profile;

public partial class Users : System.Web.UI.Page
{
    protected void Page_Init(object sender, EventArgs e)
    {
        
        // The check runs in Init, before Load and the control events. A request without a "BE"
        // value never reaches the data calls below.
        if (String.IsNullOrEmpty(QueryStringMngr.GetValue(this, "BE")))
        {
            // Response.Redirect(string) ends the current response, so the return is only reached
            // if that does not happen.
            Response.Redirect("Default.aspx");
            return;
        }
    }

    protected void Page_Load(object sender, EventArgs e)
    {
        lbl_Error.Visible = false;
        // The link is rebuilt on every request, postbacks included, so it always carries the query
        // state that QueryStringMngr.Add produces for this request.
        hlk_Groups.NavigateUrl = String.Format("~/admin/UserGroups.aspx?CFG={0}", QueryStringMngr.Add(this, true));
        // If the user cancels the browser confirm, the script returns false and the click causes
        // no postback.
        btn_Delet.Attributes.Add("onclick", "javascript:return confirm('Are you sure you want to delete this user ')");

        // The tree is filled only on the first request. On postbacks its nodes come back from view
        // state, and handlers that change users clear and refill them.
        if (!this.IsPostBack)
        {
            // Nothing is shown in the views until a user is selected or New is pressed.
            MV_Users.Visible = false;
            BEService.Users_cls cls_Users = new BEService.Users_cls();
            DS_Users.UsersDataTable dt_Users = cls_Users.GetAllUsers();
            for (int i = 0; i < dt_Users.Rows.Count; i++)
            {
                // Column 1 of each row is the node text and column 0 is the node value. The value
                // must be an integer string, because every handler parses it with int.Parse as the
                // user ID.
                TreeNode node = new TreeNode(dt_Users.Rows[i][1].ToString(), dt_Users.Rows[i][0].ToString());
                this.TreeView1.Nodes[0].ChildNodes.Add(node);
            }
        }
        // The comparison is case-insensitive, so "admin" or "Admin" also gets the admin controls.
        // This runs on every request, and a node-change handler that runs later in the same
        // postback can override these settings.
        if (Session["UserName"].ToString().ToUpper() == "ADMIN")
        {

            btn_Delet.Visible = true;
            btn_MemperOff.Visible = true;
            btn_New.Visible = true;
            hlk_Groups.Visible = true;
            Button2.Visible = true;
            txt_Email.Enabled = true;
        }
        else
        {

            btn_Delet.Visible = false;
            btn_MemperOff.Visible = false;
            btn_New.Visible = false;
            // btn_Rights is only hidden here and is never shown again in this page's code. Button2
            // is left untouched in this branch.
            btn_Rights.Visible = false;
            hlk_Groups.Visible = false;
            txt_Email.Enabled = false;
        }
    }

    /// <summary>
    /// Loads the selected user into the details view and decides which fields can be edited. Any
    /// exception is swallowed, so a failed load leaves the page as it was.
    /// </summary>
    protected void TreeView1_SelectedNodeChanged(object sender, EventArgs e)
    {
        try
        {

            // Hides any result message left over from an earlier attempt to add a user.
            this.lbl_AddNewResult.Visible = false;
            MV_Users.SetActiveView(UserDetails);
            BEService.Users_cls cls_Users = new BEService.Users_cls();
            DS_Users.UsersDataTable dt_Users = cls_Users.GetAllUsersByID(int.Parse(TreeView1.SelectedNode.Value));
            // Stores the selected ID so Button2_Click can tell whether a user has been chosen.
            Session["UserValue"] = TreeView1.SelectedNode.Value;
            if (dt_Users != null)
            {
                // An unknown ID returns no rows, and the detail fields then keep their earlier
                // values.
                if (dt_Users.Rows.Count > 0)
                {
                    PanelNavigatour.Visible = true;
                    MV_Users.Visible = true;
                    this.lbl_UserNamePanel.Text = dt_Users.Rows[0]["UserName"].ToString();
                    this.txt_UserName.Text = dt_Users.Rows[0]["UserName"].ToString();
                    this.txt_Email.Text = dt_Users.Rows[0]["Email"].ToString();
                    this.lbl_AccountDate.Text = DateTime.Parse(dt_Users.Rows[0]["CreatedDate"].ToString()).ToShortDateString();
                    // A database null turns into "" through ToString, so users who have never
                    // logged in get an empty label rather than a DateTime.Parse failure.
                    if (dt_Users.Rows[0]["LastLogin"].ToString() != "")
                    {
                        this.lbl_LastLogin.Text = DateTime.Parse(dt_Users.Rows[0]["LastLogin"].ToString()).ToShortDateString();
                    }
                    else
                    {
                        this.lbl_LastLogin.Text = "";
                    }
                }
            }

            // Repeats the role check from Page_Load, because this handler runs after Load and the
            // per-node rules below build on it.
            if (Session["UserName"].ToString().ToUpper() == "ADMIN")
            {

                btn_Delet.Visible = true;
                btn_MemperOff.Visible = true;
                btn_New.Visible = true;
                txt_Email.Enabled = true;
            }
            else
            {

                btn_Delet.Visible = false;
                btn_MemperOff.Visible = false;
                btn_New.Visible = false;
                btn_Rights.Visible = false;
                txt_Email.Enabled = false;
            }
            // There are three cases. For the ADMIN account, the user name is never editable, and
            // only the admin may change its email or password. For another user, only the admin
            // may edit. For the user's own row, everything is editable.
            if (TreeView1.SelectedNode.Text.ToUpper() == "ADMIN")
            {
                if (Session["UserName"].ToString().ToUpper() == "ADMIN")
                {
                    txt_UserName.Enabled = false;
                    txt_Email.Enabled = true;
                    Button2.Visible = true;

                }
                else
                {
                    txt_Email.Enabled = false;
                    txt_UserName.Enabled = false;
                    Button2.Visible = false;
                }
            }
            else if (TreeView1.SelectedNode.Text.ToUpper() != Session["UserName"].ToString().ToUpper())
            {
                if (Session["UserName"].ToString().ToUpper() == "ADMIN")
                {
                    txt_UserName.Enabled = true;
                    Button2.Visible = true;
                    txt_Email.Enabled = true;
                }
                else
                {
                    txt_Email.Enabled = false;
                    txt_UserName.Enabled = false;
                    Button2.Visible = false;
                }
            }
            else
            {
               txt_UserName.Enabled = true;
               Button2.Visible = true;
                txt_Email.Enabled = true;
            }

        }
        catch
        {

        }

    }
    /// <summary>
    /// Opens the password view only after a node has been selected in this session. The loaded
    /// table is not used here, and Button7_Click reloads the user itself.
    /// </summary>
    protected void Button2_Click(object sender, EventArgs e)
    {
        if (Session["UserValue"] != null)
        {
            BEService.Users_cls cls_Users = new BEService.Users_cls();
            DS_Users.UsersDataTable dt_Users = cls_Users.GetAllUsersByID(int.Parse(TreeView1.SelectedNode.Value));

            MV_Users.SetActiveView(UserChangePassword);
            Button7.Focus();


        }
    }
    protected void btn_Details_Click(object sender, EventArgs e)
    {
        MV_Users.SetActiveView(UserDetails);
    }
    /// <summary>
    /// Shows the groups the selected user belongs to. Despite its name, GetAllUsersByRoleID is
    /// given the user ID.
    /// </summary>
    protected void btn_MemperOff_Click(object sender, EventArgs e)
    {
        try
        {

            BEService.UserRoles userRole = new BEService.UserRoles();
            DS_UserRoles.UserRolesNameDataTable dt_UserRolesName = userRole.GetAllUsersByRoleID(int.Parse(TreeView1.SelectedNode.Value));

            this.LB_Groups.DataSource = dt_UserRolesName;
            this.LB_Groups.DataMember = dt_UserRolesName.TableName;
            // The list columns are picked by position: column 3 is the text and column 1 is the
            // value. A change in column order in the table changes what the list shows.
            this.LB_Groups.DataTextField = dt_UserRolesName.Columns[3].ToString();
            this.LB_Groups.DataValueField = dt_UserRolesName.Columns[1].ToString();
            this.LB_Groups.DataBind();
            MV_Users.SetActiveView(Memberof);

        }
        catch
        {

        }

    }
    /// <summary>
    /// Builds one checkbox per control and ticks a box when the user holds that right directly or
    /// through any role. For example, a control with ID 7 is ticked if either table has a row with
    /// ControlID "7".
    /// </summary>
    protected void btn_Rights_Click(object sender, EventArgs e)
    {
        try
        {
            BEService.UserRights userRight = new BEService.UserRights();
            DS_UserRight.UserRightsAndControlsNameDataTable dt_UserRightsAndControlsName = userRight.GetRightsControlNameByUserID(int.Parse(TreeView1.SelectedNode.Value));
            BEService.UserRights userRight2 = new BEService.UserRights();
            DS_UserRight.SelectAllUsersRightByRolesDataTable dt_UsersRightsByRoles = userRight2.GetUsersRightsByRoles(int.Parse(TreeView1.SelectedNode.Value));

            Controls cont = new Controls();
            DS_Controls.ControlsDataTable dt_Controls = cont.GetAll();
            this.cbl_UserRights.DataSource = dt_Controls;
            this.cbl_UserRights.DataMember = dt_Controls.TableName;
            this.cbl_UserRights.DataTextField = dt_Controls.Columns["Name"].ToString();
            this.cbl_UserRights.DataValueField = dt_Controls.Columns["ID"].ToString();
            this.cbl_UserRights.DataBind();
            // The two inner loops only set Selected to true. They never untick a box, so one match
            // in either table is enough.
            for (int i = 0; i < cbl_UserRights.Items.Count; i++)
            {
                for (int j = 0; j < dt_UserRightsAndControlsName.Rows.Count; j++)
                {
                    if (cbl_UserRights.Items[i].Value == dt_UserRightsAndControlsName.Rows[j]["ControlID"].ToString())
                    {
                        cbl_UserRights.Items[i].Selected = true;
                    }
                }
                for (int j = 0; j < dt_UsersRightsByRoles.Rows.Count; j++)
                {
                    if (cbl_UserRights.Items[i].Value == dt_UsersRightsByRoles.Rows[j]["ControlID"].ToString())
                    {
                        cbl_UserRights.Items[i].Selected = true;
                    }
                }

            }
            MV_Users.SetActiveView(UserRights);


        }
        catch
        {

        }


    }
    protected void Button3_Click(object sender, EventArgs e)
    {
        MV_Users.SetActiveView(UserDetails);
    }
    protected void Button4_Click(object sender, EventArgs e)
    {
        MV_Users.SetActiveView(UserDetails);
    }
    protected void Button6_Click(object sender, EventArgs e)
    {
        MV_Users.SetActiveView(UserDetails);
    }
    protected void Button8_Click(object sender, EventArgs e)
    {
        MV_Users.SetActiveView(UserDetails);
    }
    /// <summary>
    /// Lists every role and ticks those whose ID matches a RoleID in the user's current role rows.
    /// Then it switches to the AddToGroups view, where Button1_Click saves the choice.
    /// </summary>
    protected void btn_AddtoRoles_Click(object sender, EventArgs e)
    {
        try
        {
            BEService.UserRoles userRoles = new BEService.UserRoles();
            DS_UserRoles.UserRolesNameDataTable dt_UserRolesName = userRoles.GetAllUsersByRoleID(int.Parse(TreeView1.SelectedNode.Value));
            BEService.Roles rol = new BEService.Roles();
            DS_Roles.RolesDataTable dt_Roles = rol.GetAllRoles();
            this.CBL_Groupes.DataSource = dt_Roles;
            this.CBL_Groupes.DataMember = dt_Roles.TableName;
            this.CBL_Groupes.DataTextField = dt_Roles.Columns["Name"].ToString();
            this.CBL_Groupes.DataValueField = dt_Roles.Columns["ID"].ToString();
            this.CBL_Groupes.DataBind();
            for (int i = 0; i < this.CBL_Groupes.Items.Count; i++)
            {
                for (int j = 0; j < dt_UserRolesName.Rows.Count; j++)
                {
                    // Values are compared as strings. This relies on the role ID and RoleID both
                    // printing the same way, for example "3" and "3".
                    if (this.CBL_Groupes.Items[i].Value == dt_UserRolesName.Rows[j]["RoleID"].ToString())
                    {
                        this.CBL_Groupes.Items[i].Selected = true;
                    }
                }
            }
            MV_Users.SetActiveView(AddToGroups);




        }
        catch
        {


        }

    }
    /// <summary>
    /// Saves the edited name and email. It decrypts the stored password and passes it back to
    /// Update so the password stays as it was.
    /// </summary>
    protected void btn_Save_Click(object sender, EventArgs e)
    {


        try
        {
            BEService.Users_cls cls_Users = new BEService.Users_cls();
            // With no node selected, nothing is saved and no message is shown.
            if (this.TreeView1.SelectedNode != null)
            {
                DS_Users.UsersDataTable dt_Users = cls_Users.GetAllUsersByID(int.Parse(TreeView1.SelectedNode.Value));
                if (dt_Users.Rows.Count > 0)
                {
                    BEService.Users_cls cls_UsersUpdate = new BEService.Users_cls();

                    if (cls_UsersUpdate.Update(this.txt_UserName.Text, DataProtection.Decrypt(dt_Users.Rows[0]["Password"].ToString()), this.txt_Email.Text, int.Parse(TreeView1.SelectedNode.Value)))
                    {
                        // If the user renames their own account, the session name follows. Without
                        // this, the admin and own-row checks would compare against the old name.
                        if (Session["UserName"].ToString() == dt_Users.Rows[0]["UserName"].ToString())
                        {
                            Session["UserName"] = txt_UserName.Text; 
                        }
                        this.lbl_UserNamePanel.Text = this.txt_UserName.Text;
                        BEService.Users_cls cls_Users2 = new BEService.Users_cls();
                        DS_Users.UsersDataTable dt_Users2 = cls_Users2.GetAllUsers();
                        // The tree is rebuilt so the renamed user appears under its new name.
                        this.TreeView1.Nodes[0].ChildNodes.Clear();
                        for (int i = 0; i < dt_Users2.Rows.Count; i++)
                        {
                            TreeNode node = new TreeNode(dt_Users2.Rows[i][1].ToString(), dt_Users2.Rows[i][0].ToString());
                            this.TreeView1.Nodes[0].ChildNodes.Add(node);

                        }
                        MV_Users.SetActiveView(UserDetails);
                    }
                    else
                    {
                        this.lbl_SaveResult.Text = "Error Found...";
                        this.lbl_SaveResult.Visible = true;
                    }


                }
            }
        }
        catch (MyDALException)
        {

            lbl_SaveResult.Text = "User Name Already Exist.";
            this.lbl_SaveResult.Visible = true;
            this.txt_UserName.Text = "";
        }
        catch (Exception)
        {
            this.lbl_SaveResult.Text = "Error Found...";
            this.lbl_SaveResult.Visible = true;
        }



    }
    /// <summary>
    /// Changes the password only when the old-password box matches the decrypted stored password.
    /// Update is also given the current name and email boxes, so any unsaved edits there are saved
    /// as well.
    /// </summary>
    protected void Button7_Click(object sender, EventArgs e)
    {
        try
        {
            BEService.Users_cls Cls_User = new BEService.Users_cls();
            DS_Users.UsersDataTable dt_User = Cls_User.GetAllUsersByID(int.Parse(TreeView1.SelectedNode.Value));
            BEService.Users_cls cls_Users2 = new BEService.Users_cls();
            // This throws if the ID returns no rows. The empty catch below then swallows the
            // exception, and no message appears.
            if (TalneTix.DataProtection.Decrypt(dt_User.Rows[0]["Password"].ToString()) == this.txt_OldPassword.Text)
            {
                if (cls_Users2.Update(this.txt_UserName.Text, this.txt_NewPassword.Text, this.txt_Email.Text, int.Parse(TreeView1.SelectedNode.Value)))
                {
                  
                    MV_Users.SetActiveView(UserDetails);

                }
                else
                {
                    this.lbl_PasswordResult.Text = "Error Found...";
                    this.lbl_PasswordResult.Visible = true;
                }

            }
            else
            {
                this.lbl_PasswordResult.Text = "Incorrect Password";
                this.lbl_PasswordResult.Visible = true;
            }

        }
        catch
        {

        }




    }
    /// <summary>
    /// Saves the group choices. All of the user's role rows are deleted first, and then each ticked
    /// group is inserted and grants its control rights. Any failure shows "Error Found...".
    /// </summary>
    protected void Button1_Click(object sender, EventArgs e)
    {
        try
        {
            BEService.UserRoles userRoles = new BEService.UserRoles();
            BEService.RolesRights rolesRights = new BEService.RolesRights();
            BEService.UserRights userRight = new BEService.UserRights();
            // The user's rights are cleared before the first chosen group's, then each group adds its own.
            bool rightsCleared = false;
            // If this delete reports failure, nothing else runs and the view stays on AddToGroups.
            if (userRoles.DeleteUserRolesByUserID(int.Parse(TreeView1.SelectedNode.Value)))
            {
                for (int i = 0; i < this.CBL_Groupes.Items.Count; i++)
                {


                    if (this.CBL_Groupes.Items[i].Selected)
                    {

                        if (userRoles.Insert(int.Parse(this.CBL_Groupes.Items[i].Value), int.Parse(TreeView1.SelectedNode.Value)))
                        {
                            // The flag short-circuits the delete after the first success. For
                            // example, with groups A and B both ticked, the user's rights are
                            // cleared once before A, then A's rights and B's rights are both
                            // inserted.
                            if (rightsCleared || userRight.DeleteByUserRight(int.Parse(TreeView1.SelectedNode.Value)))
                            {
                                rightsCleared = true;
                                DS_RolesRights.RoleRightsDataTable dt_RoleRights = rolesRights.GetRoleRightsByRoleID(int.Parse(this.CBL_Groupes.Items[i].Value));
                                for (int j = 0; j < dt_RoleRights.Rows.Count; j++)
                                {
                                    userRight.Insert(int.Parse(TreeView1.SelectedNode.Value), int.Parse(dt_RoleRights.Rows[j]["ControlID"].ToString()));
                                }

                            }
                        }
                    }
                    else
                    {
                        // For an unticked group, the code removes that role row and, when that
                        // delete reports success, removes all of the user's rights.
                        if (userRoles.DeleteUserRolesByUserIDAndRoleID(int.Parse(this.CBL_Groupes.Items[i].Value), int.Parse(TreeView1.SelectedNode.Value)))
                        {
                            userRight.DeleteByUserRight(int.Parse(TreeView1.SelectedNode.Value));
                        }
                    }
                }
                MV_Users.SetActiveView(UserDetails);
            }

        }
        catch
        {
            lbl_Error.Text = "Error Found...";
            lbl_Error.Visible = true;
        }

    }
    /// <summary>
    /// Replaces the user's direct rights with the ticked boxes. Boxes were also ticked for rights
    /// that come from roles, so saving without changes stores those as direct rights too.
    /// </summary>
    protected void Button5_Click(object sender, EventArgs e)
    {
        try
        {

            BEService.UserRights userRight = new BEService.UserRights();
            // Every right is deleted first, so an untouched box that is unticked loses its right.
            // If the delete reports failure, no inserts happen and the view does not change.
            if (userRight.DeleteByUserRight(int.Parse(TreeView1.SelectedNode.Value)))
            {
                for (int j = 0; j < this.cbl_UserRights.Items.Count; j++)
                {
                    if (this.cbl_UserRights.Items[j].Selected)
                    {
                        userRight.Insert(int.Parse(TreeView1.SelectedNode.Value), int.Parse(this.cbl_UserRights.Items[j].Value));
                    }
                }
                MV_Users.SetActiveView(UserDetails);
            }





        }
        catch (Exception ex)
        {
            // The exception is rethrown with only the message of the original. Its type and inner
            // details are not carried over.
            throw new Exception(ex.Message);
        }

    }
    /// <summary>
    /// Opens the add-user view and hides the navigator panel, because no existing user is being
    /// shown. It also sets Session["New"] to 1.
    /// </summary>
    protected void btn_New_Click(object sender, EventArgs e)
    {
        try
        {
            MV_Users.Visible = true;
            PanelNavigatour.Visible = false;
            MV_Users.SetActiveView(AddNew);
            Session["New"] = 1;
        }
        catch
        {

        }


    }
    /// <summary>
    /// Deletes the selected user. The ADMIN account, compared case-insensitively, and a node whose
    /// text exactly equals the session name are refused with "Can't delete this user.".
    /// </summary>
    protected void btn_Delet_Click(object sender, EventArgs e)
    {
        try
        {
            if (this.TreeView1.SelectedNode.Text.ToUpper() != "ADMIN")
            {
                // This comparison is case-sensitive, unlike the ADMIN checks. A node text that
                // differs from the session name only in case gets past it.
                if (Session["UserName"].ToString() != this.TreeView1.SelectedNode.Text)
                {

                    BEService.Users_cls cls_users = new BEService.Users_cls();
                    DS_Users.UsersDataTable dt_Users = cls_users.GetAllUsersByID(int.Parse(TreeView1.SelectedNode.Value));
                    // The name is checked again against the stored user name. When it matches the
                    // session user, that account is deleted and the browser is sent to
                    // Default.aspx instead of staying on this page.
                    if (Session["UserName"].ToString() == dt_Users.Rows[0]["UserName"].ToString())
                    {
                        BEService.UsersBLL usersBll = new BEService.UsersBLL();

                        if (usersBll.DeleteUsers(int.Parse(TreeView1.SelectedNode.Value)))
                        {
                            BEService.Users_cls cls_Users2 = new BEService.Users_cls();
                            DS_Users.UsersDataTable dt_Users2 = cls_Users2.GetAllUsers();
                            this.TreeView1.Nodes[0].ChildNodes.Clear();
                            for (int i = 0; i < dt_Users2.Rows.Count; i++)
                            {
                                TreeNode node = new TreeNode(dt_Users2.Rows[i][1].ToString(), dt_Users2.Rows[i][0].ToString());
                                this.TreeView1.Nodes[0].ChildNodes.Add(node);

                            }
                            MV_Users.Visible = false;
                            PanelNavigatour.Visible = false;
                            // Redirect ends the request inside the try. The catch(Exception) below
                            // has no body, so it adds no handling of its own.
                            Response.Redirect("Default.aspx");


                        }
                        else
                        {

                            this.lbl_SaveResult.Text = "Error Found...";
                            this.lbl_SaveResult.Visible = true;
                        }


                    }
                    else
                    {
                        // For any other user, the page stays open. The tree is rebuilt without the
                        // deleted user, and the views are hidden because no node is selected any
                        // more.
                        BEService.UsersBLL usersBll = new BEService.UsersBLL();

                        if (usersBll.DeleteUsers(int.Parse(TreeView1.SelectedNode.Value)))
                        {
                            BEService.Users_cls cls_Users2 = new BEService.Users_cls();
                            DS_Users.UsersDataTable dt_Users2 = cls_Users2.GetAllUsers();
                            this.TreeView1.Nodes[0].ChildNodes.Clear();
                            for (int i = 0; i < dt_Users2.Rows.Count; i++)
                            {
                                TreeNode node = new TreeNode(dt_Users2.Rows[i][1].ToString(), dt_Users2.Rows[i][0].ToString());
                                this.TreeView1.Nodes[0].ChildNodes.Add(node);
                            }
                            MV_Users.Visible = false;
                            PanelNavigatour.Visible = false;


                        }
                        else
                        {
                            this.lbl_SaveResult.Text = "Error Found...";
                            this.lbl_SaveResult.Visible = true;
                        }


                    }
                }
                else
                {
                    lbl_Error.Text = "Can't delete this user.";
                    lbl_Error.Visible = true;
                }
            }
            else
            {
                lbl_Error.Text = "Can't delete this user.";
                lbl_Error.Visible = true;
            }
        }
        catch (Exception)
        {

        }

    }
    /// <summary>
    /// Adds a user. Only the name is required, and a name of only spaces is rejected. Password and
    /// email are passed as typed.
    /// </summary>
    protected void btn_addNew_Click(object sender, EventArgs e)
    {
        try
        {
            if (txt_AddUserName.Text.Trim() != "")
            {
                BEService.Users_cls cls_Users = new BEService.Users_cls();
                if (cls_Users.Insert(this.txt_AddUserName.Text, this.txt_Password.Text, this.txt_AddEmail.Text))
                {

                    BEService.Users_cls cls_Users2 = new BEService.Users_cls();
                    DS_Users.UsersDataTable dt_Users2 = cls_Users2.GetAllUsers();
                    this.TreeView1.Nodes[0].ChildNodes.Clear();
                    for (int i = 0; i < dt_Users2.Rows.Count; i++)
                    {
                        TreeNode node = new TreeNode(dt_Users2.Rows[i][1].ToString(), dt_Users2.Rows[i][0].ToString());
                        this.TreeView1.Nodes[0].ChildNodes.Add(node);

                    }
                    // The new name is kept in the session, and the input boxes are cleared so the
                    // next add starts empty.
                    Session["NewUserName"] = txt_AddUserName.Text;
                    this.MV_Users.Visible = false;
                    this.txt_AddUserName.Text = "";
                    this.txt_Password.Text = "";
                    this.txt_AddEmail.Text = "";




                }
                else
                {

                    this.lbl_AddNewResult.Text = "Error Found...";
                    this.lbl_AddNewResult.Visible = true;
                }
            }
            else
            {
                this.lbl_AddNewResult.Text = "You must type user name ...";
                this.lbl_AddNewResult.Visible = true;
            }
        }
        catch (MyDALException)
        {

            this.lbl_AddNewResult.Text = "User Name Already Exist.";
            this.lbl_AddNewResult.Visible = true;
            this.txt_AddUserName.Text = "";
        }
        catch (Exception)
        {
            this.lbl_AddNewResult.Text = "Error Found...";
            this.lbl_AddNewResult.Visible = true;
        }



    }
    /// <summary>
    /// Goes back from another view to the details view and shows the navigator panel that
    /// btn_New_Click hid.
    /// </summary>
    protected void Button9_Click(object sender, EventArgs e)
    {
        MV_Users.Visible = true;
        PanelNavigatour.Visible = true;
        MV_Users.SetActiveView(UserDetails);
    }
    /// <summary>
    /// Puts focus on Button7, the password save button, whenever the password view loads.
    /// </summary>
    protected void UserChangePassword_Load(object sender, EventArgs e)
    {
        Button7.Focus();
    }
    /// <summary>
    /// Hides any message from an earlier save whenever the details view becomes active again.
    /// </summary>
    protected void UserDetails_Activate(object sender, EventArgs e)
    {
        lbl_SaveResult.Visible = false;
    }
    /// <summary>
    /// Hides the result of an earlier add attempt each time the add view is shown.
    /// </summary>
    protected void AddNew_Activate(object sender, EventArgs e)
    {
        this.lbl_AddNewResult.Visible = false;
    }
}
