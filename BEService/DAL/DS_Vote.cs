/*
 * Typed tables for polls, with questions and their answers, and two adapters that read and write
 * them through the shared Fill, Execute, Scalar and UpdateTable helpers. Each read builds a new
 * table and fills it from a parameterized SELECT. Each write runs one statement and returns the
 * number of rows it affected. Answers point to their question through QuestionID. The question
 * adapter's Delete runs SQL only against VoteQuestions, so a question's answers are removed by a
 * separate DeleteVoteAnswerByQuestionID call.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the polls (tables VoteQuestions and VoteAnswers).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_Vote : System.Data.DataSet
	{
		public class VoteQuestionsDataTable : TypedTable
		{
			/// <summary>
			/// ID is the auto-numbered key, StartDate and EndDate are DateTime, Active is bool, and
			/// Question and Notes have no type, so they are strings.
			/// </summary>
			public VoteQuestionsDataTable() : base("VoteQuestions", "ID:identity,Question,Notes,StartDate:DateTime,EndDate:DateTime,Active:bool") { }
		}

		public class VoteAnswersDataTable : TypedTable
		{
			/// <summary>
			/// Answer has no type, so it is a string; QuestionID and Votes are int.
			/// </summary>
			public VoteAnswersDataTable() : base("VoteAnswers", "ID:identity,QuestionID:int,Answer,Votes:int") { }
		}
	}
}

namespace BEService.DAL.DS_VoteTableAdapters
{
	public class VoteQuestionsTableAdapter : TableAdapterBase
	{
		public virtual DS_Vote.VoteQuestionsDataTable GetAllVoteQuestions()
		{
			return this.Fill(new DS_Vote.VoteQuestionsDataTable(), "SELECT * FROM VoteQuestions ORDER BY ID");
		}

		public virtual DS_Vote.VoteQuestionsDataTable GetVoteQuestionByID(int ID)
		{
			return this.Fill(new DS_Vote.VoteQuestionsDataTable(), "SELECT * FROM VoteQuestions WHERE ID = @ID", "@ID", ID);
		}

		public virtual DS_Vote.VoteQuestionsDataTable GetVoteQuestionByActive(bool Active)
		{
			return this.Fill(new DS_Vote.VoteQuestionsDataTable(), "SELECT * FROM VoteQuestions WHERE Active = @Active ORDER BY ID", "@Active", Active);
		}

		/// <summary>The questions whose period overlaps StartDate..EndDate.</summary>
		public virtual DS_Vote.VoteQuestionsDataTable GetVoteQuestionsByDate(System.DateTime StartDate, System.DateTime EndDate)
		{
			// Both comparisons are inclusive. A question running from day 1 to day 10 matches a
			// range of day 5 to day 20, because 1 <= 20 and 10 >= 5. A question ending on the very
			// day the range starts also matches.
			return this.Fill(new DS_Vote.VoteQuestionsDataTable(), "SELECT * FROM VoteQuestions WHERE StartDate <= @EndDate AND EndDate >= @StartDate ORDER BY ID",
				"@StartDate", StartDate, "@EndDate", EndDate);
		}

		public virtual int Update(DS_Vote.VoteQuestionsDataTable dataTable)
		{
			// Sends the table's added, changed and deleted rows; rows added in memory get their
			// database ID written back.
			return this.UpdateTable(dataTable, "VoteQuestions");
		}

		public virtual int Insert(string Question, string Notes, System.DateTime StartDate, System.DateTime EndDate, bool Active)
		{
			// Returns the affected row count, normally 1, and not the new ID. Use Update(table)
			// when the new ID is needed.
			return this.Execute("INSERT INTO VoteQuestions (Question, Notes, StartDate, EndDate, Active) VALUES (@Question, @Notes, @StartDate, @EndDate, @Active)",
				"@Question", Question, "@Notes", Notes, "@StartDate", StartDate, "@EndDate", EndDate, "@Active", Active);
		}

		public virtual int Update(string Question, string Notes, System.DateTime StartDate, System.DateTime EndDate, bool Active, int Original_ID, int ID)
		{
			// Returns 0 when no row has Original_ID.
			return this.Execute("UPDATE VoteQuestions SET Question = @Question, Notes = @Notes, StartDate = @StartDate, EndDate = @EndDate, Active = @Active WHERE ID = @Original_ID",
				"@Question", Question, "@Notes", Notes, "@StartDate", StartDate, "@EndDate", EndDate, "@Active", Active, "@Original_ID", Original_ID);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM VoteQuestions WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}
	}

	public class VoteAnswersTableAdapter : TableAdapterBase
	{
		public virtual DS_Vote.VoteAnswersDataTable GetVoteAnswerByQuestionID(int QuestionID)
		{
			return this.Fill(new DS_Vote.VoteAnswersDataTable(), "SELECT * FROM VoteAnswers WHERE QuestionID = @QuestionID ORDER BY ID", "@QuestionID", QuestionID);
		}

		/// <summary>The answers of a question, most votes first.</summary>
		public virtual DS_Vote.VoteAnswersDataTable GetVoteResultByQuestionID(int QuestionID)
		{
			// Ties in Votes are broken by ID, so answers with equal counts keep a fixed order.
			return this.Fill(new DS_Vote.VoteAnswersDataTable(), "SELECT * FROM VoteAnswers WHERE QuestionID = @QuestionID ORDER BY Votes DESC, ID", "@QuestionID", QuestionID);
		}

		/// <summary>The number of votes given on a question (null when it has no answers).</summary>
		public virtual object SelectVoteTotalAnswers(int QuestionID)
		{
			// Scalar turns a SQL NULL into null, so callers must check for null before converting
			// the result to a number.
			return this.Scalar("SELECT SUM(Votes) FROM VoteAnswers WHERE QuestionID = @QuestionID", "@QuestionID", QuestionID);
		}

		/// <summary>Counts one vote for the answer.</summary>
		public virtual int UpdateVoteAnswers(int ID)
		{
			// The increment happens inside one UPDATE on the server, so no count is read into
			// memory first. Returns 0 when the ID does not exist.
			return this.Execute("UPDATE VoteAnswers SET Votes = Votes + 1 WHERE ID = @ID", "@ID", ID);
		}

		public virtual int UpdateVoteAnswertxt(string Answer, int ID)
		{
			return this.Execute("UPDATE VoteAnswers SET Answer = @Answer WHERE ID = @ID", "@Answer", Answer, "@ID", ID);
		}

		public virtual int Insert(int QuestionID, string Answer)
		{
			// Votes starts at 0, so Votes + 1 and SUM(Votes) work on new answers.
			return this.Execute("INSERT INTO VoteAnswers (QuestionID, Answer, Votes) VALUES (@QuestionID, @Answer, 0)", "@QuestionID", QuestionID, "@Answer", Answer);
		}

		public virtual int Delete(int Original_ID)
		{
			return this.Execute("DELETE FROM VoteAnswers WHERE ID = @Original_ID", "@Original_ID", Original_ID);
		}

		public virtual int DeleteVoteAnswerByQuestionID(int QuestionID)
		{
			// Returns how many answers were removed; this is 0 when the question has none.
			return this.Execute("DELETE FROM VoteAnswers WHERE QuestionID = @QuestionID", "@QuestionID", QuestionID);
		}
	}
}
