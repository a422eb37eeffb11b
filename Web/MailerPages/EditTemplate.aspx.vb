Imports System.Data.SqlClient
Imports System.Configuration
Imports BEService

Public Class EditTemplate
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    Private errLog As New BEService.ErrorLog

    ''' <summary>
    ''' Reloads the template row by its ID, copies the name box and editor text into it, saves, then
    ''' returns to the template list.
    ''' </summary>
    Protected Sub Editbtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Editbtn.Click
        Try

            ' Request.Params gives a string; a missing or non-numeric TemplateID fails this
            ' conversion and is logged below.
            Dim TemplateID As Integer = Request.Params("TemplateID")
            ' Both handlers read the same connection string entry from the configuration file.
            Dim connectionString As String = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
            Dim connection = New SqlConnection(connectionString)
            ' Because TemplateID is an Integer, only digits can go into this query text.
            Dim strsql As String = String.Format("Select * from VELVIRA_Templates where TemplateID = {0} ", TemplateID)
            Dim DA = New SqlDataAdapter(strsql, connection)
            Dim DS = New DataSet
            ' The builder generates the UPDATE that DA.Update runs; this needs the select to
            ' return the table's primary key.
            Dim comm As New SqlCommandBuilder(DA)
            ' Fill opens the closed connection itself and closes it again afterwards.
            DA.Fill(DS)
            ' With no matching template, Rows(0) throws and the error is logged.
            DS.Tables(0).Rows(0).Item("TemplateName") = Templatetxt.Text
            DS.Tables(0).Rows(0).Item("TemplateBody") = CuteEditor1.Text


            ' Update reopens the connection and sends only the changed rows, which here is the one
            ' fetched template.
            DA.Update(DS)
            connection.Close()

            ' Response.Redirect ends the request by raising ThreadAbortException, so a successful
            ' save also leaves through an exception.
            Response.Redirect("manageTemplates.aspx")
        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            ' The log call returns the stored error's ID, which the message shows so the entry can
            ' be found later.
            Dim L_ErrID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:EditTemplate.aspx:Editbtn_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & L_ErrID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Fills the name box and editor from the template named by the TemplateID request parameter.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Loading only on the first request keeps postbacks from overwriting the user's edits
            ' before Editbtn_Click reads them.
            If Not IsPostBack Then

                Dim TemplateID As Integer = Request.Params("TemplateID")
                Dim connectionString As String = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                Dim connection = New SqlConnection(connectionString)
                Dim strsql As String = String.Format("Select * from VELVIRA_Templates where TemplateID = {0} ", TemplateID)
                Dim DA = New SqlDataAdapter(strsql, connection)
                Dim DS = New DataSet
                Dim comm As New SqlCommandBuilder(DA)
                DA.Fill(DS)
                ' ToString turns a database null into an empty string rather than failing.
                Templatetxt.Text = DS.Tables(0).Rows(0).Item("TemplateName").ToString
                CuteEditor1.Text = DS.Tables(0).Rows(0).Item("TemplateBody").ToString


            End If
            ' Load runs before the click handler, so clearing here still lets Editbtn_Click's
            ' error text show.
            lblMessage.Text = ""

        Catch ex As Exception
            Dim L_ErrID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:EditTemplate.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & L_ErrID.ToString
        End Try
    End Sub
End Class
