/*
 * Forms a thin data-access layer over the DS_VELVIRA typed table adapters for countries,
 * categories, subscribers, contacts, contact history, auto-respond entries and subscriber-category
 * rows. Every method creates a fresh adapter and forwards its arguments. It then returns the
 * adapter's typed table, or turns an affected-row count into a bool that is true for any count
 * above zero. Nothing is stored on the instance, so calls are independent and each write commits
 * on its own.
 */
using System;
using System.Data;

namespace BEService
{
    /// <summary>
    /// Summary description for VELVIRA
    /// </summary>
    public class VELVIRA
    {
        #region Constructor
        /// <summary>
        /// The class holds no fields, so construction does nothing and any instance can serve any
        /// call.
        /// </summary>
        public VELVIRA()
        { }

        #endregion

        #region Country

        /// <summary>
        /// Returns the whole country table; no filtering or language choice is applied here.
        /// </summary>
        public DAL.DS_VELVIRA.CountryDataTable GetAllCountries()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.CountryTableAdapter taCountry = new DAL.DS_VELVIRATableAdapters.CountryTableAdapter();
                return taCountry.GetAllCountries();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                // Only SqlException is caught. The log call gets the message, the fixed source
                // "TalneTixDAL" and the user "Web Services User", but no error number or stack
                // trace. The new MyDALException is built from the message alone, so the SQL error
                // number and stack reach the caller only as far as ex.Message holds them.
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region Categories

        /// <summary>
        /// Passes the literal "Yes" as the active value; unlike GetCategoriesByActiveAndLanguage,
        /// callers cannot choose another flag here.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_CategoriesDataTable GetCategoriesByActive()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter taCategories = new DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter();
                return taCategories.GetVELVIRACategoriesByActive("Yes");
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Uses the same fixed "Yes" flag together with a Language number; this is exactly the call
        /// GetCategoriesByActiveAndLanguage("Yes", Language) makes.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_CategoriesDataTable GetCategoriesByActiveOnlyAndLanguage(int Language)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter taCategories = new DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter();
                return taCategories.GetDataByLanguageAndActive("Yes", Language);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
       
        /// <summary>
        /// Active is forwarded unchanged as text. The other two category methods pass "Yes" in this
        /// position, and that is the only flag value this class supplies itself.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_CategoriesDataTable GetCategoriesByActiveAndLanguage(string Active, int Language)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter taCategories = new DAL.DS_VELVIRATableAdapters.VELVIRA_CategoriesTableAdapter();
                return taCategories.GetDataByLanguageAndActive(Active, Language);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region Subscribers

        /// <summary>
        /// Returns every subscriber row in one table, read through a new adapter on each call.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_SubscribersDataTable GetAllSubscribers()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                return taVELVIRA_Subscribers.GetAllSubscribers();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Looks subscribers up by e-mail and returns the whole table, so the caller reads its row
        /// count to tell a match from none. The address is passed as is, so any case or whitespace
        /// handling rests on the adapter's query and the database.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_SubscribersDataTable GetSubscribersByemailAddress(string emailAddress)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                return taVELVIRA_Subscribers.GetDataByemailAddress(emailAddress);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Looks a subscriber up by numeric ID and returns the adapter's table unchanged.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_SubscribersDataTable GetSubscribersBySubscriberID(int SubscriberID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                return taVELVIRA_Subscribers.GetDataBySubscriberID(SubscriberID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Records a new subscriber. The creation time is not a parameter: DateTime.Now, the
        /// server's local clock at the moment of the call, goes between fax and IPaddress in the
        /// adapter's argument list. It is local time, not UTC, so stored times follow the server's
        /// time zone.
        /// </summary>
        public bool InsertSubsciber(string title, string firstName, string company, string Telephone, string email, string comment, int confirmed, string LastName, 
            string Address1, string Address2, string city, string State, string postal, string fax, string IPaddress, string Country)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                int Result = taVELVIRA_Subscribers.Insert(title, firstName, company, Telephone, email, comment, confirmed, LastName,
                    Address1, Address2, city, State, postal, fax, DateTime.Now, IPaddress, Country);
                // A count above zero means the row was written. The new subscriber's ID is not
                // returned; GetMaxSubscriberID is a separate call that reads the adapter's
                // MaxSubscriberID scalar.
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Forwards the arguments to UpdateByemailAddress in the order they are declared here. This
        /// method supplies no time stamp and no confirmed value.
        /// </summary>
        public bool UpdateSubsciberByemailAddress(string title, string firstName, string company, string Telephone, string comment,
            string email, string LastName, string Address1, string Address2, string city, string State, string postal, string fax, string IPaddress, string Country)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                int Result = taVELVIRA_Subscribers.UpdateByemailAddress(title, firstName, company, Telephone, comment, email, LastName,
                            Address1, Address2, city, State, postal, fax, IPaddress, Country);
                // Any count above zero returns true, so an update touching several rows reports
                // the same as one touching a single row, and 0 gives false.
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// The adapter call reorders the arguments. Email and then SubscriperID go last, although
        /// in this method's list SubscriperID is sixth and Email comes last; keep both orders in
        /// step when editing.
        /// </summary>
        public bool UpdateSubsciberBySubscriberID(string title, string firstName, string company, string Telephone, string comment,
            int SubscriperID, string LastName, string Address1, string Address2, string city, string State, string postal, string fax,
             string IPaddress, string Country,string Email)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                int Result = taVELVIRA_Subscribers.UpdateBySubscriberID(title, firstName, company, Telephone, comment, LastName,
                             Address1, Address2, city, State, postal, fax, IPaddress, Country, Email, SubscriperID);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion

