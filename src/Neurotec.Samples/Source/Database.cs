/*
 * Keeps biometric templates in a SQLite file and mirrors the Templates rows in an in-memory
 * dictionary keyed by row Id. The constructor finds or creates the file and both tables, then
 * opens one connection that every later query reuses. Load fills the cache from the table, while
 * Append, Clear and RemoveAt change the table first, then the cache, and then raise
 * OnDatabaseChanged. Callers address records by position, which GetRecord turns into the entry at
 * that place in the dictionary's enumeration. Checked flags live only on cached Record objects and
 * no table column holds them. Errors caught inside the query methods are shown in a message box
 * rather than thrown.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;

using Neurotec;
using Neurotec.Images;

using System.Data.SQLite;

namespace Neurotec.Samples.Source
{
	/// <summary>
	/// Stores templates info in SQLite database
	/// </summary>
	public class Database
	{
		/// <summary>
		/// Raised after Append, Clear and RemoveAt have changed both the table and the cache; Load
		/// does not raise it.
		/// </summary>
		public event DatabaseChanged OnDatabaseChanged;
		/// <summary>
		/// Raised only by SetRecordChecked, and only when the flag actually changes; SetChecked
		/// never raises it.
		/// </summary>
		public event DatabaseCheckedChange OnCheckedChanged;

		public System.EventArgs e = null;

		private readonly string _fileName;
		private readonly SQLiteConnection _sqliteConnection;
		/// <summary>
		/// Cache of Templates rows keyed by database Id. The positions used by the index-based
		/// methods come from this dictionary's enumeration, not from the Id.
		/// </summary>
		private readonly Dictionary<int, Record> _records;

		/// <summary>
		///  Creates database in special folder.
		/// </summary>
		public Database()
		{
			try
			{
				// If the per-user data folder cannot be resolved, the file name falls back to a
				// relative path, which resolves against the process's current directory.
				_fileName = Path.Combine(Utils.GetUserLocalDataDir("SentiSightSample"), "SentiSight.db");
			}
			catch
			{
				_fileName = "SentiSight.db";
			}
			// Runs before the connection is built so that a missing file is created with both
			// tables; an existing file is left as it is.
			CreateDbFile(_fileName);
			_sqliteConnection = new SQLiteConnection("Version=3;New=False;Compress=False;Data Source=" + _fileName);
			try
			{
				_sqliteConnection.Open();
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.ToString());
			}
			// If Open failed, the table checks are skipped, but the cache is still created below
			// so Count and GetRecord work on an empty set.
			if (_sqliteConnection.State == ConnectionState.Open)
			{
				try
				{
					// Covers a file that exists but lacks a table; the schema is the same as the
					// one in CreateDbFile.
					if (!TableExists("Templates"))
					{
						SQLiteCommand query = new SQLiteCommand(_sqliteConnection);
						query.CommandText = "CREATE TABLE Templates (Id INTEGER PRIMARY KEY, TemplateId TEXT NOT NULL," +
							" Template BLOB NOT NULL, Thumbnail BLOB);";
						query.ExecuteNonQuery();
					}
					if (!TableExists("Images"))
					{
						SQLiteCommand query2 = new SQLiteCommand(_sqliteConnection);
						query2.CommandText = "CREATE TABLE Images (Id INTEGER PRIMARY KEY, TemplateId INTEGER NOT NULL," +
							" BiometricType INTEGER NOT NULL, RecordIndex INTEGER NOT NULL, GenIndex INTEGER NOT NULL," +
							" FrameIndex INTEGER NOT NULL, Image BLOB NOT NULL);";
						query2.ExecuteNonQuery();
					}
				}
				catch (SQLiteException ex)
				{
					MessageBox.Show(ex.Message);
				}
			}
			_records = new Dictionary<int, Record>();
		}

		/// <summary>
		/// Sets check marker in the database for specified record.
		/// </summary>
		/// <param name="index">Record index.</param>
		/// <param name="check">true to check, false to uncheck.</param>
		public void SetRecordChecked(int index, bool check)
		{
			Record record = GetRecord(index);
			if (record.Checked != check)
			{
				record.Checked = check;
				if (OnCheckedChanged != null)
				{
					OnCheckedChanged(index, check);
				}
			}
		}

		/* Save changes */

		public void Save()
		{
			// VACUUM rebuilds the file to reclaim space left by deletes. No transaction is opened
			// anywhere, so each INSERT or DELETE is committed as soon as it runs.
			string query = "VACUUM";
			try
			{
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				sqlCommand.CommandText = query;
				sqlCommand.ExecuteNonQuery();
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Loads templates from the database. 
		/// </summary>
		public void Load()
		{
			// Thumbnail is not read; cached records hold only the Id, the TemplateId and the
			// template bytes.
			string query = "SELECT Id, TemplateId, Template FROM Templates";
			try
			{
				// The cache is emptied before reading, so a failure partway through leaves only
				// the rows read up to that point.
				_records.Clear();
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				sqlCommand.CommandText = query;
				SQLiteDataReader dataReader = sqlCommand.ExecuteReader();
				while (dataReader.Read())
				{
					int id = Convert.ToInt32(dataReader[0]);
					string templateId = (string)dataReader[1];
					byte[] templateData = (byte[])dataReader[2];
					_records.Add(id, new Record(id, templateId, templateData));
				}
				dataReader.Close();
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Adds template with specified ID into database.
		/// </summary>
		/// <param name="templateId">Template ID</param>
		/// <param name="templateData">Template as byte array</param>
		public void Append(String templateId, byte[] templateData)
		{
			try
			{
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				// Passing NULL for the INTEGER PRIMARY KEY lets SQLite assign the next row Id.
				sqlCommand.CommandText = "INSERT INTO Templates(Id, TemplateId, Template, Thumbnail) VALUES(NULL, @tmplid, @tmpl, NULL)";
				sqlCommand.Parameters.AddWithValue("@tmplid", templateId);
				sqlCommand.Parameters.AddWithValue("@tmpl", templateData);
				sqlCommand.ExecuteNonQuery();
				// last_insert_rowid is tracked per connection, so this must follow the INSERT on
				// the same connection; the returned Id becomes the cache key.
				int id = GetLastRowId();
				_records.Add(id, new Record(id, templateId, templateData));
				OnDatabaseChanged(this);
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Clears database 
		/// </summary>
		public void Clear()
		{
			try
			{
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				// Only Templates rows are deleted; the Images table is not touched.
				sqlCommand.CommandText = "DELETE FROM Templates";
				sqlCommand.ExecuteNonQuery();
				_records.Clear();
				OnDatabaseChanged(this);
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Removes specified template from database
		/// </summary>
		/// <param name="index">Record index</param>
		public void RemoveAt(int index)
		{
			// The index is a position in the cache; that record's Id then keys both the SQL DELETE
			// and the cache removal.
			Record record = GetRecord(index);
			int id = record.Id;
			try
			{
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				sqlCommand.CommandText = "DELETE FROM Templates WHERE Id = @dbid";
				sqlCommand.Parameters.AddWithValue("@dbid", id);
				sqlCommand.ExecuteNonQuery();
				_records.Remove(id);
				OnDatabaseChanged(this);
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Returns records count in database.
		/// </summary>
		public int Count
		{
			get { return _records.Count; }
		}

		/// <summary>
		/// Returns next record
		/// </summary>
		/// <returns>Next record</returns>
		public Record GetNextRecord()
		{
			return null;
		}

		/// <summary>
		/// Returns record Id at specified index.
		/// </summary>
		/// <param name="index">Record index.</param>
		/// <returns>Record Id</returns>
		public string GetTemplateId(int index)
		{
			Record record = GetRecord(index);
			// An index with no record yields an empty string instead of null.
			return (record != null) ? record.TemplateId : "";
		}

		/// <summary>
		/// Returns true if specified record is checked
		/// </summary>
		/// <param name="index">Record index.</param>
		public bool GetCheked(int index)
		{
			Record record = GetRecord(index);
			return (record != null) ? record.Checked : false;
		}

		/// <summary>
		/// Checks specified template.
		/// </summary>
		/// <param name="index">Record index.</param>
		/// <param name="value">True to check; false to uncheck.</param>
		public void SetChecked(int index, bool value)
		{
			Record record = GetRecord(index);
			// Unlike SetRecordChecked, this changes the flag without raising OnCheckedChanged and
			// ignores indexes that have no record.
			if (record != null)
			{
				record.Checked = value;
			}
		}

		/// <summary>
		/// Return record
		/// </summary>
		/// <param name="index">Record index</param>
		/// <returns>Record</returns>
		public Record GetRecord(int index)
		{
			Dictionary<int, Record>.Enumerator enumerator;
			try
			{
				// Steps the enumerator index + 1 times, so index 0 takes one MoveNext and index 2
				// takes three, landing on the third entry; the cost grows with the index. An index
				// outside 0..Count-1 gives null.
				enumerator = _records.GetEnumerator();
				for (int i = 1; i <= index + 1; i++)
				{
					enumerator.MoveNext();
				}
				KeyValuePair<int, Record> pair = enumerator.Current;
				return pair.Value;
			}
			catch
			{
				return null;
			}
		}

		/// <summary>
		/// Create database file
		/// </summary>
		/// <param name="dbFile">Database file path</param>
		private static void CreateDbFile(string dbFile)
		{
			// Creates the file only when it is missing. New=True creates a fresh database, and
			// this connection is closed because the constructor opens its own.
			if (!File.Exists(dbFile))
			{
				try
				{
					SQLiteConnection.CreateFile(dbFile);
					SQLiteConnection sqlConnection = new SQLiteConnection("Version=3;New=True;Compress=False;Data Source=" + dbFile);
					sqlConnection.Open();
					SQLiteCommand sqlCommand = new SQLiteCommand("CREATE TABLE Templates (Id INTEGER PRIMARY KEY, TemplateId TEXT NOT NULL," +
						" Template BLOB NOT NULL, Thumbnail BLOB)", sqlConnection);
					sqlCommand.ExecuteNonQuery();
					sqlCommand = new SQLiteCommand("CREATE TABLE Images (Id INTEGER PRIMARY KEY, TemplateId INTEGER NOT NULL," +
						" BiometricType INTEGER NOT NULL, RecordIndex INTEGER NOT NULL, GenIndex INTEGER NOT NULL," +
						" FrameIndex INTEGER NOT NULL, Image BLOB NOT NULL)", sqlConnection);
					sqlCommand.ExecuteNonQuery();
					sqlConnection.Close();
				}
				catch (SQLiteException ex)
				{
					MessageBox.Show(ex.Message);
				}
			}
		}

		/// <summary>
		/// Returns 0 after showing the error if the query fails.
		/// </summary>
		private int GetLastRowId()
		{
			try
			{
				SQLiteCommand command = new SQLiteCommand(_sqliteConnection);
				command.CommandText = "SELECT last_insert_rowid();";
				SQLiteDataReader dataReader = command.ExecuteReader();
				dataReader.Read();
				int Id = Convert.ToInt32(dataReader[0]);
				dataReader.Close();
				return Id;
			}
			catch (SQLiteException ex)
			{
				MessageBox.Show(ex.Message);
			}
			return 0;
		}

		private bool TableExists(string tableName)
		{
			// Matches any sqlite_master entry with this name. A query error counts as absent, so
			// the constructor then tries CREATE TABLE and shows that error instead.
			string query = "SELECT name FROM sqlite_master WHERE name=@name";
			try
			{
				SQLiteCommand sqlCommand = new SQLiteCommand(_sqliteConnection);
				sqlCommand.CommandText = query;
				sqlCommand.Parameters.AddWithValue("@name", tableName);
				using (SQLiteDataReader dataReader = sqlCommand.ExecuteReader())
					return dataReader.HasRows;
			}
			catch
			{
				return false;
			}
		}
	}
}
