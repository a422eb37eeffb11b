Imports System.Data
Imports System.Data.SqlClient
Imports BEService.ErrorLog
Imports BEService.VELVIRA
Imports System.Configuration

Public Class Details
    Inherits System.Web.UI.Page

    Dim iSubscriberID As Integer
    Dim errLog As New BEService.ErrorLog()
    Dim VELVIRAObject As New BEService.VELVIRA()

    Dim sIPAddress As String

    ''' <summary>
    ''' Uses the ContactId from the request parameters, not the session value stored on first load,
    ''' so the posted URL must still carry it. A non-numeric value throws here and ends in the catch
    ''' below, so nothing is saved.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim ContactID As Integer = CType(Request.Params("ContactId"), Integer)
            VELVIRAObject.UpdateContactByContactID(txtTitle.Text, txtFirstName.Text, txtCompany.Text, txtTelephone.Text, ContactID, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, ddlCountries.SelectedValue, txtEmail.Text)
            lblMessage.Text = "Contact Information has been Updated"
        Catch ex As Exception
            ' The id returned by the error log is echoed in the message so a user's report can be
            ' matched to the logged row.
            Dim RefNum As Integer = WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactDetails.aspx:btnUpdate_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later." & "<br>Technical Info No.:" & RefNum.ToString
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try


            ' The forwarded-for header is preferred so a proxy address is not recorded; when it is
            ' absent or empty, the direct client address is used. This runs on every request,
            ' postbacks included.
            sIPAddress = Request.ServerVariables("HTTP_X_FORWARDED_FOR")
            If String.IsNullOrEmpty(sIPAddress) Then
                sIPAddress = Request.ServerVariables("REMOTE_ADDR")
            End If
            ' Fields are filled only on the first request; on postback the posted values are kept,
            ' and refilling here would overwrite the user's edits before btnUpdate_Click reads
            ' them.
            If Not IsPostBack Then
                Dim ContactID As Integer = CType(Request.Params("ContactId"), Integer)
                Session.Add("ContactId", ContactID)

                Dim myConnection As SqlConnection
                Dim strConnString As String = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                myConnection = New SqlConnection(strConnString)
                Dim strSQL As String
                ' ContactID is an Integer here, so the formatted text can only be a number.
                strSQL = String.Format("Select * from VELVIRA_Contacts where ContactID = {0} ", ContactID)

                Dim cmd As SqlDataAdapter
                Dim ds As DataSet
                cmd = New SqlDataAdapter(strSQL, myConnection)
                ds = New DataSet()
                Dim cb As New System.Data.SqlClient.SqlCommandBuilder(cmd)
                ' Fill opens the closed connection and closes it again when done.
                cmd.Fill(ds)

                ' Rows(0) throws when no contact has this id; the outer catch then logs it and
                ' shows the error message in place of the data.
                txtFirstName.Text = ds.Tables(0).Rows(0).Item("FirstName").ToString()
                txtCompany.Text = ds.Tables(0).Rows(0).Item("Company").ToString()
                txtEmail.Text = ds.Tables(0).Rows(0).Item("Email").ToString()
                txtTelephone.Text = ds.Tables(0).Rows(0).Item("Telephone").ToString()
                ' Title and Country are read in their own block so a failure here, such as a
                ' stored country that is not in the drop-down list, is logged while the remaining
                ' fields still load. If Title fails, Country is left unset.
                Try
                    txtTitle.Text = ds.Tables(0).Rows(0).Item("Title").ToString()
                    ddlCountries.SelectedValue = ds.Tables(0).Rows(0).Item("Country").ToString()
                Catch ex As Exception
                    Dim RefNum As Integer = WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactDetails.aspx:Page_Load:fill_DDL", "VELVIRA User")

                End Try


                txtFirstName.Text = ds.Tables(0).Rows(0).Item("FirstName").ToString()
                txtLastName.Text = ds.Tables(0).Rows(0).Item("Lastname").ToString()
                txtAddress1.Text = ds.Tables(0).Rows(0).Item("Address1").ToString()
                txtAddress2.Text = ds.Tables(0).Rows(0).Item("Address2").ToString()
                txtCity.Text = ds.Tables(0).Rows(0).Item("City").ToString()
                txtState.Text = ds.Tables(0).Rows(0).Item("State").ToString()
                txtPostal.Text = ds.Tables(0).Rows(0).Item("Postal").ToString()
                txtFax.Text = ds.Tables(0).Rows(0).Item("Fax").ToString()
                lblIP.Text = ds.Tables(0).Rows(0).Item("IPAddress").ToString()
                lblCreatedDate.Text = ds.Tables(0).Rows(0).Item("CreatedDate").ToString()


                myConnection.Close()
            End If
            ' Cleared on every load, before the button handler runs in the page life cycle, so a
            ' click's message replaces it rather than being wiped. This line is reached only when
            ' nothing above threw.
            lblMessage.Text = ""
        Catch ex As Exception
            Dim RefNum As Integer = WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactDetails.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later." & "<br>Technical Info No.:" & RefNum.ToString
        End Try

    End Sub

    ''' <summary>
    ''' Control fields declared by hand; each must match a control ID in the page markup for the
    ''' page to bind it.
    ''' </summary>
    Protected WithEvents Label3 As System.Web.UI.WebControls.Label
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label
    Protected WithEvents txtTitle As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtFirstName As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator1 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents Label5 As System.Web.UI.WebControls.Label
    Protected WithEvents txtLastName As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label2 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCompany As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator3 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents txtTelephone As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label16 As System.Web.UI.WebControls.Label
    Protected WithEvents txtFax As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label4 As System.Web.UI.WebControls.Label
    Protected WithEvents txtEmail As System.Web.UI.WebControls.TextBox
    Protected WithEvents RequiredFieldValidator2 As System.Web.UI.WebControls.RequiredFieldValidator
    Protected WithEvents RegularExpressionValidator2 As System.Web.UI.WebControls.RegularExpressionValidator
    Protected WithEvents Label6 As System.Web.UI.WebControls.Label
    Protected WithEvents txtAddress1 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label8 As System.Web.UI.WebControls.Label
    Protected WithEvents txtAddress2 As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label9 As System.Web.UI.WebControls.Label
    Protected WithEvents txtCity As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label10 As System.Web.UI.WebControls.Label
    Protected WithEvents txtState As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label14 As System.Web.UI.WebControls.Label
    Protected WithEvents txtPostal As System.Web.UI.WebControls.TextBox
    Protected WithEvents Label15 As System.Web.UI.WebControls.Label
    Protected WithEvents ddlCountries As System.Web.UI.WebControls.DropDownList
    Protected WithEvents ObjectDataSource2 As System.Web.UI.WebControls.ObjectDataSource
    Protected WithEvents Label7 As System.Web.UI.WebControls.Label
    Protected WithEvents lblIP As System.Web.UI.WebControls.Label
    Protected WithEvents Label11 As System.Web.UI.WebControls.Label
    Protected WithEvents lblCreatedDate As System.Web.UI.WebControls.Label
    Protected WithEvents btnUpdate As System.Web.UI.WebControls.Button

End Class
