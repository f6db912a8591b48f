/*
 * Holds one contact's details in public string fields and inserts them as a single row into a SQL
 * Server table using Windows integrated authentication. At construction each instance gets a new
 * GUID as its contact id and the current Windows logon name, without its domain, as its user id.
 * It also opens its own temporary log file and registers it as a process-wide trace listener.
 * Write builds a parameterized INSERT, and any caught failure sets an error flag, is logged and is
 * rethrown. The finalizer closes the listener and deletes the log file unless that flag is set, so
 * log files remain only for instances that hit an error.
 */
using System;
using System.IO;
using System.Data.SqlClient;
using System.Diagnostics; // For writting log file
using System.Reflection;  // For assembly name
using System.Security;
using System.Security.Principal;

namespace Ixdavel
{
	public class TempRecord
	{
		/// <summary>
		/// Write sends a null field as database NULL, while an empty string is stored as an empty
		/// string.
		/// </summary>
		public string NameFirst;
		public string NameLast;
		public string JobTitle;
		public string CompanyName;
		public string AddressCity;
		public string AddressState;
		public string AddressStreetAndNumber;
		public string AddressZipCode;
		public string AddressCountry;
		public string Email;
		public string WebPage;
		public string PhoneWork;
		public string PhoneMobile;
		public string PhoneHome;
		public string Fax;
		public string Skype;

		private readonly string _contactId;
		private readonly string _userId;
		/// <summary>
		/// Set by every catch block in this class; the finalizer reads it to decide whether the log
		/// file is kept.
		/// </summary>
		private bool anyError2Log;
		private string log_file;
		private TextWriterTraceListener myTextListener;

		/// <summary>
		/// Runs only when the garbage collector finalizes the object, so until then the log file
		/// stays on disk and keeps receiving trace output from the whole process.
		/// </summary>
		~TempRecord ()
		{
			// The listener is removed and closed first, so the file is no longer open when it is
			// deleted and later instances no longer write to it.
			Trace.Listeners.Remove (myTextListener);
			myTextListener?.Close ();
			if (!anyError2Log)
			{
				File.Delete(log_file);
			}
		}

		/// <summary>
		/// The logon name is read before this instance's listener exists, so its trace lines, and
		/// any SecurityException it rethrows, reach only listeners registered earlier.
		/// </summary>
		public TempRecord ()
		{
			anyError2Log = false;

			_contactId = Guid.NewGuid().ToString();
			_userId =  GetWindowsLogonName ();

			// GetTempPath ends with a directory separator, so plain concatenation gives a path
			// such as "<temp>\<AssemblyName>_<guid>.log", unique per instance because of the fresh
			// GUID.
			log_file = Path.GetTempPath();
			log_file = log_file + Assembly.GetExecutingAssembly().GetName().Name + "_" + Guid.NewGuid().ToString() + ".log";

			Trace.WriteLine ("Set up trace file: " + log_file);

			// Create new TextWriterTraceListener using file as the output
			// stream and adding it to the Listeners collection. 
			myTextListener = 
				new TextWriterTraceListener (log_file);
			// Trace.Listeners is shared by the whole process, so every instance adds one more
			// listener and later trace output goes to every log file whose instance is not yet
			// finalized.
			Trace.Listeners.Add (myTextListener);

			// Write output to the file.
			Trace.AutoFlush = true;
		}

		/// <summary>
		/// Returns only the part after the last backslash, so "DOMAIN\jdoe" becomes "jdoe" and a
		/// name with no backslash is returned unchanged.
		/// </summary>
		private  string GetWindowsLogonName ()
		{
			string windowsUserID;
			try 
			{
				Trace.WriteLine ("Try to get Windows logon name (call to WindowsIdentity.GetCurrent().Name) ...");
				windowsUserID = WindowsIdentity.GetCurrent ().Name;
				if (windowsUserID.Contains ("\\"))
				{
					windowsUserID = windowsUserID.Remove (0, windowsUserID.LastIndexOf ("\\") + 1);
				}
			} 
			catch (SecurityException e)
			{
				anyError2Log = true;
				Trace.WriteLine ("Catching SecurityException");
				Trace.WriteLine ("Message: " + e.Message);
				throw;
			}

			return windowsUserID;
		}

		public string ContactId
		{
			get {return _contactId;}
		}

