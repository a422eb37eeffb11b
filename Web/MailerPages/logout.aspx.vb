' Logs the user out by abandoning the session and redirecting to the admin start page, recording
' any exception in the error database.
Imports System.Web.UI
Imports BEService

Partial Class logout
    Inherits System.Web.UI.Page
    Dim errLog As New ErrorLog
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Ends the signed-in session: the admin pages ask for its UserName.
            Session.Abandon()
            ' False avoids aborting the thread; CompleteRequest then ends the request so the
            ' redirect is sent.
            Response.Redirect("/VELVIRA/admin/default.aspx", False)
            Context.ApplicationInstance.CompleteRequest()

        Catch ex As Exception
            Dim i As Integer = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:EnThanks.aspx:Addbtn_Click", "VELVIRA User")

        End Try
    End Sub
End Class
