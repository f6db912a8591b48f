// Runs TempRecord against the SQL Server stand-in that the test command starts
// (stubs/sqlserver/start, database Scans made from 001_Ixdavel/sql/Contacts.sql).
using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using Mono.Data.Sqlite;
using Xunit;

namespace Ixdavel.Tests
{
	public class TempRecordTests
	{
		/// <summary>
		/// Port comes from SQLSERVER_PORT and falls back to 1433 when the variable is unset.
		/// </summary>
		static readonly string Server = "localhost," + (Environment.GetEnvironmentVariable ("SQLSERVER_PORT") ?? "1433");
		/// <summary>
		/// Order matters: the row read back is compared position by position with ContactId, UserId
		/// and then TempRecord's public fields in the order reflection returns them.
		/// </summary>
		static readonly string[] Columns = { "ContactId", "UserId", "NameFirst", "NameLast", "JobTitle", "CompanyName",
			"AddressCity", "AddressState", "AddressStreetAndNumber", "AddressZipCode", "AddressCountry", "E-mail",
			"WebPage", "PhoneWork", "PhoneMObile", "PhoneHome", "Fax", "Skype" };

		static string LogFileOf (TempRecord record)
		{
			// log_file is private, so it is read through reflection.
			return (string) typeof (TempRecord).GetField ("log_file", BindingFlags.NonPublic | BindingFlags.Instance).GetValue (record);
		}

		static void CollectFinalizedRecords ()
		{
			// Collecting and then waiting for finalizers lets the tests check the log file and
			// listener after the record becomes unreachable.
			GC.Collect ();
			GC.WaitForPendingFinalizers ();
		}

		static TempRecord RecordWithEveryField ()
		{
			var record = new TempRecord ();
			foreach (FieldInfo field in typeof (TempRecord).GetFields ())
			{
				field.SetValue (record, field.Name + " value");
			}
			return record;
		}

		/// <summary>
		/// NoInlining keeps the record local to this frame, so it is unreachable once the helper
		/// returns and the caller forces collection.
		/// </summary>
		[MethodImpl (MethodImplOptions.NoInlining)]
		static string[] WriteRecordWithEveryField (out string logFile, out TraceListener listener)
		{
			TempRecord record = RecordWithEveryField ();
			// Taken after the record is built and before Write; the test later expects this last
			// listener to be gone.
			listener = Trace.Listeners[Trace.Listeners.Count - 1];
			// Left null so the test can check that an unset field comes back as a database NULL.
			record.Skype = null;
			record.Write (Server, "Scans", "dbo.Contacts");
			logFile = LogFileOf (record);
			Assert.Contains ("Try to execute Sql query", File.ReadAllText (logFile));
			return new[] { record.ContactId, record.UserId }.Concat (typeof (TempRecord).GetFields ().Select (field => (string) field.GetValue (record))).ToArray ();
		}

		[Fact]
		public void WriteInsertsAllEighteenColumnsAndTheLogGoesWithTheRecord ()
		{
			string logFile;
			TraceListener listener;
			string[] expected = WriteRecordWithEveryField (out logFile, out listener);

			// ContactId must parse as a GUID, and UserId must be the current user's name.
			Assert.True (Guid.TryParse (expected[0], out _));
			Assert.Equal (Environment.UserName, expected[1]);
			using (var connection = new SqliteConnection ("Data Source=" + Path.Combine (Environment.GetEnvironmentVariable ("SQLSERVER_DATA"), "Scans.db")))
			{
				connection.Open ();
				// Brackets are needed because "E-mail" contains a hyphen.
				var command = new SqliteCommand ("SELECT " + string.Join (",", Columns.Select (name => "[" + name + "]")) + " FROM Contacts WHERE ContactId = @id", connection);
				command.Parameters.AddWithValue ("@id", expected[0]);
				using (SqliteDataReader reader = command.ExecuteReader ())
				{
					Assert.True (reader.Read ());
					Assert.Equal (expected, Enumerable.Range (0, Columns.Length).Select (index => reader.IsDBNull (index) ? null : reader.GetString (index)));
				}
			}
			CollectFinalizedRecords ();
			Assert.False (File.Exists (logFile));
			Assert.DoesNotContain (listener, Trace.Listeners.Cast<TraceListener> ());
		}

		[MethodImpl (MethodImplOptions.NoInlining)]
		static string WriteToMissingTable ()
		{
			TempRecord record = RecordWithEveryField ();
			try
			{
				record.Write (Server, "Scans", "dbo.NoSuchTable");
			}
			catch (SqlException error)
			{
				// 208 is SQL Server's invalid object name error.
				Assert.Equal (208, error.Number);
				return LogFileOf (record);
			}
			// Reached only if Write returned without throwing.
			throw new Xunit.Sdk.XunitException ("Write to a missing table did not throw a SqlException");
		}

		[Fact]
		public void WriteToAMissingTableThrows208AndKeepsTheLog ()
		{
			string logFile = WriteToMissingTable ();

			// Unlike the successful write, the log must still exist after collection and must
			// record the caught error.
			CollectFinalizedRecords ();
			string log = File.ReadAllText (logFile);
			Assert.Contains ("Catching SqlException", log);
			Assert.Contains ("Error number: 208", log);
		}
	}
}