		public string UserId
		{
			get {return _userId;}
		}

		/// <summary>
		/// Quotes each dot-separated part of a possibly schema-qualified name: surrounding spaces
		/// and brackets are trimmed, any inner ']' is doubled, and the part is wrapped in brackets.
		/// For example " [dbo] . my]tab " becomes "[dbo].[my]]tab]". A null or empty name is
		/// returned unchanged.
		/// </summary>
		private static string QuoteTableName (string table)
		{
			if (String.IsNullOrEmpty (table))
			{
				return table;
			}

			string[] parts = table.Split ('.');
			for (int index = 0; index < parts.Length; index++)
			{
				parts[index] = "[" + parts[index].Trim ().Trim ('[', ']').Replace ("]", "]]") + "]";
			}
			return String.Join (".", parts);
		}

		public void Write (string server, string database, string table)
		{
			// A table name cannot be passed as a SQL parameter, so it is quoted into the command
			// text, while every value goes through a parameter. The E-mail column is bracketed
			// because of its hyphen.
			string sqlInsertString =
				String.Format ("INSERT INTO {0} (ContactId,UserId,NameFirst,NameLast,JobTitle,CompanyName,AddressCity,AddressState,AddressStreetAndNumber,AddressZipCode,AddressCountry,[E-mail],WebPage,PhoneWork,PhoneMObile,PhoneHome,Fax,Skype) Values(@ColContactId,@ColUserId,@ColNameFirst,@ColNameLast,@ColJobTitle,@ColCompanyName,@ColAddressCity,@ColAddressState,@ColAddressStreetAndNumber,@ColAddressZipCode,@ColAddressCountry,@ColEmail,@ColWebPage,@ColPhoneWork,@ColPhoneMObile,@ColPhoneHome,@ColFax,@ColSkype)", QuoteTableName (table));
			SqlCommand myCommand = new SqlCommand (sqlInsertString);

			SqlParameter contactIdParameter = new SqlParameter ();
			contactIdParameter.ParameterName = "@ColContactId";
			// ContactId and UserId are assigned directly, without the DBNull substitution used for
			// the public fields.
			contactIdParameter.Value = ContactId;
			myCommand.Parameters.Add (contactIdParameter);

			SqlParameter userIdParameter = new SqlParameter ();
			userIdParameter.ParameterName = "@ColUserId";
			userIdParameter.Value = UserId;
			myCommand.Parameters.Add (userIdParameter);

			SqlParameter firstnameParameter = new SqlParameter ();
			firstnameParameter.ParameterName = "@ColNameFirst";
			// The cast to object lets ?? fall back to DBNull.Value, because a SqlParameter whose
			// Value is null is treated as not supplied and the command fails.
			firstnameParameter.Value = (object) NameFirst ?? DBNull.Value;
			myCommand.Parameters.Add (firstnameParameter);

			SqlParameter lastnameParameter = new SqlParameter ();
			lastnameParameter.ParameterName = "@ColNameLast";
			lastnameParameter.Value = (object) NameLast ?? DBNull.Value;
			myCommand.Parameters.Add (lastnameParameter);

			SqlParameter jobtitleParameter = new SqlParameter ();
			jobtitleParameter.ParameterName = "@ColJobTitle";
			jobtitleParameter.Value = (object) JobTitle ?? DBNull.Value;
			myCommand.Parameters.Add (jobtitleParameter);

			SqlParameter companyParameter = new SqlParameter ();
			companyParameter.ParameterName = "@ColCompanyName";
			companyParameter.Value = (object) CompanyName ?? DBNull.Value;
			myCommand.Parameters.Add (companyParameter);

			SqlParameter addresscityParameter = new SqlParameter ();
			addresscityParameter.ParameterName = "@ColAddressCity";
			addresscityParameter.Value = (object) AddressCity ?? DBNull.Value;
			myCommand.Parameters.Add (addresscityParameter);

			SqlParameter addressstateParameter = new SqlParameter ();
			addressstateParameter.ParameterName = "@ColAddressState";
			addressstateParameter.Value = (object) AddressState ?? DBNull.Value;
			myCommand.Parameters.Add (addressstateParameter);

			SqlParameter addressstreetandnumberParameter = new SqlParameter ();
			addressstreetandnumberParameter.ParameterName = "@ColAddressStreetAndNumber";
			addressstreetandnumberParameter.Value = (object) AddressStreetAndNumber ?? DBNull.Value;
			myCommand.Parameters.Add (addressstreetandnumberParameter);

			SqlParameter addresszipcodeParameter = new SqlParameter ();
			addresszipcodeParameter.ParameterName = "@ColAddressZipCode";
			addresszipcodeParameter.Value = (object) AddressZipCode ?? DBNull.Value;
			myCommand.Parameters.Add (addresszipcodeParameter);

			SqlParameter addresscountryParameter = new SqlParameter ();
			addresscountryParameter.ParameterName = "@ColAddressCountry";
			addresscountryParameter.Value = (object) AddressCountry ?? DBNull.Value;
			myCommand.Parameters.Add (addresscountryParameter);

			SqlParameter emailParameter = new SqlParameter ();
			emailParameter.ParameterName = "@ColEmail";
			emailParameter.Value = (object) Email ?? DBNull.Value;
			myCommand.Parameters.Add (emailParameter);

			SqlParameter webpageParameter = new SqlParameter ();
			webpageParameter.ParameterName = "@ColWebPage";
			webpageParameter.Value = (object) WebPage ?? DBNull.Value;
			myCommand.Parameters.Add (webpageParameter);

			SqlParameter phoneworkParameter = new SqlParameter ();
			phoneworkParameter.ParameterName = "@ColPhoneWork";
			phoneworkParameter.Value = (object) PhoneWork ?? DBNull.Value;
			myCommand.Parameters.Add (phoneworkParameter);

			SqlParameter phonemobileParameter = new SqlParameter ();
			phonemobileParameter.ParameterName = "@ColPhoneMObile";
			phonemobileParameter.Value = (object) PhoneMobile ?? DBNull.Value;
			myCommand.Parameters.Add (phonemobileParameter);

			SqlParameter phonehomeParameter = new SqlParameter ();
			phonehomeParameter.ParameterName = "@ColPhoneHome";
			phonehomeParameter.Value = (object) PhoneHome ?? DBNull.Value;
			myCommand.Parameters.Add (phonehomeParameter);

			SqlParameter faxParameter = new SqlParameter ();
			faxParameter.ParameterName = "@ColFax";
			faxParameter.Value = (object) Fax ?? DBNull.Value;
			myCommand.Parameters.Add (faxParameter);

			SqlParameter skypeParameter = new SqlParameter ();
			skypeParameter.ParameterName = "@ColSkype";
			skypeParameter.Value = (object) Skype ?? DBNull.Value;
			myCommand.Parameters.Add (skypeParameter);

			try {
				// Integrated Security=SSPI authenticates as the current Windows account, so the
				// connection string holds no password. The using block closes the connection even
				// when Open or ExecuteNonQuery throws.
				using (SqlConnection calvitecConn =	new SqlConnection (String.Format ("Initial Catalog={0};" +
				                                                                  "Data Source={1};" +
				                                                                  "Integrated Security=SSPI;",database,server)))
				{
				// Do not attempt to chain constructors. Although chained constructors would make the "myCommand" line shorter, the stack trace in the log would be interrupted.
					myCommand.Connection = calvitecConn;

					// Both the connection string and the command text are logged before each step,
					// so the log shows which step failed.
					Trace.WriteLine (String.Format ("Try to open Sql connection (connectionString=\"{0}\")...", calvitecConn.ConnectionString));
					calvitecConn.Open ();
					Trace.WriteLine (String.Format ("Try to execute Sql query (queryString=\"{0}\")...", myCommand.CommandText));
					myCommand.ExecuteNonQuery ();
				}
			}
			catch (InvalidOperationException e) {
				// Flags the error so the log file survives finalization, logs the message and
				// rethrows the original exception to the caller.
				anyError2Log = true;
				Trace.WriteLine ("Catching InvalidOperationException");
				Trace.WriteLine ("Message: " + e.Message);
				Trace.Unindent ();
				throw;
			}
			catch (SqlException e)
			{
				anyError2Log = true;
				Trace.WriteLine ("Catching SqlException");
				Trace.WriteLine ("Message: " + e.Message);
				// The SQL Server error number is logged alongside the message to identify the
				// specific server error.
				Trace.WriteLine ("Error number: " + e.Number);
				throw;
			}
		}
	}
}
