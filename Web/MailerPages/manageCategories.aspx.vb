' Lists the categories of one language from the database in a paged grid, where the user can
' delete a category or go to a page for adding one to the selected language. The first load fills
' the language drop-down from the Language table and shows the categories of its first entry.
' Later postbacks take the language ID from the drop-down's selected value. Changing the language,
' paging and deleting each re-query the categories for that ID and rebind the grid. Every handler
' catches its own exceptions, writes them to the error log and shows the returned error number in
' the message label.
Imports System.Web.UI.WebControls
Imports BEService

Partial Public Class manageCategories
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Used by each Catch block below to log the exception and get back an error number to show the
    ''' user.
    ''' </summary>
    Dim ErrLog As ErrorLog

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Load runs before the control events of a postback, so any message those handlers set
            ' is shown after this clearing, and so is a message set below on the first load.
            lblMessage.Text = ""
            ' Runs on the first request only. On postbacks the drop-down and grid keep their items
            ' through view state, and the handlers below rebind the grid when its rows must
            ' change.
            If Not Page.IsPostBack Then
                Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                Dim Sq As String
                Dim i As Integer
                Dim SqlCon As New SqlClient.SqlConnection(ConString)
                Sq = String.Format("SELECT * FROM dbo.Language")
                Dim oda1 As New SqlClient.SqlDataAdapter(Sq, SqlCon)
                Dim ds1 As New DataSet
                ' Fill opens the connection if it is closed and closes it again afterwards.
                oda1.Fill(ds1)
                If ds1.Tables(0).Rows.Count > 0 Then
                    For i = 0 To ds1.Tables(0).Rows.Count - 1
                        ' Each item shows the language's name (second column) and holds its ID
                        ' (first column), which the queries and handlers below use.
                        cmbLanguages.Items.Add(New ListItem(ds1.Tables(0).Rows(i).Item(1).ToString(), ds1.Tables(0).Rows(i).Item(0).ToString()))
                    Next
                Else
                    Me.lblMessage.Text = "No Language has been added"
                End If
                ' This query, like the other handlers, matches the language by the ID the list holds.
                Dim SqlString As String = "SELECT dbo.VELVIRA_Categories.*" _
                                    & " FROM dbo.Language INNER JOIN" _
                                    & " dbo.VELVIRA_Categories ON dbo.Language.ID = dbo.VELVIRA_Categories.Language_ID" _
                                    & " where dbo.Language.ID = @LanguageID"
                ' Fill Datagrid with Records
                Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
                ' The list was filled just above and nothing is selected yet, so this is the first
                ' item's value. For example, with language rows (1, English) and (2, Arabic), the
                ' grid shows the categories whose Language_ID is 1.
                oda.SelectCommand.Parameters.AddWithValue("@LanguageID", cmbLanguages.SelectedValue)
                Dim ds As New DataSet
                oda.Fill(ds)
                ' When there are no rows the grid is not bound at all, so it renders nothing and
                ' the label explains why.
                If ds.Tables(0).Rows.Count = 0 Then
                    lblMessage.Text = "No Record Found"
                Else
                    DgCategories.DataSource = ds
                    DgCategories.DataBind()
                End If
                SqlCon.Close()
            End If
        Catch ex As Exception
            ' The returned number is shown to the user so a reported problem can be matched to its
            ' row in the error log.
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' The grid's data source is assigned in code, so the grid does not page by itself. This
    ''' handler must set the new index and rebind, or the page shown would not change.
    ''' </summary>
    Protected Sub DgCategories_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles DgCategories.PageIndexChanging
        Dim SqlCon As SqlClient.SqlConnection = Nothing
        Try
            ' NewPageIndex is zero-based, so a value of 2 shows the third page. It is set before
            ' DataBind so that the bind uses it.
            DgCategories.PageIndex = e.NewPageIndex
            ' Re-Write the code for fill Datagrid with Records
            Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            SqlCon = New SqlClient.SqlConnection(ConString)
            ' Fill leaves a connection open if it was already open, so the Close in Finally is
            ' what releases it.
            SqlCon.Open()
            ' The language ID is the value of the selected list item.
            Dim languageID As Integer = CInt(cmbLanguages.SelectedValue)
            ' Reads the category table directly instead of joining Language as Page_Load does. For
            ' a language that exists, both return the same rows.
            Dim SqlString As String = "Select * from VELVIRA_Categories where Language_ID = @LanguageID"
            Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageID)
            Dim ds As New DataSet
            oda.Fill(ds)
            If ds.Tables(0).Rows.Count = 0 Then
                lblMessage.Text = "No Record Found"
            End If
            ' The grid is bound even when no rows came back, so an empty result clears the rows
            ' that were shown before.
            DgCategories.DataSource = ds
            DgCategories.DataBind()
            SqlCon.Close()
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_PageIndexChanging", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        Finally
            If SqlCon IsNot Nothing Then SqlCon.Close()
        End Try
    End Sub

    Protected Sub DgCategories_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DgCategories.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim btn As Button = CType(e.Row.FindControl("Button1"), Button)
                ' If the user cancels the confirm box, the handler returns false and the browser
                ' posts nothing back, so no server event runs for that click.
                btn.Attributes.Add("onclick", "return confirm('Are you sure you want to Delete?');")

            End If
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_PageIndexChanging", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a grid row deletes that category at once, using the row's data key, and then
    ''' reloads the grid for the current language.
    ''' </summary>
    Protected Sub DgCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgCategories.SelectedIndexChanged
        Dim SqlCon As SqlClient.SqlConnection = Nothing
        Try
            Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            SqlCon = New SqlClient.SqlConnection(ConString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("Delete From VELVIRA_Categories Where CategoryID = @CategoryID", SqlCon)
            cmd.Parameters.AddWithValue("@CategoryID", DgCategories.SelectedDataKey.Value.ToString())
            SqlCon.Open()
            ' The delete runs before the re-query on the same open connection, so the refreshed
            ' list no longer contains the removed row.
            cmd.ExecuteNonQuery()
            Dim languageID As Integer = CInt(cmbLanguages.SelectedValue)
            Dim SqlString As String = "Select * from VELVIRA_Categories where Language_ID = @LanguageID"
            Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageID)
            Dim ds As New DataSet
            oda.Fill(ds)
            If ds.Tables(0).Rows.Count = 0 Then
                lblMessage.Text = "No Record Found"
            End If
            ' Without this, the old selected index would now point at whichever category moved
            ' into the deleted row's position.
            DgCategories.SelectedIndex = -1
            DgCategories.DataSource = ds
            DgCategories.DataBind()
            SqlCon.Close()
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_SelectedIndexChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        Finally
            If SqlCon IsNot Nothing Then SqlCon.Close()
        End Try
    End Sub

    Protected Sub btnAddCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCategory.Click
        Try
            ' For example, an item value of "2" gives a languageID of 2 and the address
            ' addCategory.aspx?languageID=2.
            Dim languageID As Integer = CInt(cmbLanguages.SelectedValue)
            ' The new page gets the ID of the selected language. False: ending the response here
            ' would raise ThreadAbortException into the Catch below.
            Response.Redirect("addCategory.aspx?languageID=" & languageID, False)
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:btnAddCategory_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    Protected Sub cmbLanguages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLanguages.SelectedIndexChanged
        Try
            Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            Dim SqlCon As New SqlClient.SqlConnection(ConString)
            Dim Sq As String
            Dim languageID As Integer = CInt(cmbLanguages.SelectedValue)
            ' Stores the chosen language ID in session state for later requests; this page itself
            ' only reads the drop-down.
            Session.Add("LanguageID", languageID)
            Sq = "SELECT dbo.VELVIRA_Categories.* FROM dbo.Language INNER JOIN dbo.VELVIRA_Categories ON dbo.Language.ID = dbo.VELVIRA_Categories.Language_ID where ID = @LanguageID "
            Dim oda As New SqlClient.SqlDataAdapter(Sq, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageID)
            Dim ds As New DataSet
            Dim csbl As New SqlClient.SqlCommandBuilder(oda)
            oda.Fill(ds)
            ' Both branches bind the grid, so a language with no categories shows an empty grid
            ' rather than the previous language's rows.
            If ds.Tables(0).Rows.Count > 0 Then
                DgCategories.DataSource = ds
                DgCategories.DataBind()
                ' Clears any message left from earlier, such as "No Record Found" for the language
                ' selected before.
                lblMessage.Text = ""
            Else

                DgCategories.DataSource = ds
                DgCategories.DataBind()
                lblMessage.Text = "No Record Found"
            End If

            SqlCon.Close()
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:cmbLanguages_SelectedIndexChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub
End Class