        #region Contacts

        /// <summary>
        /// Returns all contact rows through the adapter's default GetData query.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_ContactsDataTable GetAllContacts()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taVELVIRA_Contacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                return taVELVIRA_Contacts.GetData();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Adds a contact and stamps DateTime.Now, the server's local time, between fax and
        /// IPaddress. Like the subscriber insert, it does not return the new ID.
        /// </summary>
        public bool InsertContacts(string Title, string FirstName, string Telephone, string Company,
           string Email, string LastName, string Address1, string Address2, string city, string State, string postal, string fax, string IPaddress, string Country)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taVELVIRA_Contacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                int Result = taVELVIRA_Contacts.Insert(Title, FirstName, Telephone, Company, Email,
                     LastName, Address1, Address2, city, State, postal, fax, DateTime.Now, IPaddress, Country);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Updates a contact by ID without passing any date, and without IPaddress, which this
        /// method does not take. ID fills the last two adapter arguments, so both always carry the
        /// same value.
        /// </summary>
        public bool UpdateContacts(string Title, string FirstName, string Telephone, string Company,
            string Email, int ID, string LastName, string Address1, string Address2, string city, string State, string postal, string fax,string Country)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taVELVIRA_Contacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                int Result = taVELVIRA_Contacts.UpdateWithoutcreateDate(Title, FirstName, Telephone, Company, Email, LastName,
                    Address1, Address2, city, State, postal, fax, Country, ID, ID);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }

        }

        /// <summary>
        /// Fetches contacts by ContactID and returns the adapter's table as is.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_ContactsDataTable GetContactsByContactID(int ContactID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taContacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                return taContacts.GetDataByContactID(ContactID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Fetches contacts by e-mail and returns the whole table, leaving the caller to choose
        /// among any rows it holds.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_ContactsDataTable GetContactsByEmail(string Email)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taContacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                return taContacts.GetDataByEmail(Email);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Telephone is passed before company, the reverse of this method's parameter order and the
        /// same order the other Contacts adapter calls here use. Email and then ContactID twice
        /// close the adapter's list, so both ID arguments always match.
        /// </summary>
        public bool UpdateContactByContactID(string title, string firstName, string company, string Telephone,
          int ContactID, string LastName, string Address1, string Address2, string city, string State, string postal, string fax,string Country,string Email)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taVELVIRA_Contacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                int Result = taVELVIRA_Contacts.UpdateByContactID(title, firstName, Telephone, company, LastName,
                           Address1, Address2, city, State, postal, fax, Country, Email, ContactID, ContactID);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Uses the same Telephone-before-company swap as UpdateContactByContactID. EMail goes last
        /// in the adapter call, though it is fifth among this method's parameters.
        /// </summary>
        public bool UpdateContactByEmail(string title, string firstName, string company, string Telephone, string EMail, string LastName,
            string Address1, string Address2, string city, string State, string postal, string fax, string Country)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taVELVIRA_Contacts = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                int Result = taVELVIRA_Contacts.UpdateByEmail(title, firstName, Telephone, company, LastName,
                          Address1, Address2, city, State, postal, fax, Country, EMail);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
      
        /// <summary>
        /// Returns a fixed name. This class logs under the fixed source "TalneTixDAL" instead of
        /// using ToString, unlike Photos.
        /// </summary>
        public override string ToString()
        {
            return "VELVIRA";
        }

        #endregion

        #region ContactsHistory

        /// <summary>
        /// Returns every contact-history row through the adapter's default query.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_ContactsHistoryDataTable GetContactsHistory()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter taVELVIRA_ContactsHistory = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter();
                return taVELVIRA_ContactsHistory.GetData();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Fetches history rows by ContactHistoryID and returns the adapter's table unchanged.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_ContactsHistoryDataTable GetContactsHistoryByContactHistoryID(int ContactHistoryID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter taContactsHistory = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter();
                return taContactsHistory.GetDataByContactHistoryID(ContactHistoryID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Adds a history entry with DateTime.Now as the fifth adapter argument, right after
        /// Comment. IPAddress is passed before Country, the reverse of this method's parameter
        /// order.
        /// </summary>
        public bool InsertContactsHistory(string FirstName, string Company, string Email, string Comment,
            string Telephone, string LastName, string Address1, string Address2, string city, string State,
            string postal, string fax, string Country, string IPAddress)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter taVELVIRA_ContactsHistory = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter();
                int Result = taVELVIRA_ContactsHistory.Insert(FirstName, Company, Email, Comment, DateTime.Now, Telephone, LastName,
                    Address1, Address2, city, State, postal, fax, IPAddress, Country);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Updates a history entry by ID without passing a date. ID goes last in the adapter call
        /// although it is fifth here.
        /// </summary>
        public bool UpdateContactsHistory(string FirstName, string Company, string Email, string Comment, int ID,
            string Telephone, string LastName, string Address1, string Address2, string city, string State,
            string postal, string fax, string Country)
        {
            try{
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter taVELVIRA_ContactsHistory = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsHistoryTableAdapter();
                int Result = taVELVIRA_ContactsHistory.UpdateWithoutDate(FirstName, Company, Email, Comment, Telephone, LastName,
                    Address1, Address2, city, State, postal, fax, Country, ID);
                if (Result > 0) return true;
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion
       
        #region AutoRespond

        /// <summary>
        /// Returns all auto-respond rows through the adapter's default query.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_AutoRespondDataTable GetAutoRespond()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_AutoRespondTableAdapter taVELVIRA_AutoRespond = new DAL.DS_VELVIRATableAdapters.VELVIRA_AutoRespondTableAdapter();
                return taVELVIRA_AutoRespond.GetData();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Type is forwarded unchanged as the adapter's lookup value; this method does no trimming
        /// or case handling.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_AutoRespondDataTable GetAutoRespondByType(string Type)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_AutoRespondTableAdapter taVELVIRA_AutoRespond = new DAL.DS_VELVIRATableAdapters.VELVIRA_AutoRespondTableAdapter();
                return taVELVIRA_AutoRespond.GetDataByType(Type);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion

        #region VELVIRA_MaxSubcriberID

        /// <summary>
        /// The adapter's MaxSubscriberID scalar is turned into text and parsed. Any value whose
        /// text is not a whole number in Int32 range makes int.Parse throw FormatException or
        /// OverflowException. Neither is a SqlException, so both skip the logging below and reach
        /// the caller as they are.
        /// </summary>
        public int GetMaxSubscriberID()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter taVELVIRA_Subscribers = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscribersTableAdapter();
                return int.Parse(taVELVIRA_Subscribers.MaxSubscriberID().ToString());
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion

        #region VELVIRA_MaxContactID

        /// <summary>
        /// Makes the same text round trip as GetMaxSubscriberID, applied to the contacts adapter's
        /// MaxContactID scalar. The same FormatException or OverflowException passes through
        /// unlogged.
        /// </summary>
        public int MaxContactID()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter taContact = new DAL.DS_VELVIRATableAdapters.VELVIRA_ContactsTableAdapter();
                return int.Parse(taContact.MaxContactID().ToString());
            }
            catch(System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }
        #endregion

        #region VELVIRA_SubscriberCategory

        /// <summary>
        /// Returns all subscriber-category rows, the rows InsertSubscriberCategory adds from a
        /// Subscriber_ID and a Category_ID.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable GetAllSubscriberCategory()
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter taSubscriberCategory = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter();
                return taSubscriberCategory.GetData();
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Reads the rows for one Subscriber_ID and passes the adapter's table straight back.
        /// </summary>
        public DAL.DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable GetSubscriberCategoryBySubscriber_ID(int Subscriber_ID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter taSubscriberCategory = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter();
                return taSubscriberCategory.GetDataBySubscriber_ID(Subscriber_ID);
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Removes the subscriber's rows through DeleteBySubscriber_ID. A subscriber with no rows
        /// gives 0 and false, so false here means nothing was deleted, not that the call failed.
        /// </summary>
        public bool DeleteSubscriberCategoryBySubscriber_ID(int Subscriber_ID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter taSubscriberCategory = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter();
                int Result = taSubscriberCategory.DeleteBySubscriber_ID(Subscriber_ID);
                if (Result > 0)
                {
                    return true;
                }
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        /// <summary>
        /// Adds one Subscriber_ID and Category_ID pair. There is no combined replace method, so
        /// changing a subscriber's categories takes DeleteSubscriberCategoryBySubscriber_ID and
        /// then one call here per category, each committed on its own. If the database rejects a
        /// pair, its SqlException is logged and rethrown like any other.
        /// </summary>
        public bool InsertSubscriberCategory(int Subscriber_ID, int Category_ID)
        {
            try
            {
                DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter taSubscriberCategory = new DAL.DS_VELVIRATableAdapters.VELVIRA_SubscriberCategoryTableAdapter();
                int Result = taSubscriberCategory.Insert(Subscriber_ID, Category_ID);
                if (Result > 0)
                {
                    return true;
                }
                return false;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                TalneTix.LogError.WriteToDataBaseNew(ex.Message, "TalneTixDAL", "Web Services User");
                throw new TalneTix.MyDALException(ex.Message);
            }
        }

        #endregion
       
    }
}
