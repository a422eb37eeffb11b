' Saves a new mail template from a name text box and a rich-text editor, after checking that the
' name is unused. The Create click opens one connection, counts rows with that name, and inserts
' only when the count is zero, then redirects to the template list. Any exception is logged and
' shown with its returned log number.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class createTemplate
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private errLog As New BEService.ErrorLog

    Protected Sub Createbtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Createbtn.Click
        Dim myConnection As SqlConnection = Nothing

        Try

            ' Only an exactly empty name is rejected, so a name of spaces alone passes this check.
            If Templatetxt.Text = "" Then
                lblMessage.Text = " Please, enter Template name"
            Else


                Dim conStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                myConnection = New SqlConnection(conStr)
                myConnection.Open()

                'check if template exist
                Dim cmdText As String = "Select Count(TemplateName) From VELVIRA_Templates Where TemplateName = @TemplateName"
                Dim myCMD As New SqlCommand(cmdText, myConnection)
                myCMD.CommandText = cmdText
                myCMD.Parameters.AddWithValue("@TemplateName", Templatetxt.Text)
                ' The count and the insert run as separate statements on the same open connection.
                Dim myTemplateCount As Integer = CInt(myCMD.ExecuteScalar)

                If myTemplateCount > 0 Then
                    lblMessage.Text = "The Template Name Already Exists"
                    myConnection.Close()
                    Exit Sub
                End If

                Dim strSQL As String = "Insert Into VELVIRA_Templates (TemplateBody,TemplateName) Values (@TemplateBody,@TemplateName)"
                myCMD = New SqlCommand(strSQL, myConnection)
                ' The editor's Text is stored as it is, as the template body.
                myCMD.Parameters.AddWithValue("@TemplateBody", CuteEditor1.Text)
                myCMD.Parameters.AddWithValue("@TemplateName", Templatetxt.Text)
                myCMD.ExecuteNonQuery()
                myConnection.Close()
                ' False: ending the response here would raise ThreadAbortException into the Catch below.
                Response.Redirect("manageTemplates.aspx", False)
            End If

        Catch ex As Exception
            ' The returned database ID lets the user quote this exact failure.
            Dim ErrID As Integer = errLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:CreateTemplate.aspx:Createbtn_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & ErrID.ToString
        Finally
            ' This runs on every path, including after the explicit closes above, and closing an
            ' already closed SqlConnection is harmless.
            If myConnection IsNot Nothing Then myConnection.Close()
        End Try

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs before the click handler, so only messages set during the current click
        ' appear.
        lblMessage.Text = ""
    End Sub

End Class
