' On first load, takes the contact history id from the request, keeps it in session, passes it to
' the data source and binds the details view; any failure is logged and its log id is shown.
Imports System.Web.UI
Partial Public Class ContactHistory
    Inherits System.Web.UI.Page

    Dim errLog As New BEService.ErrorLog

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not IsPostBack() Then

                ' A non-numeric id throws here and is handled by the Catch.
                Dim myContactHistoryId As Integer = Request.Params("ContactHistoryId")
                Session.Add("ContactHistoryId", myContactHistoryId)
                ' The parameter must be set before DataBind so that the view selects this record.
                ObjectDataSource1.SelectParameters.Item(0).DefaultValue = myContactHistoryId
                DetailsView1.DataBind()
                lblMessage.Text = ""
            End If
        Catch ex As Exception
            Dim errId As Integer
            ' The returned id lets the user quote this logged error.
            errId = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactHistoryDetail.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errId.ToString
        End Try
    End Sub

End Class
