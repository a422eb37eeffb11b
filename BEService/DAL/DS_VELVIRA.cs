/*
 * Declares the mailer's country list, auto-response texts, categories, contacts, contact history,
 * subscribers and subscriber-category links, with one adapter per table. Reads return new tables
 * filtered by identity, email address, type or active flag. Writes are single parameterized
 * statements. Contacts and subscribers can be updated by identity or by email address, and the
 * by-address forms change every row that shares the address. Creation dates are passed in by the
 * caller rather than taken from the database clock, and the two MAX queries read the highest
 * identity present.
 */
namespace BEService.DAL
{
	/// <summary>Typed DataSet of the VELVIRA mailer (tables Country and VELVIRA_*); the keys are the tables' own identities (ContactID, SubscriberID, ...).</summary>
	[System.ComponentModel.DesignerCategory("code")]
	public partial class DS_VELVIRA : System.Data.DataSet
	{
		public class CountryDataTable : TypedTable
		{
			public CountryDataTable() : base("Country", "ID:identity,Name") { }
		}

		public class VELVIRA_AutoRespondDataTable : TypedTable
		{
			/// <summary>
			/// AutoRespondID is the identity. No other column, including Type, which GetDataByType
			/// filters on, carries a type suffix.
			/// </summary>
			public VELVIRA_AutoRespondDataTable() : base("VELVIRA_AutoRespond", "AutoRespondID:identity,Type,RespondFrom,DisplayName,RespondSubject,RespondPersonalize,Title,FirstName,Greeting,RespondBody,fullAttach") { }
		}

		public class VELVIRA_CategoriesDataTable : TypedTable
		{
			/// <summary>
			/// Active has no type suffix and Language_ID is an int; the adapter filters on both.
			/// </summary>
			public VELVIRA_CategoriesDataTable() : base("VELVIRA_Categories", "CategoryID:identity,CategoryName,Language_ID:int,Active") { }
		}

		public class VELVIRA_ContactsDataTable : TypedTable
		{
			/// <summary>
			/// ContactID is the identity, and CreatedDate is the only DateTime column.
			/// </summary>
			public VELVIRA_ContactsDataTable() : base("VELVIRA_Contacts", "ContactID:identity,Title,FirstName,Lastname,Company,Telephone,Fax,Email,Address1,Address2,City,State,Postal,Country,IPAddress,CreatedDate:DateTime") { }
		}

		public class VELVIRA_ContactsHistoryDataTable : TypedTable
		{
			/// <summary>
			/// Unlike VELVIRA_ContactsDataTable, this table has a Comment column and no Title
			/// column.
			/// </summary>
			public VELVIRA_ContactsHistoryDataTable() : base("VELVIRA_ContactsHistory", "ContactHistoryID:identity,FirstName,Lastname,Company,Telephone,Fax,Email,Comment,Address1,Address2,City,State,Postal,Country,IPAddress,CreatedDate:DateTime") { }
		}

		public class VELVIRA_SubscriberCategoryDataTable : TypedTable
		{
			/// <summary>
			/// This link table has no identity column; a row is just a Subscriber_ID and
			/// Category_ID pair.
			/// </summary>
			public VELVIRA_SubscriberCategoryDataTable() : base("VELVIRA_SubscriberCategory", "Subscriber_ID:int,Category_ID:int") { }
		}

		public class VELVIRA_SubscribersDataTable : TypedTable
		{
			/// <summary>
			/// Confirmed is the only bool column. Insert receives it as an int and converts it.
			/// </summary>
			public VELVIRA_SubscribersDataTable() : base("VELVIRA_Subscribers", "SubscriberID:identity,Title,FirstName,Lastname,Company,Telephone,Fax,EmailAddress,Comment,Address1,Address2,City,State,Postal,Country,IPAddress,Confirmed:bool,CreatedDate:DateTime") { }
		}
	}
}

namespace BEService.DAL.DS_VELVIRATableAdapters
{
	using System;

