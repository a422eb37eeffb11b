' Shows the news history records in a grid and lets a user delete one record at a time after a
' browser confirmation. When a row's data is bound, its Button1 gets a confirm prompt. When a row
' is selected, its key is used to delete that record. The page then checks whether any records
' remain, clears the selection and rebinds the grid. Any exception is logged to the database, and
' the returned ID is shown in lblMessage.
Imports System.Data.SqlClient
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports System.Net.Mail
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Configuration
Imports System.Data.Common
Imports System.Web.Security
Imports System.Web.Profile


Imports BEService


Public Class NewsHistory
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Cleared in Page_Load on every request, so an error text shows only for the request that
    ''' raised it.
    ''' </summary>
    Protected WithEvents lblMessage As Global.System.Web.UI.WebControls.Label

    Protected WithEvents DgNewsHistory As Global.System.Web.UI.WebControls.GridView

    Protected WithEvents NewsDS As Global.System.Web.UI.WebControls.SqlDataSource

    Dim errlog As New ErrorLog()


    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub DgNewsHistory_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DgNewsHistory.RowDataBound
        Try
            ' Only data rows hold Button1; on header or footer rows FindControl would return
            ' Nothing and the Attributes call would throw.
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim Button1 As Button = DirectCast(e.Row.FindControl("Button1"), Button)
                ' If the user cancels, confirm returns false, which stops the click from posting
                ' back, so no delete runs.
                Button1.Attributes.Add("onclick", "return confirm('Are you sure you want to Delete?');")
            End If
        Catch ex As Exception
            Dim errID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:NewsHistory.aspx:DgNewsHistory_RowDataBound", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub


    Protected Sub DgNewsHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgNewsHistory.SelectedIndexChanged
        Dim conn As System.Data.SqlClient.SqlConnection = Nothing
        Try
            Dim ConnStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            conn = New System.Data.SqlClient.SqlConnection(ConnStr)
            Dim cmd As New SqlCommand("Delete From VELVIRA_NewsHistory Where NewsID = @NewsID", conn)
            ' The key comes from the selected row's data key and is sent as a parameter rather
            ' than joined into the SQL text.
            cmd.Parameters.AddWithValue("@NewsID", DgNewsHistory.SelectedDataKey.Value)
            conn.Open()
            cmd.ExecuteNonQuery()

            ' Re-reads the table only to learn whether it is now empty, for example after the last
            ' record was deleted.
            Dim sql As String = String.Format("Select * from VELVIRA_NewsHistory")
            Dim adapter As New SqlDataAdapter(sql, conn)
            Dim ds As New DataSet
            adapter.Fill(ds)

            If ds.Tables(0).Rows.Count = 0 Then
                Response.Write("No Record Found")
            End If
            ' Clears the selection and rebinds, so the grid reloads without the deleted row.
            DgNewsHistory.SelectedIndex = -1
            DgNewsHistory.DataBind()
            conn.Close()

        Catch ex As Exception
            Dim errID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:NewsHistory.aspx:DgNewsHistory_SelectedIndexChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        Finally
            ' Closes the connection on both success and failure; closing an already closed
            ' SqlConnection does not throw.
            If conn IsNot Nothing Then conn.Close()
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblMessage.Text = ""
    End Sub

End Class
