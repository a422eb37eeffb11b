' Runs a contact and subscription form. On the first request it loads the English categories into
' a check list. On submit it either records an inquiry or creates a subscriber with the chosen
' categories. Either way it mails a summary to an administrator address read from
' VELVIRA_AutoRespond, and a subscriber also gets an auto-response with a confirmation link.
' Page_Load stores the caller's IP address in a field that the click handler passes to every
' insert, so Load must run before the click in the same request. A failed send is logged and
' appended to lblMessage without stopping the flow, while any other error shows a generic message
' with the number of its log entry.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports BEService

''' <summary>
''' Handles both visitor paths: with CheckBox1 unchecked the form is an inquiry stored in
''' VELVIRA_Contacts, and with it checked the form is a subscription stored in
''' VELVIRA_Subscribers.
''' </summary>
Public Class Register
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim ErrLog As New ErrorLog
    ''' <summary>
    ''' One instance per page request. It performs the contact, history and subscriber inserts that
    ''' btnRegister_Click asks for.
    ''' </summary>
    Dim VELVIRAObject As New VELVIRA
    ''' <summary>
    ''' Set on every Page_Load, including postbacks. It is then passed unchanged to each insert in
    ''' btnRegister_Click.
    ''' </summary>
    Dim sIPAddress As String

    ''' <summary>
    ''' Finds the caller's address on every request, binds the category list only on the first
    ''' request, and clears the status label. Later postbacks read the category items kept from that
    ''' first binding.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MyConnection As SqlClient.SqlConnection = Nothing
        Try
            sIPAddress = Request.ServerVariables("HTTP_X_FORWARDED_FOR")
            If String.IsNullOrEmpty(sIPAddress) Then
                sIPAddress = Request.ServerVariables("REMOTE_ADDR")
            End If

            If Not IsPostBack Then
                Dim MyConnectionString As String
                Dim MySelectQuery As String
                Dim MyCommand As SqlClient.SqlDataAdapter
                Dim MyData As DataSet
                '' Retrieve the connection string stored in the Web.config file.
                MyConnectionString = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString

                '' Connect to the database.
                MyConnection = New SqlClient.SqlConnection(MyConnectionString)

                ' If the query finds no categories, the connection stays open past the Else branch
                ' and is closed only by the Finally block.
                MyConnection.Open()
                '' Define the Select statement.
                MySelectQuery = String.Format("SELECT VELVIRA_Categories.*" & _
                              " FROM Language INNER JOIN VELVIRA_Categories ON Language.ID = VELVIRA_Categories.Language_ID where Language.Name ='En'")
                '' Execute the Select command.
                MyCommand = New SqlClient.SqlDataAdapter(MySelectQuery, MyConnection)
                MyData = New DataSet()
                MyCommand.Fill(MyData)
                ' Tables(0) exists even when no category rows match, because Fill always creates
                ' the result table for a SELECT.
                If MyData.Tables(0).Rows.Count = 0 Then
                    lblMessage2.Text = "No Categories added"
                Else
                    'Display data in a CheckBoxList Web server control.
                    chkCategory.SelectedIndex = -1
                    ' Text comes from CategoryName and Value from CategoryID. btnRegister_Click
                    ' later inserts those values as Category_ID.
                    chkCategory.DataSource = MyData
                    chkCategory.DataTextField = "CategoryName"
                    chkCategory.DataValueField = "CategoryID"
                    chkCategory.DataBind()
                    MyConnection.Close()
                End If
            End If
            ' Load runs before control events, so a message set by a click handler on this
            ' postback is not wiped here.
            lblMessage.Text = ""
        Catch ex As Exception
            ' The log call returns a row ID that is shown to the visitor, so a report can be
            ' matched to its log entry.
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:Page_Load", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & DB_ID.ToString
        Finally
            ' Close can be called more than once, so this is harmless after the close in the Try
            ' block.
            If MyConnection IsNot Nothing Then MyConnection.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Unchecked CheckBox1 takes the inquiry path. An email already in VELVIRA_Contacts only adds a
    ''' history row, while a new email adds history plus a contact. Checked CheckBox1 takes the
    ''' subscription path: a duplicate email stops with a message, otherwise the subscriber, the
    ''' category links, an admin mail and an auto-response are created in that order.
    ''' </summary>
    Protected Sub btnRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim MyConnection As SqlClient.SqlConnection = Nothing
        Try
            If CheckBox1.Checked = False Then
                Dim MyConnectionString As String
                Dim MySelectQuery As String
                Dim Command As SqlCommand
                Dim ReturnValue As Integer
                ''Select the Mailing list from DB with respecting to the table of email it, 
                '' Retrieve the connection string stored in the Web.config file.
                MyConnectionString = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString

                '' Connect to the database.
                MyConnection = New SqlClient.SqlConnection(MyConnectionString)

                '' Open the connection.
                MyConnection.Open()

                '' Define the Select statement.
                MySelectQuery = "Select Count(Email) From VELVIRA_Contacts Where Email = @Email"

                '' Execute the Select command.
                Command = New SqlCommand(MySelectQuery, MyConnection)
                ' The address goes in as a parameter, so its text is never spliced into the SQL.
                ' The match is exact, so surrounding spaces make a different address.
                Command.Parameters.AddWithValue("@Email", txtEmail.Text)

                '' Return one value.
                ReturnValue = CType(Command.ExecuteScalar(), Integer)
                ' A repeat inquirer is not inserted again as a contact. Only the history row and
                ' the admin notice are produced.
                If ReturnValue > 0 Then
                    ''----------View the auto respond and send it through and display it--------------

                    VELVIRAObject.InsertContactsHistory(txtFirstName.Text, txtcompany.Text, txtEmail.Text, txtComment.Text, txtTelephone.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, ddlCountries.SelectedValue, sIPAddress)

                    Dim MySelectQuery2 As String
                    MySelectQuery2 = String.Format("Select * from VELVIRA_AutoRespond where type='EnThanks'")
                    Dim Command2 As New SqlDataAdapter(MySelectQuery2, MyConnection)
                    Dim MyData As New DataSet()
                    Command2.Fill(MyData)
                    ' If no 'EnThanks' row exists, Rows(0) throws into the outer handler after the
                    ' history row is already saved. Otherwise RespondBody becomes the on-screen
                    ' thanks.
                    lblMessage.Text = MyData.Tables(0).Rows(0).Item("RespondBody").ToString
                    Dim RespondFrom As String
                    Dim SmtpMail As New Mail.SmtpClient

                    ''Send email to admin
                    SmtpMail.Host = ConfigurationManager.AppSettings("MailServer")
                    SmtpMail.Port = 25
                    Dim MyMessage As New Mail.MailMessage()
                    Dim body As String

                    ' The visitor's own address is used as the sender. A malformed address makes
                    ' MailAddress throw, and the outer generic handler then replaces the thanks
                    ' text.
                    RespondFrom = txtEmail.Text
                    Dim from As New Mail.MailAddress(RespondFrom)
                    MyMessage.From = from
                    ' The admin recipient is the RespondFrom column of the same 'EnThanks' row.
                    MyMessage.To.Add(MyData.Tables(0).Rows(0).Item("RespondFrom").ToString)
                    MyMessage.Subject = "Contact Details"

                    ' Every visitor value is HTML-encoded because the body is sent as HTML. For
                    ' example, "<b>" in the comment arrives as literal text.
                    body = "Name: " & Server.HtmlEncode(txtTitle.Text.Trim) & Server.HtmlEncode(txtFirstName.Text) & "<br>Company: " & Server.HtmlEncode(txtcompany.Text) & "<br>Telephone: " & Server.HtmlEncode(txtTelephone.Text) & "<br>Email: " & Server.HtmlEncode(txtEmail.Text) & "<br>Comment: " & Server.HtmlEncode(txtComment.Text)
                    MyMessage.IsBodyHtml = True
                    MyMessage.Body = body

                    Try
                        ' A send failure is caught here, so the thanks text stays on screen with
                        ' the error and log number appended, and the form is still reset.
                        SmtpMail.Send(MyMessage)
                    Catch ex As Exception
                        Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
                        lblMessage.Text = lblMessage.Text & "<br>" & ex.Message & " ::: Technical Info No.:" & DB_ID.ToString
                    End Try

                    ResetControls()

                Else

                    ' The history row is written before InsertContacts runs. If InsertContacts
                    ' returns False, no message is set and the form keeps its values.
                    VELVIRAObject.InsertContactsHistory(txtFirstName.Text, txtcompany.Text, txtEmail.Text, txtComment.Text, txtTelephone.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, ddlCountries.SelectedValue, sIPAddress)

                    ''Insert the user information and send an email
                    If VELVIRAObject.InsertContacts(txtTitle.Text.Trim, txtFirstName.Text, txtTelephone.Text, txtcompany.Text, txtEmail.Text, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, sIPAddress, ddlCountries.SelectedValue) Then
                        ''----------View the auto respond and send it through and display it--------------
                        Dim MySelectQuery2 As String
                        ' Reached only when InsertContacts reports success. From here on it
                        ' repeats the admin-notice steps of the repeat-inquiry branch.
                        MySelectQuery2 = String.Format("Select * from VELVIRA_AutoRespond where type='EnThanks'")
                        Dim Command2 As New SqlDataAdapter(MySelectQuery2, MyConnection)
                        Dim MyData As New DataSet()
                        Command2.Fill(MyData)
                        lblMessage.Text = MyData.Tables(0).Rows(0).Item("RespondBody").ToString
                        Dim RespondFrom As String
                        Dim SmtpMail As New Mail.SmtpClient

                        ''Send to admin
                        SmtpMail.Host = ConfigurationManager.AppSettings("MailServer")
                        SmtpMail.Port = 25
                        Dim MyMessage As New Mail.MailMessage()
                        Dim body As String

                        RespondFrom = txtEmail.Text
                        Dim from As New Mail.MailAddress(RespondFrom)
                        MyMessage.From = from
                        MyMessage.To.Add(MyData.Tables(0).Rows(0).Item("RespondFrom").ToString)
                        MyMessage.Subject = "Contact Details"

                        body = "Name: " & Server.HtmlEncode(txtTitle.Text) & Server.HtmlEncode(txtFirstName.Text) & "<br>Company: " & Server.HtmlEncode(txtcompany.Text) & "<br>Telephone: " & Server.HtmlEncode(txtTelephone.Text) & "<br>Email: " & Server.HtmlEncode(txtEmail.Text) & "<br>Comment: " & Server.HtmlEncode(txtComment.Text)
                        MyMessage.IsBodyHtml = True
                        MyMessage.Body = body

                        Try
                            ' As above, a failed admin notice is logged and shown but does not
                            ' block ResetControls.
                            SmtpMail.Send(MyMessage)
                        Catch ex As Exception
                            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
                            lblMessage.Text = lblMessage.Text & "<br>" & ex.Message & " ::: Technical Info No.:" & DB_ID.ToString
                        End Try
                        ResetControls()
                    End If
                End If

            Else
                Dim MyConnectionString As String
                Dim MySelectQuery As String
                Dim Command As SqlCommand
                Dim ReturnValue As Integer
                'Select the Mailing list from DB with respecting to the table of email it, 
                '' Retrieve the connection string stored in the Web.config file.
                MyConnectionString = ConfigurationManager.ConnectionStrings("BEService.Properties.Settings.TalneTixConnectionString").ConnectionString

                '' Connect to the database.
                MyConnection = New SqlClient.SqlConnection(MyConnectionString)

                '' Open the connection.
                MyConnection.Open()

                '' Define the Select statement.
                MySelectQuery = "Select Count(EmailAddress) From VELVIRA_Subscribers Where EmailAddress = @Email"

                '' Execute the Select command.
                Command = New SqlCommand(MySelectQuery, MyConnection)
                Command.CommandText = MySelectQuery
                ' The same parameter stays on this command and is reused by the MAX(SubscriberID)
                ' lookup below, which changes only CommandText.
                Command.Parameters.AddWithValue("@Email", txtEmail.Text)

                '' Return one value.
                ReturnValue = CType(Command.ExecuteScalar(), Integer)

                ' Exit Sub still runs the Finally block, so the connection is closed.
                If ReturnValue > 0 Then
                    lblMessage.Text = "The Email Already Exists"
                    Exit Sub
                Else

                    ' The subscriber row must exist before the ID lookup below. If the insert
                    ' produced no row, MAX returns NULL and the Integer conversion throws into the
                    ' outer handler.
                    VELVIRAObject.InsertSubsciber(txtTitle.Text, txtFirstName.Text, txtcompany.Text, txtTelephone.Text, txtEmail.Text, txtComment.Text, 0, txtLastName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtPostal.Text, txtFax.Text, sIPAddress, ddlCountries.SelectedValue)

                    Dim InsertQuery As String
                    Dim i As Integer
                    ' Get the Subscriber ID
                    Dim SubscriberID As Integer
                    ' The new subscriber's ID, found by the address that was checked as new above.
                    Command.CommandText = "Select Max(SubscriberID) from VELVIRA_Subscribers Where EmailAddress = @Email"
                    ' MAX picks the highest ID for this address, which is the row just inserted
                    ' because the count above found none before it.
                    SubscriberID = CType(Command.ExecuteScalar(), Integer)

                    ' Insert the data in the Database for the categories selected
                    For i = 0 To chkCategory.Items.Count - 1
                        ' Each checked category becomes one VELVIRA_SubscriberCategory row. If
                        ' none are checked, the subscriber is saved with no categories.
                        If chkCategory.Items(i).Selected Then
                            ' A new command per checked item keeps each insert's parameters
                            ' separate from the others.
                            InsertQuery = "Insert Into VELVIRA_SubscriberCategory(Subscriber_ID,Category_ID)values(@SubscriberID,@CategoryID)"
                            Command = New SqlCommand(InsertQuery, MyConnection)
                            Command.Parameters.AddWithValue("@SubscriberID", SubscriberID)
                            ' Value is the CategoryID bound in Page_Load and kept across the
                            ' postback.
                            Command.Parameters.AddWithValue("@CategoryID", chkCategory.Items(i).Value)
                            Command.ExecuteNonQuery()
                        End If
                    Next

                    If ReturnValue >= 0 Then
                        ''----------View the auto respond and send it through and display it--------------
                        Dim MySelectQuery2 As String
                        MySelectQuery2 = String.Format("Select * from VELVIRA_AutoRespond where type='EnThanks'")
                        Dim Command2 As New SqlDataAdapter(MySelectQuery2, MyConnection)
                        Dim MyData As New DataSet()
                        Command2.Fill(MyData)
                        ' The subscriber sees the same 'EnThanks' text as an inquirer. The admin
                        ' notice differs only in its subject.
                        lblMessage.Text = MyData.Tables(0).Rows(0).Item("RespondBody").ToString
                        Dim RespondFrom As String
                        Dim SmtpMail As New Mail.SmtpClient

                        ''Send to admin
                        SmtpMail.Host = ConfigurationManager.AppSettings("MailServer")
                        SmtpMail.Port = 25
                        Dim MyMessage As New Mail.MailMessage()
                        Dim body As String

                        RespondFrom = txtEmail.Text
                        Dim from As New Mail.MailAddress(RespondFrom)
                        MyMessage.From = from
                        ' The admin address again comes from the 'EnThanks' row's RespondFrom
                        ' column.
                        Dim DisplayToAdmin As String = MyData.Tables(0).Rows(0).Item("RespondFrom").ToString
                        MyMessage.To.Add(DisplayToAdmin)
                        MyMessage.Subject = "Subscriber Details"

                        body = "Name: " & Server.HtmlEncode(txtTitle.Text.Trim) & Server.HtmlEncode(txtFirstName.Text) & "<br>Company: " & Server.HtmlEncode(txtcompany.Text) & "<br>Telephone: " & Server.HtmlEncode(txtTelephone.Text) & "<br>Email: " & Server.HtmlEncode(txtEmail.Text) & "<br>Comment: " & Server.HtmlEncode(txtComment.Text)
                        MyMessage.IsBodyHtml = True
                        MyMessage.Body = body

                        Try
                            ' A failure here is logged and appended to the thanks, and the
                            ' auto-response below is still attempted.
                            SmtpMail.Send(MyMessage)
                        Catch ex As Exception
                            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
                            lblMessage.Text = lblMessage.Text & "<br>" & ex.Message & " ::: Technical Info No.:" & DB_ID.ToString
                        End Try

                        Dim MySelectQuery1 As String
                        ' A second template, type 'En', supplies the sender, subject, greeting
                        ' flags, body and attachment list of the mail sent to the subscriber.
                        MySelectQuery1 = String.Format("Select * from VELVIRA_AutoRespond where type='En'")
                        Dim Command1 As New SqlDataAdapter(MySelectQuery1, MyConnection)
                        Dim MyData1 As New DataSet()
                        Command1.Fill(MyData1)

                        ' Variable Declaration for Multiple attachments
                        Dim AutoRespond_SmtpMail As New Mail.SmtpClient
                        Dim AutoRespond_Body As String
                        Dim FirstMessageHeader As String 'holds if needed the message header 
                        Dim FromName As String
                        Dim FromEmail As String
                        Dim FullAttachmentTmp As String
                        Dim FullAttachmentArr() As String
                        AutoRespond_SmtpMail.Host = ConfigurationManager.AppSettings("MailServer")
                        AutoRespond_SmtpMail.Port = 25
                        Dim AutoRespond_MyMessage As New Mail.MailMessage()
                        ' DisplayName and RespondFrom together form the sender shown to the
                        ' subscriber, unlike the admin notice, which uses the visitor's address.
                        FromName = MyData1.Tables(0).Rows(0).Item("DisplayName").ToString
                        FromEmail = MyData1.Tables(0).Rows(0).Item("RespondFrom").ToString

                        Dim from1 As New Mail.MailAddress(FromEmail, FromName)
                        AutoRespond_MyMessage.From = from1
                        AutoRespond_MyMessage.To.Add(txtEmail.Text)
                        AutoRespond_MyMessage.Subject = MyData1.Tables(0).Rows(0).Item("RespondSubject").ToString
                        ' It stays empty unless personalization is on, so the body then starts
                        ' directly with RespondBody.
                        FirstMessageHeader = ""

                        ''Personalize
                        Dim PersonalizeCont As String = MyData1.Tables(0).Rows(0).Item("RespondPersonalize").ToString
                        ' These two columns act as "Yes" flags, compared case-sensitively. Any
                        ' other value, including empty, leaves that part out.
                        Dim IncludeTitle As String = MyData1.Tables(0).Rows(0).Item("Title").ToString
                        Dim IncludeFirstName As String = MyData1.Tables(0).Rows(0).Item("FirstName").ToString
                        ''If personalize it must be shown
                        If PersonalizeCont = "Yes" Then
                            ' For example, Greeting "Dear" with both flags "Yes", title "Dr" and
                            ' first name "Sam" gives "Dear Dr Sam,". It is then joined to the body
                            ' with no space or line break.
                            Dim NewGreeting As String = MyData1.Tables(0).Rows(0).Item("Greeting").ToString
                            If IncludeTitle = "Yes" Then
                                NewGreeting &= " " & Server.HtmlEncode(txtTitle.Text.Trim)
                            End If
                            If IncludeFirstName = "Yes" Then
                                NewGreeting &= " " & Server.HtmlEncode(txtFirstName.Text) & ","
                            End If
                            FirstMessageHeader = NewGreeting
                        End If

                        ' The template body is inserted as raw HTML, unlike the visitor values,
                        ' which are encoded.
                        AutoRespond_Body = MyData1.Tables(0).Rows(0).Item("RespondBody").ToString

                        'hyper link with press confirm
                        lnkconfirm.NavigateUrl = ConfigurationManager.AppSettings("WebSiteURL") & "RegisterConfirm.aspx?SubscriberEmail=SubEmail".Replace("SubEmail", Server.UrlEncode(txtEmail.Text)) & "&Code=" & Server.UrlEncode(TalneTix.DataProtection.Sign(txtEmail.Text))
                        ' The URL is HTML-encoded for the href, so its & becomes &amp;, which the
                        ' mail client decodes back to the real link.
                        Dim preBody As String = FirstMessageHeader & AutoRespond_Body & "<br><hr color=#808080 size=4>" & "Please <a href=""" & Server.HtmlEncode(lnkconfirm.NavigateUrl) & """>Click here</a> to confirm."
                        ' The column value is converted to String by VB, and a NULL value makes
                        ' the conversion throw into the outer handler after the admin mail has
                        ' gone.
                        FullAttachmentTmp = MyData1.Tables(0).Rows(0).Item("fullAttach")
                        If Not FullAttachmentTmp.Length = 0 Then
                            ' Each comma-separated piece is used as a file path exactly as
                            ' written. "a.pdf, b.pdf" yields a second path that starts with a
                            ' space, and a missing file throws in the Attachment constructor.
                            FullAttachmentArr = FullAttachmentTmp.Split(","c) 'convert string to array 
                            For z As Integer = 0 To FullAttachmentArr.Length - 1
                                Dim attFile As Mail.Attachment
                                attFile = New Mail.Attachment(FullAttachmentArr(z))
                                AutoRespond_MyMessage.Attachments.Add(attFile)
                            Next
                        End If

                        AutoRespond_MyMessage.IsBodyHtml = True
                        AutoRespond_MyMessage.Body = preBody
                        Try
                            ' A failed auto-response is logged and shown, but the subscriber and
                            ' category rows remain saved.
                            AutoRespond_SmtpMail.Send(AutoRespond_MyMessage)
                        Catch ex As Exception
                            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
                            lblMessage.Text = lblMessage.Text & "<br>" & ex.Message & " ::: Technical Info No.:" & DB_ID.ToString
                        End Try
                        ' Disposing the message closes its attachment files.
                        AutoRespond_MyMessage.Dispose()

                        ' Only some fields are cleared, and the check list keeps its visibility.
                        ResetControls()
                    Else
                        Response.Write("Error")
                    End If

                    ' Close the connection.

                    MyConnection.Close()
                End If
            End If

        Catch ex As Net.Mail.SmtpException
            ' VB uses the first matching Catch, so this SmtpException handler has to come before
            ' the general one. The raw SMTP message is shown instead of the generic text.
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
            lblMessage.Text = ex.Message & "<br>Technical Info No.:" & DB_ID.ToString
        Catch ex As Exception
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnRegister_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & DB_ID.ToString
        Finally
            ' Covers the early Exit Sub and any exception, so each path's connection is closed.
            If MyConnection IsNot Nothing Then MyConnection.Close()
        End Try


    End Sub

    ''' <summary>
    ''' Clears the six main text boxes and unchecks every category. Last name, address, city, state,
    ''' postal code, fax and country keep their values. Any error is logged and shown rather than
    ''' thrown back to the click handler.
    ''' </summary>
    Private Sub ResetControls()
        Try
            txtTitle.Text = ""
            txtFirstName.Text = ""
            txtcompany.Text = ""
            txtTelephone.Text = ""
            txtEmail.Text = ""
            txtComment.Text = ""
            For Each item As ListItem In chkCategory.Items
                item.Selected = False
            Next
        Catch ex As Exception
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:ResetControls", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & DB_ID.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Shows the category list only while the subscription path is chosen. btnRegister_Click reads
    ''' the check list state only when CheckBox1 is checked.
    ''' </summary>
    Protected Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            If CheckBox1.Checked = True Then
                chkCategory.Visible = True
            Else
                chkCategory.Visible = False
            End If
        Catch ex As Exception
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:CheckBox1_CheckedChanged", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & DB_ID.ToString
        End Try
    End Sub

    Protected Sub btnArRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnArRegister.Click
        Try
            ' With False the response is not ended, so no ThreadAbortException is raised and the
            ' Catch here sees only real failures.
            Response.Redirect("ArRegister.aspx", False)
        Catch ex As Exception
            Dim DB_ID As Integer = ErrorLog.WriteToDataBase_WithReturn_Err_DB_ID(ex.Message, "VELVIRA:Register.aspx:btnArRegister_Click", "VELVIRA User")
            lblMessage.Text = "Sorry...There is an error when try to process your data, Pleas ask the web site admin or try again later.<br>Technical Info No.:" & DB_ID.ToString
        End Try
    End Sub
End Class