	public class CountryTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.CountryDataTable GetAllCountries()
		{
			return this.Fill(new DS_VELVIRA.CountryDataTable(), "SELECT * FROM Country ORDER BY Name");
		}
	}

	public class VELVIRA_AutoRespondTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_AutoRespondDataTable GetData()
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_AutoRespondDataTable(), "SELECT * FROM VELVIRA_AutoRespond ORDER BY AutoRespondID");
		}

		public virtual DS_VELVIRA.VELVIRA_AutoRespondDataTable GetDataByType(string Type)
		{
			// Type is compared for equality, so every response of that Type comes back, in no
			// fixed order.
			return this.Fill(new DS_VELVIRA.VELVIRA_AutoRespondDataTable(), "SELECT * FROM VELVIRA_AutoRespond WHERE Type = @Type", "@Type", Type);
		}
	}

	public class VELVIRA_CategoriesTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_CategoriesDataTable GetVELVIRACategoriesByActive(string Active)
		{
			// Active is compared for equality as text, so the caller must pass the exact stored
			// value.
			return this.Fill(new DS_VELVIRA.VELVIRA_CategoriesDataTable(), "SELECT * FROM VELVIRA_Categories WHERE Active = @Active ORDER BY CategoryName", "@Active", Active);
		}

		public virtual DS_VELVIRA.VELVIRA_CategoriesDataTable GetDataByLanguageAndActive(string Active, int Language_ID)
		{
			// Active comes first in the signature and Language_ID second; a row must match both
			// filters.
			return this.Fill(new DS_VELVIRA.VELVIRA_CategoriesDataTable(), "SELECT * FROM VELVIRA_Categories WHERE Active = @Active AND Language_ID = @Language_ID ORDER BY CategoryName",
				"@Active", Active, "@Language_ID", Language_ID);
		}
	}

	public class VELVIRA_ContactsTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_ContactsDataTable GetData()
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_ContactsDataTable(), "SELECT * FROM VELVIRA_Contacts ORDER BY ContactID");
		}

		public virtual DS_VELVIRA.VELVIRA_ContactsDataTable GetDataByContactID(int ContactID)
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_ContactsDataTable(), "SELECT * FROM VELVIRA_Contacts WHERE ContactID = @ContactID", "@ContactID", ContactID);
		}

		public virtual DS_VELVIRA.VELVIRA_ContactsDataTable GetDataByEmail(string Email)
		{
			// Returns every contact whose Email equals the value, which is the same set of rows
			// that UpdateByEmail changes.
			return this.Fill(new DS_VELVIRA.VELVIRA_ContactsDataTable(), "SELECT * FROM VELVIRA_Contacts WHERE Email = @Email", "@Email", Email);
		}

		public virtual object MaxContactID()
		{
			// Gives the highest ContactID present when the query runs, as an untyped object. On an
			// empty table, SQL MAX yields NULL rather than a number.
			return this.Scalar("SELECT MAX(ContactID) FROM VELVIRA_Contacts");
		}

		/// <summary>
		/// CreatedDate is supplied by the caller. The parameter order differs from the column order
		/// of VELVIRA_ContactsDataTable (Telephone before Company, Email before Lastname), so
		/// positional callers must follow this signature.
		/// </summary>
		public virtual int Insert(string Title, string FirstName, string Telephone, string Company, string Email, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, DateTime CreatedDate, string IPAddress, string Country)
		{
			return this.Execute("INSERT INTO VELVIRA_Contacts (Title, FirstName, Telephone, Company, Email, Lastname, Address1, Address2, City, State, Postal, Fax, CreatedDate, IPAddress, Country) VALUES (@Title, @FirstName, @Telephone, @Company, @Email, @Lastname, @Address1, @Address2, @City, @State, @Postal, @Fax, @CreatedDate, @IPAddress, @Country)",
				"@Title", Title, "@FirstName", FirstName, "@Telephone", Telephone, "@Company", Company, "@Email", Email, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@CreatedDate", CreatedDate, "@IPAddress", IPAddress, "@Country", Country);
		}

		/// <summary>Updates a contact by ContactID, its CreatedDate and IPAddress stay.</summary>
		public virtual int UpdateWithoutcreateDate(string Title, string FirstName, string Telephone, string Company, string Email, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, string Country, int Original_ContactID, int ContactID)
		{
			// The identity is never written; the row is chosen by Original_ContactID.
			return this.Execute("UPDATE VELVIRA_Contacts SET Title = @Title, FirstName = @FirstName, Telephone = @Telephone, Company = @Company, Email = @Email, Lastname = @Lastname, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Postal = @Postal, Fax = @Fax, Country = @Country WHERE ContactID = @Original_ContactID",
				"@Title", Title, "@FirstName", FirstName, "@Telephone", Telephone, "@Company", Company, "@Email", Email, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@Country", Country, "@Original_ContactID", Original_ContactID);
		}

		public virtual int UpdateByContactID(string Title, string FirstName, string Telephone, string Company, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, string Country, string Email, int Original_ContactID, int ContactID)
		{
			// Only reorders the arguments for UpdateWithoutcreateDate: Email arrives after Country
			// here and is passed on right after Company. For example, UpdateByContactID(t, f, tel,
			// co, ln, a1, a2, c, s, p, fx, cy, em, 12, 12) updates contact 12 and sets its Email
			// to em.
			return this.UpdateWithoutcreateDate(Title, FirstName, Telephone, Company, Email, Lastname, Address1, Address2, City, State, Postal, Fax, Country, Original_ContactID, ContactID);
		}

		/// <summary>Updates every contact of the address (the address itself stays).</summary>
		public virtual int UpdateByEmail(string Title, string FirstName, string Telephone, string Company, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, string Country, string Email)
		{
			// Zero, one or many rows change, depending on how many contacts share the address.
			// CreatedDate and IPAddress are not written either.
			return this.Execute("UPDATE VELVIRA_Contacts SET Title = @Title, FirstName = @FirstName, Telephone = @Telephone, Company = @Company, Lastname = @Lastname, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Postal = @Postal, Fax = @Fax, Country = @Country WHERE Email = @Email",
				"@Title", Title, "@FirstName", FirstName, "@Telephone", Telephone, "@Company", Company, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@Country", Country, "@Email", Email);
		}
	}

	public class VELVIRA_ContactsHistoryTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_ContactsHistoryDataTable GetData()
		{
			// Newest entries first, sorted by descending ContactHistoryID.
			return this.Fill(new DS_VELVIRA.VELVIRA_ContactsHistoryDataTable(), "SELECT * FROM VELVIRA_ContactsHistory ORDER BY ContactHistoryID DESC");
		}

		public virtual DS_VELVIRA.VELVIRA_ContactsHistoryDataTable GetDataByContactHistoryID(int ContactHistoryID)
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_ContactsHistoryDataTable(), "SELECT * FROM VELVIRA_ContactsHistory WHERE ContactHistoryID = @ContactHistoryID", "@ContactHistoryID", ContactHistoryID);
		}

		/// <summary>
		/// The parameters start with FirstName, Company, Email, Comment and CreatedDate, which is
		/// not the table's column order, so positional callers must follow this signature. Each
		/// call appends one entry with a caller-supplied CreatedDate.
		/// </summary>
		public virtual int Insert(string FirstName, string Company, string Email, string Comment, DateTime CreatedDate, string Telephone, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, string IPAddress, string Country)
		{
			return this.Execute("INSERT INTO VELVIRA_ContactsHistory (FirstName, Company, Email, Comment, CreatedDate, Telephone, Lastname, Address1, Address2, City, State, Postal, Fax, IPAddress, Country) VALUES (@FirstName, @Company, @Email, @Comment, @CreatedDate, @Telephone, @Lastname, @Address1, @Address2, @City, @State, @Postal, @Fax, @IPAddress, @Country)",
				"@FirstName", FirstName, "@Company", Company, "@Email", Email, "@Comment", Comment, "@CreatedDate", CreatedDate, "@Telephone", Telephone, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@IPAddress", IPAddress, "@Country", Country);
		}

		/// <summary>Updates a history entry by ContactHistoryID, its CreatedDate and IPAddress stay.</summary>
		public virtual int UpdateWithoutDate(string FirstName, string Company, string Email, string Comment, string Telephone, string Lastname, string Address1, string Address2,
			string City, string State, string Postal, string Fax, string Country, int Original_ContactHistoryID)
		{
			// Rewrites every other data column, including Comment and Email, of the entry chosen
			// by Original_ContactHistoryID.
			return this.Execute("UPDATE VELVIRA_ContactsHistory SET FirstName = @FirstName, Company = @Company, Email = @Email, Comment = @Comment, Telephone = @Telephone, Lastname = @Lastname, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Postal = @Postal, Fax = @Fax, Country = @Country WHERE ContactHistoryID = @Original_ContactHistoryID",
				"@FirstName", FirstName, "@Company", Company, "@Email", Email, "@Comment", Comment, "@Telephone", Telephone, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@Country", Country, "@Original_ContactHistoryID", Original_ContactHistoryID);
		}
	}

	public class VELVIRA_SubscriberCategoryTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable GetData()
		{
			// Sorted by subscriber and then by category, so each subscriber's links sit next to
			// each other.
			return this.Fill(new DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable(), "SELECT * FROM VELVIRA_SubscriberCategory ORDER BY Subscriber_ID, Category_ID");
		}

		public virtual DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable GetDataBySubscriber_ID(int Subscriber_ID)
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_SubscriberCategoryDataTable(), "SELECT * FROM VELVIRA_SubscriberCategory WHERE Subscriber_ID = @Subscriber_ID ORDER BY Category_ID", "@Subscriber_ID", Subscriber_ID);
		}

		/// <summary>
		/// Removes every category link of the subscriber; the subscriber row itself is not touched.
		/// </summary>
		public virtual int DeleteBySubscriber_ID(int Subscriber_ID)
		{
			return this.Execute("DELETE FROM VELVIRA_SubscriberCategory WHERE Subscriber_ID = @Subscriber_ID", "@Subscriber_ID", Subscriber_ID);
		}

		public virtual int Insert(int Subscriber_ID, int Category_ID)
		{
			// Adds one link per call. The statement does not check whether the pair already
			// exists.
			return this.Execute("INSERT INTO VELVIRA_SubscriberCategory (Subscriber_ID, Category_ID) VALUES (@Subscriber_ID, @Category_ID)", "@Subscriber_ID", Subscriber_ID, "@Category_ID", Category_ID);
		}
	}

	public class VELVIRA_SubscribersTableAdapter : TableAdapterBase
	{
		public virtual DS_VELVIRA.VELVIRA_SubscribersDataTable GetAllSubscribers()
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_SubscribersDataTable(), "SELECT * FROM VELVIRA_Subscribers ORDER BY SubscriberID");
		}

		public virtual DS_VELVIRA.VELVIRA_SubscribersDataTable GetDataByemailAddress(string EmailAddress)
		{
			// Exact match on EmailAddress. Every subscriber with that address is returned, which
			// is the same set UpdateByemailAddress changes.
			return this.Fill(new DS_VELVIRA.VELVIRA_SubscribersDataTable(), "SELECT * FROM VELVIRA_Subscribers WHERE EmailAddress = @EmailAddress", "@EmailAddress", EmailAddress);
		}

		public virtual DS_VELVIRA.VELVIRA_SubscribersDataTable GetDataBySubscriberID(int SubscriberID)
		{
			return this.Fill(new DS_VELVIRA.VELVIRA_SubscribersDataTable(), "SELECT * FROM VELVIRA_Subscribers WHERE SubscriberID = @SubscriberID", "@SubscriberID", SubscriberID);
		}

		public virtual object MaxSubscriberID()
		{
			// Gives the highest SubscriberID present when the query runs, as an untyped object.
			// SQL MAX over an empty table yields NULL.
			return this.Scalar("SELECT MAX(SubscriberID) FROM VELVIRA_Subscribers");
		}

		public virtual int Insert(string Title, string FirstName, string Company, string Telephone, string EmailAddress, string Comment, int Confirmed, string Lastname,
			string Address1, string Address2, string City, string State, string Postal, string Fax, DateTime CreatedDate, string IPAddress, string Country)
		{
			// Confirmed arrives as an int and is sent as a bool through Confirmed != 0. So 1 gives
			// true, 0 gives false, and any other value, such as -1 or 2, also gives true.
			// CreatedDate is supplied by the caller.
			return this.Execute("INSERT INTO VELVIRA_Subscribers (Title, FirstName, Company, Telephone, EmailAddress, Comment, Confirmed, Lastname, Address1, Address2, City, State, Postal, Fax, CreatedDate, IPAddress, Country) VALUES (@Title, @FirstName, @Company, @Telephone, @EmailAddress, @Comment, @Confirmed, @Lastname, @Address1, @Address2, @City, @State, @Postal, @Fax, @CreatedDate, @IPAddress, @Country)",
				"@Title", Title, "@FirstName", FirstName, "@Company", Company, "@Telephone", Telephone, "@EmailAddress", EmailAddress, "@Comment", Comment, "@Confirmed", Confirmed != 0, "@Lastname", Lastname,
				"@Address1", Address1, "@Address2", Address2, "@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@CreatedDate", CreatedDate, "@IPAddress", IPAddress, "@Country", Country);
		}

		/// <summary>Updates every subscriber of the address (the address itself stays).</summary>
		public virtual int UpdateByemailAddress(string Title, string FirstName, string Company, string Telephone, string Comment, string EmailAddress, string Lastname,
			string Address1, string Address2, string City, string State, string Postal, string Fax, string IPAddress, string Country)
		{
			// Unlike the contact update by email, this update also rewrites IPAddress; Confirmed
			// and CreatedDate stay.
			return this.Execute("UPDATE VELVIRA_Subscribers SET Title = @Title, FirstName = @FirstName, Company = @Company, Telephone = @Telephone, Comment = @Comment, Lastname = @Lastname, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Postal = @Postal, Fax = @Fax, IPAddress = @IPAddress, Country = @Country WHERE EmailAddress = @EmailAddress",
				"@Title", Title, "@FirstName", FirstName, "@Company", Company, "@Telephone", Telephone, "@Comment", Comment, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@IPAddress", IPAddress, "@Country", Country, "@EmailAddress", EmailAddress);
		}

		public virtual int UpdateBySubscriberID(string Title, string FirstName, string Company, string Telephone, string Comment, string Lastname,
			string Address1, string Address2, string City, string State, string Postal, string Fax, string IPAddress, string Country, string EmailAddress, int Original_SubscriberID)
		{
			// Also rewrites EmailAddress, so this is the update that can change a subscriber's
			// address. Confirmed and CreatedDate stay, and the row is chosen by
			// Original_SubscriberID.
			return this.Execute("UPDATE VELVIRA_Subscribers SET Title = @Title, FirstName = @FirstName, Company = @Company, Telephone = @Telephone, Comment = @Comment, Lastname = @Lastname, Address1 = @Address1, Address2 = @Address2, City = @City, State = @State, Postal = @Postal, Fax = @Fax, IPAddress = @IPAddress, Country = @Country, EmailAddress = @EmailAddress WHERE SubscriberID = @Original_SubscriberID",
				"@Title", Title, "@FirstName", FirstName, "@Company", Company, "@Telephone", Telephone, "@Comment", Comment, "@Lastname", Lastname, "@Address1", Address1, "@Address2", Address2,
				"@City", City, "@State", State, "@Postal", Postal, "@Fax", Fax, "@IPAddress", IPAddress, "@Country", Country, "@EmailAddress", EmailAddress, "@Original_SubscriberID", Original_SubscriberID);
		}
	}
}
