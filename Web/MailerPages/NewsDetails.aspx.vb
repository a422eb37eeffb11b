' Shows one stored newsletter record, picked by the NewsID request value, in read-only labels. On
' the first request only, Page_Load runs a parameterized SELECT on VELVIRA_NewsHistory, fills a
' DataSet and copies sender, recipients, subject, attachments and body from the first row into
' labels. An empty attachment list or body gets placeholder text instead. The ID is also kept in
' Session under "NewsID". Any exception is written to the database error log, and the returned log
' ID is shown in lblMessage.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Configuration
Imports BEService

Public Class NewsDetails
    Inherits System.Web.UI.Page


    Protected WithEvents lblMessage As System.Web.UI.WebControls.Label

    Protected WithEvents lblFrom As System.Web.UI.WebControls.Label

    Protected WithEvents lblTo As System.Web.UI.WebControls.Label

    Protected WithEvents lblSubject As System.Web.UI.WebControls.Label

    Protected WithEvents lblAttachments As System.Web.UI.WebControls.Label

    Protected WithEvents lblNewsAttach As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The declaration for the body of the news
    ''' </summary>
    Protected WithEvents lblBody As System.Web.UI.WebControls.Label

    ''' <summary>
    ''' The declaration for the news body tag for the label
    ''' </summary>
    Protected WithEvents lblNewsBody As System.Web.UI.WebControls.Label

    Protected WithEvents NewsHistoryDS As System.Web.UI.WebControls.SqlDataSource

    ''' <summary>
    ''' This is the master class for making the error logs
    ''' </summary>
    Dim errLog As New BEService.ErrorLog

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            If Not IsPostBack Then
                ' Request.Params searches the query string, form, cookies and server variables; a
                ' non-numeric value fails the implicit Integer conversion and ends in the Catch
                ' block.
                Dim NewsID As Integer = Request.Params("NewsID")
                Session.Add("NewsID", NewsID)

                Dim ConnectionStr As String = System.Configuration.ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString

                Dim DBConn As New SqlClient.SqlConnection(ConnectionStr)

                Dim StrSql As String = "Select * from VELVIRA_NewsHistory where NewsID = @NewsID "

                Dim SqlAdapterAllNews As New SqlClient.SqlDataAdapter(StrSql, DBConn)
                SqlAdapterAllNews.SelectCommand.Parameters.AddWithValue("@NewsID", NewsID)

                Dim DSAllNews As New DataSet()

                Dim bldCommand As New SqlCommandBuilder(SqlAdapterAllNews)


                ' Fill opens the connection itself when it is closed and closes it again
                ' afterwards.
                SqlAdapterAllNews.Fill(DSAllNews)

                ' Rows(0) expects the ID to match a row; with none, an IndexOutOfRangeException
                ' goes to the Catch block. ToString turns a database NULL into an empty string.
                lblFrom.Text = Server.HtmlEncode(DSAllNews.Tables(0).Rows(0).Item("NewsFrom").ToString())
                lblTo.Text = Server.HtmlEncode(DSAllNews.Tables(0).Rows(0).Item("NewsTo").ToString())
                lblSubject.Text = Server.HtmlEncode(DSAllNews.Tables(0).Rows(0).Item("NewsSubject").ToString())


                ' When the attachment value is empty or NULL, only lblNewsAttach gets the notice;
                ' otherwise only lblAttachments gets the encoded text.
                If DSAllNews.Tables(0).Rows(0).Item("NewsAttach").ToString() = "" Then
                    lblNewsAttach.Text = "No Attached Files"
                Else
                    lblAttachments.Text = Server.HtmlEncode(DSAllNews.Tables(0).Rows(0).Item("NewsAttach").ToString())
                End If

                If DSAllNews.Tables(0).Rows(0).Item("NewsBody").ToString() = "" Then
                    lblNewsBody.Text = "No Body for this NewsLetter"
                Else
                    ' The body is assigned without encoding, so any markup it holds is rendered.
                    lblBody.Text = DSAllNews.Tables(0).Rows(0).Item("NewsBody").ToString()
                End If

                DBConn.Close()

            End If

            ' This also runs on postbacks, clearing an earlier error message once loading
            ' succeeds.
            lblMessage.Text = ""
        Catch ex As Exception

            ' The shared logging call returns the ID of the stored error row, shown to the user as
            ' a reference number.
            Dim Err_DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, _
                                                                                     "VELVIRA:NewsDetails.aspx:Page_Load", _
                                                                                     "VELVIRA User")

            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site " & _
                                "admin or try again later.<br>Technical Info No.:" & Err_DB_ID.ToString

        End Try

    End Sub



End Class
