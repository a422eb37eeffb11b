/*
 * Gives callers access to vote questions and their answers through two adapters,
 * VoteQuestionsTableAdapter and VoteAnswersTableAdapter, plus a shared paging helper. The question
 * methods read, insert, update and delete questions, search them in memory and page through them.
 * The answer methods list answers and results per question, total them, and add, edit or remove
 * answers. Each call makes its own adapter, so nothing is cached or shared between calls. A
 * SqlException is logged under "Voting" and rethrown as MyDALException; other exceptions, such as
 * a malformed filter in Search, reach the caller unlogged.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;
using TalneTix;
using BEService.DAL;
using Microsoft.Practices.EnterpriseLibrary.Caching;
using Microsoft.Practices.EnterpriseLibrary.Caching.Expirations;//file caching dependency
using System.Data.SqlClient;
using System.EnterpriseServices;
using BEService.DAL.DS_VoteTableAdapters;
namespace BEService
{
    public class Voting
    {
        public Voting()
        { }

        /*Get all vote questions*/
        public DS_Vote.VoteQuestionsDataTable GetAllQuestions()
        {
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Returns every question on each call; Search filters the result of this same
                // query.
                return ta_VoteQuestions.GetAllVoteQuestions();
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get vote questions by ID*/
        public DS_Vote.VoteQuestionsDataTable GetQuestionByID(int ID)
        {
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Returns an empty table when no question has that ID.
                return ta_VoteQuestions.GetVoteQuestionByID(ID);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get vote questions by active*/
        public DS_Vote.VoteQuestionsDataTable GetQuestionByActive(bool active)
        {
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // The flag is applied as a filter, so passing false returns only inactive
                // questions, not all questions.
                return ta_VoteQuestions.GetVoteQuestionByActive(active);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get vote questions by date*/
        public DS_Vote.VoteQuestionsDataTable GetQuestionByDate(DateTime startdate, DateTime enddate)
        {
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Both bounds go to the adapter unchanged; how they are compared with each
                // question's own dates is decided by the query, not here.
                return ta_VoteQuestions.GetVoteQuestionsByDate(startdate, enddate);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Update vote questions*/
        public bool UpdateVoteQuestion(DS_Vote.VoteQuestionsDataTable dt_Voting)
        {
            bool res = false;
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Sends each added, modified or deleted row in dt_Voting to the database. A table
                // with no pending changes returns 0, which gives false.
                if (ta_VoteQuestions.Update(dt_Voting) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }


        /*Update vote answers*/
        public bool UpdateVoteAnswer(int answerID)
        {
            bool res = false;
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Only the answer id is sent, and the adapter query decides what changes on that
                // row; success means at least one row matched answerID.
                if (ta_VoteAnswers.UpdateVoteAnswers(answerID) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }


        /*Update vote answerstxt*/
        public bool UpdateVoteAnswertxt(int ID, string Answer)
        {
            bool res = false;
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // The argument order flips here: the adapter takes the text first and the id
                // second, while this method takes ID first.
                if (ta_VoteAnswers.UpdateVoteAnswertxt(Answer, ID) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }


        /*Delete vote questions*/
        public bool Delete(int ID)
        {
            bool res = false;
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Removes the question row only and leaves its answers alone;
                // DeleteVoteAnswerByQuestionID removes those through a separate call.
                if (ta_VoteQuestions.Delete(ID) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }


        /*Insert new vote questions*/
        public bool Insert(string question, string notes, DateTime startdate, DateTime enddate, bool active)
        {
            bool res = false;
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // For example, inserting one question returns a count of 1, so res becomes true.
                if (ta_VoteQuestions.Insert(question, notes, startdate, enddate, active) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;


        }


        /*Update vote questions*/
        public bool Update(string question, string notes, DateTime startdate, DateTime enddate, bool active, int ID)
        {
            bool res = false;
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // ID is sent twice to fill both ID parameters, so the matched row keeps its ID
                // while the other five values are written.
                if (ta_VoteQuestions.Update(question, notes, startdate, enddate, active, ID, ID) > 0)
                    res = true;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
            return res;
        }


        /*Search Vote questions with criteria*/
        public DS_Vote.VoteQuestionsDataTable Search(string FilterExpression,string SortExpression)
        {
            DataRow[] res = null;
            try
            {
                VoteQuestionsTableAdapter ta_VoteQuestions = new VoteQuestionsTableAdapter();
                // Loads every question and then filters and sorts in memory with DataTable.Select,
                // so both expressions use DataColumn expression syntax, not SQL. An empty filter
                // keeps all rows. A malformed expression throws an exception that the SqlException
                // catch does not handle.
                res = ta_VoteQuestions.GetAllVoteQuestions().Select(FilterExpression, SortExpression);
                // The selected rows still belong to the loaded table, and a DataRow can belong to
                // only one table, so their values are copied into a fresh typed table.
                DS_Vote.VoteQuestionsDataTable dt_Temp = new DS_Vote.VoteQuestionsDataTable();
                for (int i = 0; i < res.Length; i++)
                {
                    // Each row's values are copied through ItemArray; for example, a filter
                    // matching 3 of 10 questions yields a 3-row table.
                    dt_Temp.Rows.Add(res[i].ItemArray);
                }
                return dt_Temp;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }

      


       
        public override string ToString()
        {
            // Passed to LogError as the source name from each catch block.
            return "Voting";
        }


        /*Get Vote questions used for paging*/
        public DS_Vote.VoteQuestionsDataTable GetPage(int pageIndex, int pageSize, out int totalCount)
        {
            try
            {
                DS_Vote.VoteQuestionsDataTable dt_Temp = new DS_Vote.VoteQuestionsDataTable();
                // GetPaging is given the "VoteQuestions" table name and sets totalCount through
                // its out parameter. Load then fills the typed table from the reader it returns,
                // so totalCount is valid only when no exception is thrown.
                dt_Temp.Load(CustomQueries.GetPaging("VoteQuestions", pageIndex, pageSize, out totalCount));
                return dt_Temp;
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get vote answer cordinate with a particular questionID*/
        public DS_Vote.VoteAnswersDataTable GetAllVoteAnswers(int questionID)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Lists the answer rows for one question, or an empty table when it has none.
                return ta_VoteAnswers.GetVoteAnswerByQuestionID(questionID);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get vote result with a particular questionID*/
        public DS_Vote.VoteAnswersDataTable GetAllVoteResult(int questionID)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Uses a different adapter query from GetAllVoteAnswers, but returns rows in the
                // same VoteAnswersDataTable shape.
                return ta_VoteAnswers.GetVoteResultByQuestionID(questionID);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Get total result with a particular questionID*/
        public Object GetTotalResult(int questionID)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // The scalar is returned untyped, so callers must convert it themselves and allow
                // for a missing value.
                return ta_VoteAnswers.SelectVoteTotalAnswers(questionID);
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Insert vote answers*/
        public bool InsertVoteAnswer(int questionID, string answer)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Convert.ToBoolean maps any nonzero count to true: 1 becomes true and 0 becomes
                // false, matching the > 0 checks used elsewhere.
                return Convert.ToBoolean(ta_VoteAnswers.Insert(questionID, answer));
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }


        /*Delete vote answer*/
        public bool DeleteVoteAnswer(int ID)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Uses the same conversion, so deleting an unknown id yields 0 and therefore
                // false.
                return Convert.ToBoolean(ta_VoteAnswers.Delete(ID));
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }

        /*Delete vote answer by questionID*/
        public bool DeleteVoteAnswerByQuestionID(int questionID)
        {
            try
            {
                VoteAnswersTableAdapter ta_VoteAnswers = new VoteAnswersTableAdapter();
                // Several answers can be deleted at once, and any count above 1 still maps to
                // true. A question with no answers gives false even though nothing failed.
                return Convert.ToBoolean(ta_VoteAnswers.DeleteVoteAnswerByQuestionID(questionID));
            }
            catch (SqlException Ex)
            {
                LogError.WriteToDataBase(Ex.Message, "TalneTixDAL", "Admin", Ex.Number, Ex.StackTrace, this.ToString(), "Voting");
                throw new MyDALException(Ex.Message);
            }
        }

    }
}
