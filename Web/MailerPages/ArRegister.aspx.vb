' Runs an Arabic-language contact and subscription form. On first load it fills a category check
' list from the database. On submit, CheckBox1 chooses the path. The contact path records the
' request and mails the form details to the address in the 'ArThanks' auto-respond row. The
' subscribe path rejects known addresses, then inserts the subscriber and its chosen categories,
' mails its details and sends the visitor a confirmation mail with a signed link. Each handler
' logs any exception and shows the logged error id.
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.SqlDbType
Imports System.Net.Mail
Imports System.IO
Imports System.Configuration


Partial Public Class ArRegister
    Inherits System.Web.UI.Page
    Private ErrLog As New BEService.ErrorLog
    ''' <summary>
    ''' Service object used by the submit handler for the contact, history and subscriber inserts. A
    ''' new one is created with each page instance.
    ''' </summary>
    Private VELVIRAObject As New BEService.VELVIRA
    ''' <summary>
    ''' Set in Page_Load on every request, postbacks included, so btnSubmit_Click, which runs after
    ''' Load, always finds it filled.
    ''' </summary>
    Private sIPAddress As String




    ''' <summary>
    ''' Binds the categories only on the first request, and clears lblMessage on every request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim sqlConnection As SqlConnection = Nothing
        Try
            ' The forwarded-for header is tried first, so a request that passed through a proxy
            ' records the value that proxy reports. When the header is absent or empty, the direct
            ' peer address is used instead. The header value is stored as it comes, even if it
            ' holds several addresses.
            sIPAddress = Request.ServerVariables.Item("HTTP_X_FORWARDED_FOR")
            If String.IsNullOrEmpty(sIPAddress) Then
                sIPAddress = Request.ServerVariables.Item("REMOTE_ADDR")
            End If
            If Not (IsPostBack) Then
                Dim Da As SqlDataAdapter
                Dim dsDataSet As DataSet
                Dim Connectionstring As String
                Connectionstring = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                sqlConnection = New SqlConnection(Connectionstring)
                sqlConnection.Open()
                ' String.Format has no placeholders here, so it returns the literal query. The
                ' query takes only categories whose language row is named 'Ar'.
                Dim sqlstring As String = String.Format("SELECT VELVIRA_Categories.* FROM Language INNER JOIN VELVIRA_Categories ON Language.ID = VELVIRA_Categories.Language_ID where Language.Name ='Ar'")
                Da = New SqlDataAdapter(sqlstring, sqlConnection)
                dsDataSet = New DataSet
                Da.Fill(dsDataSet)
                If dsDataSet.Tables(0).Rows.Count = 0 Then
                    lblMessage2.Text = "No Categories added"
                Else
                    ' Clears any selection before the new items are bound.
                    chkCategory.SelectedIndex = -1
                    chkCategory.DataSource = dsDataSet
                    chkCategory.DataTextField = "CategoryName"
                    chkCategory.DataValueField = "CategoryID"
                    chkCategory.DataBind()
                    ' The connection is also closed in Finally. Closing an already closed
                    ' SqlConnection does nothing.
                    sqlConnection.Close()
                End If
            End If
            ' Runs on every request, so an old message does not carry over. The submit handler
            ' runs after Load and may set the label again.
            lblMessage.Text = ""
        Catch ex As Exception
            Dim ErrorID As Integer
            ' The returned id is shown to the user so a report can be matched to the logged row.
            ErrorID = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ArRegister.aspx:Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & ErrorID.ToString
        Finally
            ' Covers the error path and the empty-category case, where the Close inside the Else
            ' is skipped.
            If sqlConnection IsNot Nothing Then sqlConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The order of steps matters here. The database writes happen before any mail is built, so a
    ''' mail or lookup failure still leaves the inserted rows in place. The failure is then logged
    ''' by the catch.
    ''' </summary>
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Dim SqlConnection1 As SqlConnection = Nothing
        Try
            ' Unchecked means a contact request. Checked means a subscription with category
            ' choices.
            If Not CheckBox1.Checked Then
                Dim connectionstring As String
                Dim sSqlCmd As String
                Dim Email As String
                Dim FromEmailAddress As MailAddress
                Dim Da As SqlDataAdapter
                Dim ds As DataSet
                Dim message As String
                Dim mailMsg As MailMessage
                Dim smtp As SmtpClient

                Dim CmdEmail As String

                Dim maxCount As Integer
                Dim Command As SqlCommand

                connectionstring = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                SqlConnection1 = New SqlConnection(connectionstring)
                SqlConnection1.Open()
                sSqlCmd = "Select Count(Email) From VELVIRA_Contacts Where Email = @Email"

                Command = New SqlCommand(sSqlCmd, SqlConnection1)
                Command.Parameters.AddWithValue("@Email", txtEmail.Text)
                ' COUNT always returns one row, so a new address gives 0. The Object result is
                ' converted implicitly to Integer.
                maxCount = Command.ExecuteScalar

                'New requests from clients for contacting them.
                If maxCount > 0 Then
                    ' A known contact gets only a history row; no new contact row is added.
                    VELVIRAObject.InsertContactsHistory(txtFirstName.Text, txtCompany.Text, txtEmail.Text, txtComment.Text, txtTelephone.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, ddlCountries.SelectedValue, sIPAddress)

                    'Response the client.
                    CmdEmail = String.Format("Select * from VELVIRA_AutoRespond where type='ArThanks'")
                    Da = New SqlDataAdapter(CmdEmail, SqlConnection1)
                    ds = New DataSet
                    Da.Fill(ds)
                    ' Reads the first 'ArThanks' row. If no such row exists, Rows(0) throws and
                    ' the catch logs it. The stored RespondBody becomes the on-page reply.
                    lblMessage.Text = ds.Tables(0).Rows(0).Item("RespondBody").ToString
                    smtp = New SmtpClient()
                    smtp.Host = ConfigurationManager.AppSettings("MailServer")
                    smtp.Port = 25
                    mailMsg = New MailMessage
                    Email = txtEmail.Text
                    ' The sender is the address the visitor typed. A malformed address makes
                    ' MailAddress throw, which lands in the catch after the history row was
                    ' already written.
                    FromEmailAddress = New MailAddress(Email)
                    mailMsg.From = FromEmailAddress
                    ' The recipient is the row's RespondFrom address, so this mail goes to the
                    ' site's own inbox, not to the visitor.
                    mailMsg.To.Add(ds.Tables(0).Rows(0).Item("RespondFrom").ToString)
                    mailMsg.Subject = "Contact Details"
                    ' Each field is HTML-encoded because the body is sent as HTML. Title and first
                    ' name are joined with no space between them.
                    message = "Name: " + Server.HtmlEncode(txtTitle.Text.Trim) + Server.HtmlEncode(txtFirstName.Text) + _
                        "<br>Company: " + Server.HtmlEncode(txtCompany.Text) + _
                        "<br>Telephone: " + Server.HtmlEncode(txtTelephone.Text) + _
                        "<br>Email: " + Server.HtmlEncode(txtEmail.Text) + _
                        "<br>Comment: " + Server.HtmlEncode(txtComment.Text)
                    mailMsg.IsBodyHtml = True
                    mailMsg.Body = message
                    smtp.Send(mailMsg)
                    ' Clears the form only after the send succeeded.
                    ResetControls()
                Else
                    ' For a new address, the history row is written first, then the contact
                    ' insert. If InsertContacts returns False, nothing is mailed and the form
                    ' keeps its values, with lblMessage left empty from Load.
                    VELVIRAObject.InsertContactsHistory(txtFirstName.Text, txtCompany.Text, txtEmail.Text, txtComment.Text, txtTelephone.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, ddlCountries.SelectedValue, sIPAddress)
                    If VELVIRAObject.InsertContacts(txtTitle.Text.Trim, txtFirstName.Text, txtTelephone.Text, txtCompany.Text, txtEmail.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, sIPAddress, ddlCountries.SelectedValue) Then
                        'Response the client.
                        CmdEmail = String.Format("Select * from VELVIRA_AutoRespond where type='ArThanks'")
                        Da = New SqlDataAdapter(CmdEmail, SqlConnection1)
                        ds = New DataSet
                        Da.Fill(ds)
                        lblMessage.Text = ds.Tables(0).Rows(0).Item("RespondBody").ToString
                        smtp = New SmtpClient()
                        smtp.Host = ConfigurationManager.AppSettings("MailServer")
                        smtp.Port = 25
                        mailMsg = New MailMessage
                        Email = txtEmail.Text
                        FromEmailAddress = New MailAddress(Email)
                        mailMsg.From = FromEmailAddress
                        mailMsg.To.Add(ds.Tables(0).Rows(0).Item("RespondFrom").ToString)
                        mailMsg.Subject = "Contact Details"
                        ' Unlike the known-contact mail, this body lists every field plus the IP
                        ' address and country.
                        message = "Dear Admin,<br>You have received a new message from " + Server.HtmlEncode(txtEmail.Text) + ", here is the message details:<br>First Name: " + Server.HtmlEncode(txtTitle.Text.Trim) + Server.HtmlEncode(txtFirstName.Text.Trim) + "<br>Company: " + Server.HtmlEncode(txtCompany.Text.Trim) + "<br>Telephone: " + Server.HtmlEncode(txtTelephone.Text.Trim) + "<br>Email: " + Server.HtmlEncode(txtEmail.Text.Trim) + "<br>Comment: " + Server.HtmlEncode(txtComment.Text.Trim) + "<br>Last Name: " + Server.HtmlEncode(txtLastName.Text) + "<br>Address 1: " + Server.HtmlEncode(txtAddress1.Text) + "<br>Address 2: " + Server.HtmlEncode(txtAddress2.Text) + "<br>City: " + Server.HtmlEncode(txtCity.Text) + "<br>State: " + Server.HtmlEncode(txtState.Text) + "<br>Postal: " + Server.HtmlEncode(txtPostal.Text) + "<br>Fax: " + Server.HtmlEncode(txtFax.Text) + "<br>IP Address: " + Server.HtmlEncode(sIPAddress) + "<br>Country: " + Server.HtmlEncode(ddlCountries.SelectedValue)
                        mailMsg.IsBodyHtml = True
                        mailMsg.Body = message
                        smtp.Send(mailMsg)
                        ResetControls()
                    End If
                End If
            Else
                'The client needs registeration.
                Dim connectionstring As String
                Dim sSqlCmd As String
                Dim maxCount As Integer
                Dim Command As SqlCommand
                connectionstring = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString
                SqlConnection1 = New SqlConnection(connectionstring)
                SqlConnection1.Open()
                ' Subscribers are checked in a different table from contacts, so one address can
                ' be both a contact and a subscriber.
                sSqlCmd = "Select Count(EmailAddress) From VELVIRA_Subscribers Where EmailAddress = @EmailAddress"

                Command = New SqlCommand(sSqlCmd, SqlConnection1)
                Command.CommandText = sSqlCmd
                Command.Parameters.AddWithValue("@EmailAddress", txtEmail.Text)
                maxCount = Command.ExecuteScalar

                If maxCount > 0 Then
                    ' The label shows that the address already exists, and nothing is inserted.
                    lblMessage.Text = "هذا البريد الألكتروني موجود"
                Else
                    VELVIRAObject.InsertSubsciber(txtTitle.Text.Trim, txtFirstName.Text, txtCompany.Text, txtTelephone.Text, txtEmail.Text, txtComment.Text, 0, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, sIPAddress, ddlCountries.SelectedValue)
                    ' The id of the row InsertSubsciber just added, found by its address (checked
                    ' as new above). The category links below use that id.
                    Command.CommandText = "Select Max(SubscriberID) from VELVIRA_Subscribers Where EmailAddress = @EmailAddress"

                    Dim subscriberMaxID As Integer
                    ' Max picks the highest id if several rows share the address.
                    subscriberMaxID = Command.ExecuteScalar
                    Dim x As Integer
                    ' Each checked item gets one link row; with none checked, no links are
                    ' written. A fresh command is made per row so parameters do not pile up on one
                    ' command. Example: items 0 and 2 checked gives two inserts with the same
                    ' subscriber id.
                    For x = 0 To chkCategory.Items.Count - 1
                        If chkCategory.Items.Item(x).Selected = True Then
                            Dim SQLCategory As String
                            SQLCategory = "Insert Into VELVIRA_SubscriberCategory(Subscriber_ID,Category_ID)values(@SubscriberID,@CategoryID)"
                            Command = New SqlCommand(SQLCategory, SqlConnection1)
                            Command.Parameters.AddWithValue("@SubscriberID", subscriberMaxID)
                            ' Value holds the CategoryID bound in Page_Load and is passed as a
                            ' string.
                            Command.Parameters.AddWithValue("@CategoryID", chkCategory.Items(x).Value)
                            Command.ExecuteNonQuery()
                        End If
                    Next x

                    'Response the client.
                    If maxCount >= 0 Then
                        Dim CmdEmail As String
                        CmdEmail = String.Format("Select * from VELVIRA_AutoRespond where type='ArThanks'")
                        Dim Da As SqlDataAdapter
                        Dim ds As DataSet
                        Da = New SqlDataAdapter(CmdEmail, SqlConnection1)
                        ds = New DataSet
                        Da.Fill(ds)
                        ' The 'ArThanks' body is shown on the page, just as on the contact path.
                        lblMessage.Text = ds.Tables(0).Rows(0).Item("RespondBody").ToString
                        Dim smtpServer As New SmtpClient()
                        smtpServer.Host = ConfigurationManager.AppSettings("MailServer")
                        smtpServer.Port = 25
                        Dim mailMsg As New MailMessage
                        Dim FromEmailAddress As MailAddress
                        Dim fromEmail As String
                        Dim toAddress As String
                        fromEmail = txtEmail.Text
                        FromEmailAddress = New MailAddress(fromEmail)
                        mailMsg.From = FromEmailAddress
                        toAddress = ds.Tables(0).Rows(0).Item("RespondFrom").ToString
                        mailMsg.To.Add(toAddress)
                        ' This first mail sends the subscriber's details to the site's RespondFrom
                        ' address, with the visitor as sender.
                        mailMsg.Subject = "Subscriber Details"
                        Dim message As String
                        message = "Name: " + Server.HtmlEncode(txtTitle.Text.Trim) + Server.HtmlEncode(txtFirstName.Text) + "<br>Company: " + Server.HtmlEncode(txtCompany.Text) + "<br>Telephone: " + Server.HtmlEncode(txtTelephone.Text) + "<br>Email: " + Server.HtmlEncode(txtEmail.Text) + "<br>Comment: " + Server.HtmlEncode(txtComment.Text)
                        mailMsg.IsBodyHtml = True
                        mailMsg.Body = message
                        smtpServer.Send(mailMsg)

                        Dim CmdEmail2 As String
                        ' The 'Ar' row drives the visitor's confirmation mail: its sender, display
                        ' name, subject, body, greeting flags and attachments.
                        CmdEmail2 = String.Format("Select * from VELVIRA_AutoRespond where type='Ar'")
                        Dim Da2 As SqlDataAdapter
                        Dim ds2 As DataSet
                        Da2 = New SqlDataAdapter(CmdEmail2, SqlConnection1)
                        ds2 = New DataSet
                        Da2.Fill(ds2)
                        Dim smtpServer2 As New SmtpClient()
                        smtpServer2.Host = ConfigurationManager.AppSettings("MailServer")
                        smtpServer2.Port = 25
                        Dim mailMsg2 As New MailMessage
                        Dim FromEmailAddress2 As MailAddress
                        Dim strDispName As String
                        Dim strFrm As String
                        strDispName = ds2.Tables(0).Rows(0).Item("DisplayName").ToString
                        strFrm = ds2.Tables(0).Rows(0).Item("RespondFrom").ToString
                        FromEmailAddress2 = New MailAddress(strFrm, strDispName)
                        mailMsg2.From = FromEmailAddress2

                        ' This mail goes to the visitor's typed address.
                        mailMsg2.To.Add(txtEmail.Text)
                        mailMsg2.Subject = ds2.Tables(0).Rows(0).Item("RespondSubject").ToString
                        Dim IncludeTitle, IncludeFirstName As String
                        Dim Body As String = ""

                        Dim PersonalizeCont As String = ds2.Tables(0).Rows(0).Item("RespondPersonalize").ToString
                        IncludeTitle = ds2.Tables(0).Rows(0).Item("Title").ToString
                        IncludeFirstName = ds2.Tables(0).Rows(0).Item("FirstName").ToString
                        ' The greeting is built only when RespondPersonalize is exactly "Yes". The
                        ' Title and FirstName flags each add their field after a space, and a
                        ' comma follows only the first name. Example: Greeting "Dear", both flags
                        ' "Yes", title "Dr", name "Sam" gives "Dear Dr Sam,". If only Title is
                        ' "Yes", no comma is added.
                        If PersonalizeCont = "Yes" Then
                            Dim bdyText As String
                            bdyText = ds2.Tables(0).Rows(0).Item("Greeting").ToString
                            If IncludeTitle = "Yes" Then
                                bdyText = bdyText + " " + Server.HtmlEncode(txtTitle.Text.Trim)
                            End If
                            If IncludeFirstName = "Yes" Then
                                bdyText = bdyText + " " + Server.HtmlEncode(txtFirstName.Text) + ","
                            End If
                            Body = bdyText
                        End If

                        Dim message2 As String
                        message2 = ds2.Tables(0).Rows(0).Item("RespondBody").ToString

                        lnkconfirm.NavigateUrl = ConfigurationManager.AppSettings("WebSiteURL") + "RegisterConfirm.aspx?SubscriberEmail=SubEmail".Replace("SubEmail", Server.UrlEncode(txtEmail.Text)) + "&Code=" + Server.UrlEncode(TalneTix.DataProtection.Sign(txtEmail.Text))

                        Dim CompleteResponse As String
                        ' Greeting, then the stored body, then a rule and the link. The URL is
                        ' HTML-encoded because it sits inside an attribute, which turns & into
                        ' &amp;.
                        CompleteResponse = Body & message2 & "<hr color=#808080 size=4>Please <a href=""" & Server.HtmlEncode(lnkconfirm.NavigateUrl) & """>Click here</a> to confirm."

                        Dim CheckAttachment As String
                        ' fullAttach holds file paths separated by commas. The Object is converted
                        ' to String, so a null database value throws here.
                        CheckAttachment = ds2.Tables(0).Rows(0).Item("fullAttach")

                        ' An empty value adds no attachments. Otherwise each path is opened by the
                        ' Attachment constructor, and a missing file throws before any send.
                        If Not CheckAttachment.Length = 0 Then
                            Dim attachFile() As String = CheckAttachment.Split(","c)
                            Dim j As Integer
                            For j = 0 To attachFile.Length - 1
                                Dim file As Attachment
                                file = New System.Net.Mail.Attachment(attachFile(j))
                                mailMsg2.Attachments.Add(file)
                            Next
                        End If

                        mailMsg2.IsBodyHtml = True
                        mailMsg2.Body = CompleteResponse
                        smtpServer2.Send(mailMsg2)
                        ' Disposing the message closes its attachment files.
                        mailMsg2.Dispose()

                        ' Clears the form only after both mails were sent.
                        ResetControls()
                    Else
                        Response.Write("Error")
                    End If

                    ' Also closed in Finally, which covers the duplicate and error paths.
                    SqlConnection1.Close()
                End If
            End If

        Catch ex As Exception
            Dim ErrorID As Integer
            ErrorID = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ArRegister.aspx:btnSubmit_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & ErrorID.ToString
        Finally
            If SqlConnection1 IsNot Nothing Then SqlConnection1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Shows the category list only while the subscribe option is checked, matching the path
    ''' btnSubmit_Click takes.
    ''' </summary>
    Protected Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked = True Then
            chkCategory.Visible = True
        Else
            chkCategory.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Clears only title, first name, company, telephone, email, comment and the category choices.
    ''' Last name, address, city, state, postal, fax and country keep their values.
    ''' </summary>
    Private Sub ResetControls()
        txtTitle.Text = ""
        txtFirstName.Text = ""
        txtCompany.Text = ""
        txtTelephone.Text = ""
        txtEmail.Text = ""
        txtComment.Text = ""
        For Each item As ListItem In chkCategory.Items
            item.Selected = False
        Next
    End Sub

    Protected Sub btnArRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArRegister.Click
        Try
            ' Passing False lets the response end normally instead of aborting the thread. The
            ' catch is there for any other exception.
            Response.Redirect("Register.aspx", False)
        Catch ex As Exception
            Dim ErrorID As Integer
            ErrorID = BEService.ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:ArRegister.aspx:btnArRegister_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & ErrorID.ToString
        End Try
    End Sub
End Class
