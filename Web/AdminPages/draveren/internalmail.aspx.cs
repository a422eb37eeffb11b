/*
 * Reads every address from a subscriber table and mails the same high-priority HTML message, built
 * from the form's sender, subject and body, to each one through a local SMTP server. The
 * connection closes either through the reader or in the finally block.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls; 
using System.Web.UI.HtmlControls;
using System.Data;
using System.Data.SqlClient;

namespace draveren
{
	public class MassMailer : Page 
	{
		protected Panel pnlForm;
		protected Label lblConfirmation;
		protected TextBox txtFrom;
		protected TextBox txtSubject;
		protected TextBox txtBody;
		protected Button btnSubmit;

		public void Send_Mail(Object sender, EventArgs e) 
		{
			pnlForm.Visible = false;
			SqlConnection cn = new SqlConnection("Data Source=sqlhost.example;Initial Catalog=ATMTDB;Integrated Security = true");
			SqlCommand cmdSubscribers = new SqlCommand("SELECT emailAddress FROM VELVIRA_Subscribers", cn);
			SqlDataReader dr;
			System.Web.Mail.MailMessage m = new System.Web.Mail.MailMessage();
			m.From = txtFrom.Text.Trim();
			m.Subject = txtSubject.Text.Trim();
			m.Priority = System.Web.Mail.MailPriority.High;
			m.Body = txtBody.Text.Trim();
			m.BodyFormat = System.Web.Mail.MailFormat.Html;
			m.Bcc = "archive@mailer.example";

			try 
			{
				cn.Open();
				// CloseConnection makes dr.Close() also close cn.
				dr = cmdSubscribers.ExecuteReader(CommandBehavior.CloseConnection);
				while (dr.Read()) 
				{
					// The single MailMessage is reused: each pass overwrites To, so each recipient
					// gets a separate send carrying the same Bcc.
					m.To = dr[0].ToString();
					System.Web.Mail.SmtpMail.SmtpServer = "localhost";
					System.Web.Mail.SmtpMail.Send(m);
				}
				dr.Close();
				// Reached only if every send succeeded; a failure partway leaves earlier
				// recipients already mailed.
				lblConfirmation.Text = "Your message was successfully sent to its recipients!";
			}
			catch (SqlException SqlE)
			{
				Response.Write("A database-related exception occurred!<br>" + SqlE.ToString());
			}
			catch (Exception E)
			{
				Response.Write("A general exception occurred!<br>" + E.ToString());
			}
			finally 
			{
				// Catches a failure after Open but before the reader has closed the connection.
				if (cn.State==ConnectionState.Open) 
				{ 
					cn.Close(); 
				}
			}
		}
	}
}
