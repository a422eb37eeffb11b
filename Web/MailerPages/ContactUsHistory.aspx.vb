' The page shows contact-history records in a grid and lets the user delete one at a time. On the
' first request it reads the whole table only to see whether any rows exist, then shows a message
' if the table is empty or binds and sorts the grid if it is not. When each data row is bound, its
' delete button gets a browser confirmation. Selecting a row deletes that record by its data key,
' counts the remaining rows again, clears the selection and rebinds the grid. Every handler
' catches its own exceptions, logs them through ErrorLog and shows the returned error ID in
' lblMessage.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Data
Imports BEService

Public Class Admin_VELVIRA_ContactUsHistory
    Inherits System.Web.UI.Page

    Protected WithEvents DgContactsHistory As GridView
    Protected WithEvents lblMessage As Label
    Protected WithEvents ContactsHistoryDS As SqlDataSource

    ''' <summary>
    ''' All three handlers use this logger, and the ID it returns is shown to the user.
    ''' </summary>
    Dim errLog As New ErrorLog

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The label keeps its text across postbacks, so it is cleared first to stop an old
            ' message from showing again.
            lblMessage.Text = ""
            If Not IsPostBack Then
                Dim MyConnString As String
                Dim SqlDtA As SqlDataAdapter
                Dim DtS As DataSet
                Dim MyConnection As SqlConnection
                Dim MySqlString As String

                MyConnString = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                MyConnection = New SqlConnection(MyConnString)

                MySqlString = String.Format("Select dbo.VELVIRA_ContactsHistory.* FROM VELVIRA_ContactsHistory ORDER BY ContactHistoryID DESC")

                SqlDtA = New SqlDataAdapter(MySqlString, MyConnection)

                DtS = New DataSet
                ' Fill opens and closes the closed connection itself, and the DataSet is used only
                ' to count rows, not as the grid's data.
                SqlDtA.Fill(DtS)

                ' With zero rows the grid is never bound here, so only the message appears.
                If DtS.Tables(0).Rows.Count() = 0 Then
                    lblMessage.Text = "No History Found"
                Else
                    DgContactsHistory.DataBind()
                    ' Sorting by the key in descending order puts the newest ContactHistoryID
                    ' first, the same order the count query used.
                    DgContactsHistory.Sort("ContactHistoryID", SortDirection.Descending)
                End If
                MyConnection.Close()
            End If
        Catch ex As Exception
            Dim errID As Integer
            errID = errLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactUsHistory.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>" & _
                "Technical Info No.:" & errID.ToString
        End Try
    End Sub

    Protected Sub DgContactsHistory_RowDataBound(ByVal sender As Object, ByVal e As GridViewRowEventArgs) Handles DgContactsHistory.RowDataBound
        'Add the confirm script ==> Delete
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                ' Each data row must contain a control named "Button2", or the Attributes call
                ' below throws and the Catch logs it.
                Dim DeleteButton As Button = CType(e.Row.FindControl("Button2"), Button)
                ' If confirm returns false the postback is cancelled, so a delete only happens
                ' after the user accepts.
                DeleteButton.Attributes.Add("onclick", "return confirm('Are you sure you want to Delete?');")
            End If
        Catch ex As Exception
            Dim errID As Integer
            errID = errLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactUsHistory.aspx:DgContactsHistory_RowDataBound", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>" & _
                "Technical Info No.:" & errID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a row is the delete action, and it removes the record whose data key is selected.
    ''' </summary>
    Protected Sub DgContactsHistory_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgContactsHistory.SelectedIndexChanged
        Dim MyConnection As SqlConnection = Nothing
        Try
            Dim MySqlString As String
            Dim MyConnString As String
            Dim SqlDtA As SqlDataAdapter
            Dim SqlCmd As SqlCommand
            Dim DtS As DataSet

            MyConnString = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            MyConnection = New SqlConnection(MyConnString)

            SqlCmd = New SqlCommand("Delete From VELVIRA_ContactsHistory Where ContactHistoryID = @ContactHistoryID", MyConnection)
            ' The selected row's key is passed as a parameter, converted to a string.
            SqlCmd.Parameters.AddWithValue("@ContactHistoryID", Me.DgContactsHistory.SelectedDataKey.Value.ToString())
            MyConnection.Open()
            SqlCmd.ExecuteNonQuery()


            ' The table is read again only to decide whether the empty message is needed after the
            ' delete.
            MySqlString = String.Format("Select * from VELVIRA_ContactsHistory")

            SqlDtA = New SqlDataAdapter(MySqlString, MyConnection)

            DtS = New DataSet
            SqlDtA.Fill(DtS)

            If DtS.Tables(0).Rows.Count() = 0 Then
                lblMessage.Text = "No History Found"
            End If

            ' The selection is cleared before rebinding, so the index does not stay pointing at a
            ' row that no longer exists.
            Me.DgContactsHistory.SelectedIndex = -1
            Me.DgContactsHistory.DataBind()

            MyConnection.Close()
        Catch ex As Exception
            Dim errID As Integer
            errID = errLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ContactUsHistory.aspx:DgContactsHistory_SelectedIndexChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>" & _
                "Technical Info No.:" & errID.ToString
        Finally
            ' This runs even if the delete or the fill throws, so the connection opened for the
            ' delete is always closed.
            If MyConnection IsNot Nothing Then MyConnection.Close()
        End Try
    End Sub
End Class
