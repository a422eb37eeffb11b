Imports System.Web.UI.WebControls
Imports BEService

Partial Public Class manageCategories
    Inherits System.Web.UI.Page
    Dim ErrLog As ErrorLog

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Not Page.IsPostBack Then
                Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                Dim Sq As String
                Dim i As Integer
                Dim SqlCon As New SqlClient.SqlConnection(ConString)
                Sq = String.Format("SELECT * FROM dbo.Language")
                Dim oda1 As New SqlClient.SqlDataAdapter(Sq, SqlCon)
                Dim ds1 As New DataSet
                oda1.Fill(ds1)
                If ds1.Tables(0).Rows.Count > 0 Then
                    For i = 0 To ds1.Tables(0).Rows.Count - 1
                        ' Only the second column of each Language row is added. It becomes both
                        ' the text and the value of the item, which is why the first-load query
                        ' filters by name.
                        cmbLanguages.Items.Add(ds1.Tables(0).Rows(i).Item(1).ToString())
                    Next
                Else
                    Me.lblMessage.Text = "No Language has been added"
                End If
                ' This query matches the language by name. The other handlers match by Language_ID
                ' from the list position, so both ways must point to the same language.
                Dim SqlString As String = "SELECT dbo.VELVIRA_Categories.*" _
                                    & " FROM dbo.Language INNER JOIN" _
                                    & " dbo.VELVIRA_Categories ON dbo.Language.ID = dbo.VELVIRA_Categories.Language_ID" _
                                    & " where dbo.Language.Name = @Name"
                ' Fill Datagrid with Records
                Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
                ' On the first request the list selects its first entry by default, so the grid
                ' opens showing that language's categories.
                oda.SelectCommand.Parameters.AddWithValue("@Name", cmbLanguages.SelectedValue)
                Dim ds As New DataSet
                oda.Fill(ds)
                If ds.Tables(0).Rows.Count = 0 Then
                    lblMessage.Text = "No Record Found"
                Else
                    DgCategories.DataSource = ds
                    DgCategories.DataBind()
                End If
                SqlCon.Close()
            End If
            ' Load runs before the control events of a postback, so any message those handlers set
            ' is shown after this clearing.
            lblMessage.Text = ""
        Catch ex As Exception
            ' The ID returned by the log is shown to the user so the stored error can be found.
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    Protected Sub DgCategories_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles DgCategories.PageIndexChanging
        Try
            ' The grid is bound by hand, so the new page index must be set and the data bound
            ' again. Without that, the grid shows nothing after paging.
            DgCategories.PageIndex = e.NewPageIndex
            ' Re-Write the code for fill Datagrid with Records
            Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            Dim SqlCon As New SqlClient.SqlConnection(ConString)
            ' Fill leaves a connection open if it was already open, so the Close at the end is
            ' what releases it.
            SqlCon.Open()
            ' The language ID is taken from the list position, not read from the Language table.
            ' For example, the third entry (index 2) gives Language_ID 3. The list order and the
            ' IDs must therefore line up.
            Dim languageIndex As Integer = cmbLanguages.SelectedIndex + 1
            Dim SqlString As String = "Select * from VELVIRA_Categories where Language_ID = @LanguageID"
            Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageIndex)
            Dim ds As New DataSet
            oda.Fill(ds)
            If ds.Tables(0).Rows.Count = 0 Then
                lblMessage.Text = "No Record Found"
            End If
            ' Binding also happens when no rows come back, so the grid is emptied instead of
            ' keeping old rows.
            DgCategories.DataSource = ds
            DgCategories.DataBind()
            SqlCon.Close()
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_PageIndexChanging", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    Protected Sub DgCategories_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles DgCategories.RowDataBound
        Try
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim btn As Button = CType(e.Row.FindControl("Button1"), Button)
                ' When the user cancels the confirm box, it returns false and stops the postback,
                ' so no delete runs. A missing "Button1" in a row throws here and goes to the
                ' error log.
                btn.Attributes.Add("onclick", "return confirm('Are you sure you want to Delete?');")

            End If
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_PageIndexChanging", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a row is what deletes it. The key comes from the grid's data keys for the selected
    ''' row.
    ''' </summary>
    Protected Sub DgCategories_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgCategories.SelectedIndexChanged
        Try
            Dim ConString As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            Dim SqlCon As New SqlClient.SqlConnection(ConString)
            Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("Delete From VELVIRA_Categories Where CategoryID = @CategoryID", SqlCon)
            cmd.Parameters.AddWithValue("@CategoryID", DgCategories.SelectedDataKey.Value.ToString())
            ' A command needs an open connection, unlike Fill. The same open connection is used
            ' again for the refill.
            SqlCon.Open()
            cmd.ExecuteNonQuery()
            Dim languageIndex As Integer = cmbLanguages.SelectedIndex + 1
            Dim SqlString As String = "Select * from VELVIRA_Categories where Language_ID = @LanguageID"
            Dim oda As New SqlClient.SqlDataAdapter(SqlString, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageIndex)
            Dim ds As New DataSet
            oda.Fill(ds)
            If ds.Tables(0).Rows.Count = 0 Then
                lblMessage.Text = "No Record Found"
            End If
            ' The selection is cleared so that no row stays selected once the deleted row is gone.
            DgCategories.SelectedIndex = -1
            DgCategories.DataSource = ds
            DgCategories.DataBind()
            SqlCon.Close()
        Catch ex As Exception
            Dim errID As Integer = ErrLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:manageCategories.aspx:DgCategories_SelectedIndexChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & errID.ToString
        End Try
    End Sub

    Protected Sub btnAddCategory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddCategory.Click
        Try
            Dim languageID As Integer = cmbLanguages.SelectedIndex + 1
            ' The new page gets the language ID as a number derived from the list position. For
            ' example, index 0 gives languageID=1.
            Response.Redirect("addCategory.aspx?languageID=" & languageID)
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
            Dim languageIndex As Integer = cmbLanguages.SelectedIndex + 1
            ' The chosen language ID is kept in session state under "LanguageID".
            Session.Add("LanguageID", languageIndex)
            Sq = "SELECT dbo.VELVIRA_Categories.* FROM dbo.Language INNER JOIN dbo.VELVIRA_Categories ON dbo.Language.ID = dbo.VELVIRA_Categories.Language_ID where ID = @LanguageID "
            Dim oda As New SqlClient.SqlDataAdapter(Sq, SqlCon)
            oda.SelectCommand.Parameters.AddWithValue("@LanguageID", languageIndex)
            Dim ds As New DataSet
            Dim csbl As New SqlClient.SqlCommandBuilder(oda)
            oda.Fill(ds)
            If ds.Tables(0).Rows.Count > 0 Then
                DgCategories.DataSource = ds
                DgCategories.DataBind()
                lblMessage.Text = ""
            Else

                ' The empty result is still bound so that the previous language's rows disappear.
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
