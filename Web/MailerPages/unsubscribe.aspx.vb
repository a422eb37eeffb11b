Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports BEService


Public Class Admin_VELVIRA_Unsubscribe
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Whatever text this label ends up holding is URL-encoded into the redirect query string, so
    ''' it carries the outcome to the welcome page.
    ''' </summary>
    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label

    Dim ErrLog As New BEService.ErrorLog
    ''' <summary>
    ''' Used to check for and create a contact record before the subscriber rows are deleted.
    ''' </summary>
    Dim velviraObj As New BEService.VELVIRA
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim MyConnection As SqlConnection = Nothing
        Try

            ' Request.Params checks the query string, form, cookies and server variables, so the
            ' address can come from a link or a post.
            Dim EmailAddress As String = Request.Params("Email")
            Dim LastName As String
            Dim FirstName As String
            Dim Address1 As String, Address2 As String, City As String, States As String, Postal As String, Country As String
            Dim Telephone As String, Fax As String, Email As String, Company As String
            Dim Title As String, Comment As String
            Dim Updated As DateTime, IP As String

            Dim oCmd As SqlCommand
            Dim sSql As String
            Dim oDR As SqlDataReader
            Dim RowsAffected As Integer
            Dim connStr As String = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            MyConnection = New System.Data.SqlClient.SqlConnection(connStr)
            sSql = "select *  From VELVIRA_Subscribers Where EmailAddress = @EmailAddress"
            oCmd = New SqlCommand(sSql, MyConnection)
            ' A missing address is coalesced to an empty string, so the parameter always has a
            ' value.
            oCmd.Parameters.AddWithValue("@EmailAddress", If(EmailAddress, String.Empty))
            If MyConnection.State <> ConnectionState.Open Then MyConnection.Open()
            ' ''check if Exists
            oDR = oCmd.ExecuteReader
            ' Only the first row matching the address is read; any further matches are ignored
            ' here but are removed by the second delete.
            If oDR.Read Then

                Email = oDR("emailAddress").ToString
                Title = oDR("Title").ToString
                FirstName = oDR("FirstName").ToString
                Company = oDR("Company").ToString
                Comment = oDR("Comment").ToString
                Telephone = oDR("Telephone").ToString
                Dim SubscriberID As String = oDR("SubscriberID").ToString
                LastName = oDR("Lastname").ToString
                Address1 = oDR("Address1").ToString
                Address2 = oDR("Address2").ToString
                City = oDR("City").ToString
                States = oDR("State").ToString
                Postal = oDR("Postal").ToString
                Fax = oDR("Fax").ToString
                ' CDate throws on an empty or unparseable value, which sends the request into the
                ' Catch path before anything is deleted.
                Updated = CDate(oDR("CreatedDate").ToString)
                IP = oDR("IPAddress").ToString
                Country = oDR("Country").ToString
                ' Closing the reader frees the connection for the commands that reuse it below.
                oDR.Close()

                ' A contact is inserted only when none exists for the trimmed address, so repeated
                ' unsubscribes do not create duplicate contacts.
                If velviraObj.GetContactsByEmail(Email.Trim).Rows.Count = 0 Then
                    velviraObj.InsertContacts(Title.Trim, FirstName.Trim, Telephone.Trim, Company.Trim, Email.Trim, LastName, Address1, Address2, City, States, Postal, Fax, IP, Country)
                End If


                If MyConnection.State <> ConnectionState.Open Then MyConnection.Open()

                ' Category links are removed before the subscriber row they refer to.
                sSql = "delete From VELVIRA_SubscriberCategory Where Subscriber_ID = @SubscriberID"
                oCmd.CommandText = sSql
                ' The command still holds @EmailAddress from the lookup, so after this it carries
                ' both parameters and the next delete can reuse @EmailAddress.
                oCmd.Parameters.AddWithValue("@SubscriberID", SubscriberID)
                RowsAffected = oCmd.ExecuteNonQuery()

                sSql = "delete From VELVIRA_Subscribers Where EmailAddress = @EmailAddress"
                oCmd.CommandText = sSql
                ' RowsAffected is overwritten here, so the message depends only on the subscriber
                ' delete: one deleted row gives 1 and the success text.
                RowsAffected = oCmd.ExecuteNonQuery()

                MyConnection.Close()

                If RowsAffected > 0 Then
                    lblMessage.Text = "You are unsubcribed succecfully"
                Else
                    lblMessage.Text = "Error in unsubscribe, may be your E-Mail '" & EmailAddress & "' not in our list of subscribers."
                End If
            Else
                lblMessage.Text = "Error in unsubscribe, may be your E-Mail '" & EmailAddress & "' not in our list of subscribers."
            End If
            Dim qryString As String = ConfigurationManager.AppSettings("SubscriptWelcomePage") & "?msg=" & Server.UrlEncode(lblMessage.Text)
            ' False: ending the response here would raise ThreadAbortException into the Catch below.
            Response.Redirect(qryString, False)
            ' With endResponse False, execution continues after the redirect, so this close still
            ' runs.
            MyConnection.Close()

        Catch ex As Exception
            ' Only the exception message is logged, tagged with this page and handler.
            ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:unsubscribe.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Error in unsubscribe, may be you are not in our list of subscribers."
            Dim qryString As String = ConfigurationManager.AppSettings("SubscriptWelcomePage") & "?msg=" & Server.UrlEncode(lblMessage.Text)
            ' This redirect ends the response; the ThreadAbortException it raises is not caught
            ' again by this Catch, and Finally still closes the connection.
            Response.Redirect(qryString)
        Finally
            ' Closing the connection also closes its reader.
            If MyConnection IsNot Nothing Then MyConnection.Close()
        End Try
    End Sub

End Class
