Imports System

Partial Public Class RegisterConfirm
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim Errlog As New BEService.ErrorLog
    ''' <summary>
    ''' Looks up the address from the SubscriberEmail request value, marks it confirmed when both
    ''' checks pass, then sends the visitor to the configured ContactPage with the label text as
    ''' msg.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim SqlCon As System.Data.SqlClient.SqlConnection = Nothing
        Try
            Dim linkAddress As String
            ' Request.Params searches the query string, form, cookies and server variables, and
            ' gives Nothing when the key is absent.
            Dim EmailAddress As String = Request.Params("SubscriberEmail")

            Dim intRowAffected As Integer

            Dim ConnString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            SqlCon = New System.Data.SqlClient.SqlConnection(ConnString)
            Dim SqlCmd As System.Data.SqlClient.SqlCommand
            Dim strSQL As String

            SqlCon.Open()

            strSQL = "Select Count(EmailAddress) From VELVIRA_Subscribers Where EmailAddress = @EmailAddress"
            ' This one command and its @EmailAddress parameter are reused for the update, so both
            ' statements target the same address.
            SqlCmd = New System.Data.SqlClient.SqlCommand(strSQL, SqlCon)
            SqlCmd.Parameters.AddWithValue("@EmailAddress", If(EmailAddress, String.Empty))

            SqlCmd.CommandText = strSQL
            intRowAffected = CInt(SqlCmd.ExecuteScalar())
            ' Only the mailed link confirms: its Code is the keyed hash of the address.
            If intRowAffected > 0 AndAlso Request.Params("Code") = TalneTix.DataProtection.Sign(EmailAddress) Then
                strSQL = "Update VELVIRA_Subscribers Set Confirmed = 1 Where EmailAddress = @EmailAddress"
                SqlCmd.CommandText = strSQL
                ' ExecuteNonQuery returns the number of rows updated, so zero gives the error
                ' message.
                intRowAffected = SqlCmd.ExecuteNonQuery()
                If intRowAffected > 0 Then
                    lblMessage.Text = "Thank You for your Confirmation"
                Else
                    lblMessage.Text = "Error In Confirmation"
                End If
            End If

            linkAddress = System.Configuration.ConfigurationManager.AppSettings("ContactPage")

            ' Passing False lets the request keep running, so the lines below still execute after
            ' the redirect is set.
            Response.Redirect(linkAddress & "?msg=" & lblMessage.Text, False)

            SqlCon.Close()
            lblMessage.Text = ""


        Catch ex As Exception
            ' The error is logged to the database, and the returned ID is shown to the visitor as
            ' a reference number.
            Dim ErrCode As Integer = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:RegisterConfirm.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & ErrCode.ToString()
        Finally
            ' This also closes the connection when Open or a query throws, because SqlCon is
            ' assigned before Open is called.
            If SqlCon IsNot Nothing Then SqlCon.Close()
        End Try
    End Sub


End Class
