<%@ Page Language="C#" MasterPageFile="~/Admin/MP.master" Inherits="Users" %>
<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <asp:TreeView ID="TreeView1" runat="server" OnSelectedNodeChanged="TreeView1_SelectedNodeChanged">
        <Nodes><asp:TreeNode Text="Users" Value="0" SelectAction="None" /></Nodes>
    </asp:TreeView>
    <asp:Button ID="btn_New" runat="server" Text="New User" OnClick="btn_New_Click" />
    <asp:HyperLink ID="hlk_Groups" runat="server" Text="Groups" />
    <asp:Label ID="lbl_Error" runat="server" />
    <asp:Panel ID="PanelNavigatour" runat="server" Visible="false">
        <asp:Label ID="lbl_UserNamePanel" runat="server" />
        <asp:Button ID="btn_Details" runat="server" Text="Details" OnClick="btn_Details_Click" />
        <asp:Button ID="Button2" runat="server" Text="Change Password" OnClick="Button2_Click" />
        <asp:Button ID="btn_MemperOff" runat="server" Text="Member Of" OnClick="btn_MemperOff_Click" />
        <asp:Button ID="btn_AddtoRoles" runat="server" Text="Groups" OnClick="btn_AddtoRoles_Click" />
        <asp:Button ID="btn_Rights" runat="server" Text="Rights" OnClick="btn_Rights_Click" />
        <asp:Button ID="btn_Delet" runat="server" Text="Delete" OnClick="btn_Delet_Click" />
    </asp:Panel>
    <asp:MultiView ID="MV_Users" runat="server">
        <asp:View ID="UserDetails" runat="server" OnActivate="UserDetails_Activate">
            User name: <asp:TextBox ID="txt_UserName" runat="server" />
            Email: <asp:TextBox ID="txt_Email" runat="server" />
            Created: <asp:Label ID="lbl_AccountDate" runat="server" />
            Last login: <asp:Label ID="lbl_LastLogin" runat="server" />
            <asp:Button ID="btn_Save" runat="server" Text="Save" OnClick="btn_Save_Click" />
            <asp:Label ID="lbl_SaveResult" runat="server" />
        </asp:View>
        <asp:View ID="UserChangePassword" runat="server" OnLoad="UserChangePassword_Load">
            Old password: <asp:TextBox ID="txt_OldPassword" runat="server" TextMode="Password" />
            New password: <asp:TextBox ID="txt_NewPassword" runat="server" TextMode="Password" />
            <asp:Button ID="Button7" runat="server" Text="Change" OnClick="Button7_Click" />
            <asp:Button ID="Button3" runat="server" Text="Back" OnClick="Button3_Click" />
            <asp:Label ID="lbl_PasswordResult" runat="server" />
        </asp:View>
        <asp:View ID="Memberof" runat="server">
            <asp:ListBox ID="LB_Groups" runat="server" />
            <asp:Button ID="Button4" runat="server" Text="Back" OnClick="Button4_Click" />
        </asp:View>
        <asp:View ID="AddToGroups" runat="server">
            <asp:CheckBoxList ID="CBL_Groupes" runat="server" />
            <asp:Button ID="Button1" runat="server" Text="Save" OnClick="Button1_Click" />
            <asp:Button ID="Button6" runat="server" Text="Back" OnClick="Button6_Click" />
        </asp:View>
        <asp:View ID="UserRights" runat="server">
            <asp:CheckBoxList ID="cbl_UserRights" runat="server" />
            <asp:Button ID="Button5" runat="server" Text="Save" OnClick="Button5_Click" />
            <asp:Button ID="Button8" runat="server" Text="Back" OnClick="Button8_Click" />
        </asp:View>
        <asp:View ID="AddNew" runat="server" OnActivate="AddNew_Activate">
            User name: <asp:TextBox ID="txt_AddUserName" runat="server" />
            Password: <asp:TextBox ID="txt_Password" runat="server" TextMode="Password" />
            Email: <asp:TextBox ID="txt_AddEmail" runat="server" />
            <asp:Button ID="btn_addNew" runat="server" Text="Add" OnClick="btn_addNew_Click" />
            <asp:Button ID="Button9" runat="server" Text="Cancel" OnClick="Button9_Click" />
            <asp:Label ID="lbl_AddNewResult" runat="server" />
        </asp:View>
    </asp:MultiView>
</asp:Content>
