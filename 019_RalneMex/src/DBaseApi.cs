/*
 * Builds T-SQL text for a document queue database on SQL Server and runs it through a few
 * executors. Each executor opens its own SqlConnection, runs one batch and closes the connection
 * in finally. The create and insert helpers wrap their statement in a batch that declares @retval
 * as 0, runs the statement, sets @retval to 1 and selects it, so a scalar of 1 means the batch
 * reached its end. Identifiers pass through SQLQuoteName and literal values through SQLEncode
 * before being formatted into the text. Failures come back as the exception text in the ref
 * strerrmsg argument plus a sentinel return value, which is false, 0 or -1 depending on the
 * method.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;

namespace RalneMex
{
	public class DBaseApi
	{
		/// <summary>
		/// Sends CREATE DATABASE and ALTER DATABASE ... SET AUTO_CLOSE OFF as one batch through
		/// SQLExecuteStatement, both using the same bracket-quoted name (db]x becomes [db]]x]);
		/// returns false with strerrmsg set if the batch throws.
		/// </summary>
		public static bool SQLExecuteCreateDatabase(string connectionstring, string dbasename, ref string strerrmsg)
		{
			string strsql = string.Format("CREATE DATABASE {0}", SQLQuoteName(dbasename));
			strsql += ";" + string.Format("ALTER DATABASE {0} SET AUTO_CLOSE OFF", SQLQuoteName(dbasename));

			return DBaseApi.SQLExecuteStatement(connectionstring, strsql, ref strerrmsg);
		}

		public static int SQLExecuteCreateQueueTable(string strconnectionstring, ref string strerrmsg)
		{
			int nretval = 0;
			string strsqlqueue = "";
			string strsqldeclare = "";
			string strsqlsetvaliable = "";
			string strsqlretval = "";
			string strsqlreturnretval = "";
			string strsqlreturn = "";
			strsqldeclare = "DECLARE @retval AS INT";
			strsqlsetvaliable = "SET @retval = 0";
			// The QueueTable2250 setting, read with default "0", picks the table layout: only the
			// value "1" adds the six template columns, and any other value, including a missing
			// setting, gives the shorter layout. SQLExecuteAddExistingDocument reads the same
			// setting to choose its INSERT column list, so both must agree with the table actually
			// in the database.
			string value = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueTable2250", "0");
			if (value == "1")
			{
				strsqlqueue = "CREATE TABLE Queue(doc_id int IDENTITY(1,1) NOT NULL, dbc_state INT NOT NULL, priority INT NOT NULL, on_hold BIT NOT NULL, on_hold_message VARCHAR(512) NOT NULL, date_scanned VARCHAR(50) NOT NULL, date_modified VARCHAR(50) NOT NULL, page_count SMALLINT NOT NULL, data_state TINYINT NOT NULL, data_state_message VARCHAR(512) NOT NULL, locked_state tinyint NOT NULL, locked_owner VARCHAR(256) NOT NULL, profile VARCHAR(256) NOT NULL, unpacked BIT NOT NULL, deposit_type TINYINT NOT NULL, primary_template_id VARCHAR(256) NOT NULL, primary_template_text VARCHAR(256) NOT NULL, secondary_template_id INT NOT NULL, secondary_template_text VARCHAR(256) NOT NULL, template_type INT NOT NULL, template_type_display VARCHAR(256) NOT NULL, PRIMARY KEY (doc_id) )";
			}
			else
			{
				strsqlqueue = "CREATE TABLE Queue(doc_id int IDENTITY(1,1) NOT NULL, dbc_state INT NOT NULL, priority INT NOT NULL, on_hold BIT NOT NULL, on_hold_message VARCHAR(512) NOT NULL, date_scanned VARCHAR(50) NOT NULL, date_modified VARCHAR(50) NOT NULL, page_count SMALLINT NOT NULL, data_state TINYINT NOT NULL, data_state_message VARCHAR(512) NOT NULL, locked_state tinyint NOT NULL, locked_owner VARCHAR(256) NOT NULL, profile VARCHAR(256) NOT NULL, unpacked BIT NOT NULL, deposit_type TINYINT NOT NULL, PRIMARY KEY (doc_id) )";
			}
			strsqlretval = "SET @retval = 1";
			strsqlreturnretval = "SELECT @retval";
			// The parts are joined with semicolons into a single batch so @retval, declared first,
			// is still in scope at the final SELECT; sending them as separate commands would lose
			// the variable.
			strsqlreturn = strsqldeclare + ";" +
						   strsqlsetvaliable + ";" +
						   strsqlqueue + ";" +
						   strsqlretval + ";" +
						   strsqlreturnretval;

			nretval = SQLExecuteScalerNumeric(strconnectionstring,
											  strsqlreturn,
											  ref strerrmsg);

			return nretval;
		}
		/// <summary>
		/// Creates the per-profile tag table named profile + "_Tags" (profile Inv gives
		/// [Inv_Tags]), which is the table SQLExecuteAddTags and SQLExecuteAddExistingDocument
		/// insert into. strsqltagtypes is placed unchanged inside the parentheses as the column
		/// definition list. Returns 1 on success or -1 with strerrmsg set.
		/// </summary>
		public static int SQLExecuteCreateProfileTagsTable(string strconnectionstring,
														   string profile,
														   string strsqltagtypes,
														   ref string strerrmsg)
		{
			int nretval = 0;
			string strsqltags = "";
			string strsqldeclare = "";
			string strsqlsetvaliable = "";
			string strsqlretval = "";
			string strsqlreturnretval = "";
			string strsqlreturn = "";

			strsqldeclare = "DECLARE @retval AS INT";
			strsqlsetvaliable = "SET @retval = 0";

			strsqltags = string.Format("CREATE TABLE {0}({1})",
									   SQLQuoteName(profile + "_Tags"),
									   strsqltagtypes);


			strsqlretval = "SET @retval = 1";
			strsqlreturnretval = "SELECT @retval";
			strsqlreturn = strsqldeclare + ";" +
						   strsqlsetvaliable + ";" +
						   strsqltags + ";" +
						   strsqlretval + ";" +
						   strsqlreturnretval;

			nretval = SQLExecuteScalerNumeric(strconnectionstring,
											  strsqlreturn,
											  ref strerrmsg);

			return nretval;
		}
		/// <summary>
		/// Counts rows in sys.databases with this name, giving 1 when it exists, 0 when not, and -1
		/// on error. The name is compared as a string literal here, so it goes through SQLEncode
		/// rather than SQLQuoteName.
		/// </summary>
		public static int SQLExecuteDatabaseExists(string strconnectionstring, string name, ref string strerrmsg)
		{
			int nret = 0;
			string strsql = string.Format("SELECT COUNT(*) from sys.databases where name = '{0}'",
									   SQLEncode(name));

			nret = SQLExecuteScalerNumeric(strconnectionstring,
											  strsql,
											  ref strerrmsg);

			return nret;
		}
		/// <summary>
		/// Only tables in the dbo schema are counted, so a table of the same name in another schema
		/// gives 0.
		/// </summary>
		public static int SQLExecuteTableExists(string strconnectionstring, string name, ref string strerrmsg)
		{
			int nret = 0;
			string strsql = string.Format("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = 'dbo' AND  TABLE_NAME = '{0}'",
									   SQLEncode(name));

			nret = SQLExecuteScalerNumeric(strconnectionstring,
											  strsql,
											  ref strerrmsg);

			return nret;
		}
		/// <summary>
		/// Runs DBCC CHECKIDENT on Queue with RESEED 100, setting the identity's current value to
		/// 100. It returns the status captured by the ReturnValue parameter. It has no catch, so
		/// errors reach the caller as exceptions instead of through strerrmsg.
		/// </summary>
		public static int xx(string strconnectionstring, string name, ref string strerrmsg)
		{
			SqlConnection conn = null;
			conn = new SqlConnection(strconnectionstring);
			string strsql = "DBCC CHECKIDENT (\"Queue\", RESEED, 100)";

			SqlCommand cmd = new SqlCommand();
			SqlParameter parameterReturnValue = new SqlParameter();

			// Configure command's return value parameter
			parameterReturnValue.Direction = ParameterDirection.ReturnValue;

			cmd.CommandText = strsql;
			cmd.Connection = conn;
			cmd.Parameters.Add(parameterReturnValue);

			conn.Open();

			// The reader is closed before Value is read because SqlClient fills return-value
			// parameters only after the reader is closed.
			cmd.ExecuteReader().Close();

			return (int)parameterReturnValue.Value;

		}

		/// <summary>
		/// Runs sql and casts the first column of the first row to int. No rows gives 0. Any
		/// exception gives -1 with the exception text in strerrmsg, including the
		/// InvalidCastException from a DBNull or non-int scalar. COUNT(*) queries therefore return
		/// their count directly.
		/// </summary>
		public static int SQLExecuteScalerNumeric(string strconnectionstring,
												  string sql,
												  ref string strerrmsg)
		{
			int nret = 0;
			// Set only after Open succeeds, so finally closes only an opened connection; if the
			// connection constructor throws on a bad string, cmd is still null and is never
			// touched.
			bool bopencon = false;
			SqlConnection conn = null;
			SqlCommand cmd = null;

			try
			{
				conn = new SqlConnection(strconnectionstring);

				cmd = new SqlCommand();
				cmd.Connection = conn;

				conn.Open();
				bopencon = true;

				cmd.CommandText = sql;
				object num = cmd.ExecuteScalar();
				if (num == null)
					nret = 0;
				else
					nret = (int)num;

				return nret;
			}
			catch (Exception e)
			{
				strerrmsg = e.ToString();
				return -1;
			}
			finally
			{
				if (bopencon)
					cmd.Connection.Close();
			}
		}

		/// <summary>
		/// Runs sql with ExecuteNonQuery and discards the row count, so true only means no
		/// exception was thrown, not that any rows changed.
		/// </summary>
		public static bool SQLExecuteStatement(string connectionstring, string sql, ref string strerrmsg)
		{

			bool bopen = false;
			SqlConnection conn = null;
			SqlCommand cmd = null;

			try
			{
				conn = new SqlConnection(connectionstring);

				cmd = new SqlCommand(sql);
				cmd.Connection = conn;

				conn.Open();
				bopen = true;

				cmd.ExecuteNonQuery();

				return true;
			}
			catch (Exception e)
			{
				strerrmsg = e.ToString();
				return false;
			}
			finally
			{
				if (bopen)
					cmd.Connection.Close();
			}
		}
		/// <summary>
		/// Returns the affected-row count from ExecuteNonQuery (an UPDATE touching three rows gives
		/// 3), or -1 with strerrmsg set on error. ExecuteNonQuery itself also returns -1 for
		/// statements that report no count, such as DDL, so -1 alone does not separate the two;
		/// check strerrmsg.
		/// </summary>
		public static int SQLExecuteIntFunction(string connectionstring, string sql, ref string strerrmsg)
		{
			int nret = 0;
			bool topen = false;
			SqlConnection conn = null;
			SqlCommand cmd = null;

			try
			{
				conn = new SqlConnection(connectionstring);

				cmd = new SqlCommand(sql);
				cmd.Connection = conn;

				conn.Open();
				topen = true;

				nret = cmd.ExecuteNonQuery();

				return nret;
			}
			catch (Exception e)
			{
				strerrmsg = e.ToString();
				return -1;
			}
			finally
			{
				if (topen)
					cmd.Connection.Close();
			}
		}
		/// <summary>
		/// Assigns a new DataSet to ds and fills it with one DataTable per result set of sql. If
		/// Open throws, ds keeps its previous value; if Fill throws, ds holds the new, possibly
		/// partly filled set.
		/// </summary>
		public static bool SQLExecuteQueryData(string connectionstring,
											   string sql,
											   ref DataSet ds,
											   ref string strerrmsg)
		{
			SqlDataAdapter da = null;
			bool topen = false;
			SqlConnection conn = null;

			try
			{
				conn = new SqlConnection(connectionstring);
				// Because the connection is already open, the adapter leaves it open after Fill,
				// so the finally block has to close it.
				conn.Open();
				topen = true;

				using (da = new SqlDataAdapter(sql, conn))
				{
					ds = new DataSet();
					da.Fill(ds);
				}

				return true;
			}
			catch (Exception e)
			{
				strerrmsg = e.ToString();
				return false;
			}
			finally
			{
				if (topen)
					conn.Close();
			}
		}
		/// <summary>
		/// Inserts one row into the profile's _Tags table with each tag name as a column, its value
		/// as a quoted literal, and the docid. Returns 1 on success and 0 in three cases, each with
		/// strerrmsg set: docid or profile is missing, the tag arrays fail the checks in
		/// GenerateSQLInsertParams, or an exception is thrown.
		/// </summary>
		public static int SQLExecuteAddTags(string strconnectionstring,
											string docid,
											string profile,
											string[] tagnames,
											string[] tagvalues,
											ref string strerrmsg)
		{
			string strparamnames = "";
			string strparamvalues = "";
			string strsql = "";
			string strsqldeclare = "";
			string strsqlsetvaliable = "";
			string strsqlretval = "";
			string strsqlreturnretval = "";
			string strsqlreturn = "";
			int nret = 0;

			if ((string.IsNullOrEmpty(docid)) || (string.IsNullOrEmpty(profile)))
			{
				strerrmsg = "Missing document information";
				return 0;
			}

			if (!GenerateSQLInsertParams(tagnames,
										 tagvalues,
										 out strparamnames,
										 out strparamvalues))
			{
				strerrmsg = "Illegal tags SQL parameters";
				return 0;
			}

			strsqldeclare = "DECLARE @retval AS INT";
			strsqlsetvaliable = "SET @retval = 0";

			// For docid 42, profile Inv, names {"A","B"} and values {"x","y'z"} this gives INSERT
			// INTO [Inv_Tags] ([A], [B], doc_id) VALUES ('x', 'y''z', '42').
			strsql = string.Format("INSERT INTO {1} ({2}, doc_id) VALUES ({3}, '{0}')",
								   SQLEncode(docid),
								   SQLQuoteName(profile + "_Tags"),
								   strparamnames,
								   strparamvalues);

			strsqlretval = "SET @retval = 1";
			strsqlreturnretval = "SELECT @retval";
			strsqlreturn = strsqldeclare + ";" +
						   strsqlsetvaliable + ";" +
						   strsql + ";" +
						   strsqlretval + ";" +
						   strsqlreturnretval + ";";

			bool bopen = false;
			SqlConnection conn = null;
			SqlCommand cmd = null;

			try
			{
				conn = new SqlConnection(strconnectionstring);

				cmd = new SqlCommand(strsqlreturn);
				cmd.Connection = conn;

				conn.Open();
				bopen = true;

				// A null scalar makes this cast throw, and the catch turns that into 0.
				nret = (int)cmd.ExecuteScalar();
			}
			catch (System.Exception e)
			{
				strerrmsg = e.ToString();
				nret = 0;
			}
			finally
			{
				if (bopen)
					cmd.Connection.Close();
			}

			return nret;
		}

		/// <summary>
		/// Adds a document under a caller-supplied doc_id, writing its Queue row and its tag row in
		/// one transaction after a pre-check rejects an id already in Queue. Every value is written
		/// as a quoted string literal and converted by SQL Server to the column type, so '3' goes
		/// into an INT column as 3. A value that cannot convert fails the batch, and the method
		/// returns 0. Returns 1 on success or 0 with strerrmsg set.
		/// </summary>
		public static int SQLExecuteAddExistingDocument(string strconnectionstring,
											string docid,
											string profile,

											string dbcstate,
											string priority,
											string onhold,
											string onholdmessage,
											string pagecount,

											string datastate,
											string datastatemessage,
											string lockedstate,
											string lockedowner,
											string datescanned,
											string datemodified,
											string unpacked,
											string deposittype,
											string primarytplid,
											string primarytpltext,
											string secondarytplid,
											string secondarytpltext,
											string templatetype,
											string templatetypedisplay,

											string[] tagnames,
											string[] tagvalues,
											ref string strerrmsg)
		{
			string strparamnames = "";
			string strparamvalues = "";
			string strsqlqueue = "";
			string strsqltags = "";
			string strsql = "";
			string strsqldeclare = "";
			string strsqlsetvaliable = "";
			string strsqlretval = "";
			string strsqlreturnretval = "";
			string strsqloff = "";
			string strsqlreturn = "";
			string strsqlidentoff = "";
			int nret = 0;

			if ((string.IsNullOrEmpty(docid)) || (string.IsNullOrEmpty(profile)))
			{
				strerrmsg = "Missing document information";
				return 0;
			}

			if (!GenerateSQLInsertParams(tagnames,
										 tagvalues,
										 out strparamnames,
										 out strparamvalues))
			{
				strerrmsg = "Illegal tags SQL parameters";
				return 0;
			}

			// IDENTITY_INSERT must be ON before an explicit doc_id can be written into the
			// IDENTITY column. It is switched OFF again at the end of the batch because only one
			// table per session may have it ON.
			strsqlidentoff = "SET IDENTITY_INSERT Queue ON";
			strsqldeclare = "DECLARE @retval AS INT";
			strsqlsetvaliable = "SET @retval = 0";

			// The longer INSERT names the template columns, which exist only in a table created
			// while this setting was "1".
			string value = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueTable2250", "0");

			if (value == "1")
			{
				strsqlqueue = string.Format("INSERT INTO Queue(doc_id, profile, dbc_state, priority, on_hold, on_hold_message, data_state, data_state_message, page_count, locked_state, locked_owner, date_scanned, date_modified, unpacked, deposit_type, primary_template_id, primary_template_text, secondary_template_id, secondary_template_text, template_type, template_type_display) VALUES ('{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', '{7}', '{8}', '{9}', '{10}', '{11}', '{12}', '{13}', '{14}', '{15}', '{16}', '{17}', '{18}', '{19}', '{20}')",
									SQLEncode(docid),
									SQLEncode(profile),
									SQLEncode(dbcstate),
									SQLEncode(priority),
									SQLEncode(onhold),
									SQLEncode(onholdmessage),
									SQLEncode(datastate),
									SQLEncode(datastatemessage),
									SQLEncode(pagecount),
									SQLEncode(lockedstate),
										   SQLEncode(lockedowner),
										   SQLEncode(datescanned),
										   SQLEncode(datemodified),
										   SQLEncode(unpacked),
										   SQLEncode(deposittype),
										   SQLEncode(primarytplid),
										   SQLEncode(primarytpltext),
										   SQLEncode(secondarytplid),
										   SQLEncode(secondarytpltext),
										   SQLEncode(templatetype),
										   SQLEncode(templatetypedisplay));
			}
			else
			{
				strsqlqueue = string.Format("INSERT INTO Queue(doc_id, profile, dbc_state, priority, on_hold, on_hold_message, data_state, data_state_message, page_count, locked_state, locked_owner, date_scanned, date_modified, unpacked, deposit_type) VALUES ('{0}', '{1}', '{2}', '{3}', '{4}', '{5}', '{6}', '{7}', '{8}', '{9}', '{10}', '{11}', '{12}', '{13}', '{14}')",
									SQLEncode(docid),
									SQLEncode(profile),
									SQLEncode(dbcstate),
									SQLEncode(priority),
									SQLEncode(onhold),
									SQLEncode(onholdmessage),
									SQLEncode(datastate),
									SQLEncode(datastatemessage),
									SQLEncode(pagecount),
									SQLEncode(lockedstate),
										   SQLEncode(lockedowner),
										   SQLEncode(datescanned),
										   SQLEncode(datemodified),
										   SQLEncode(unpacked),
										   SQLEncode(deposittype));
			}

			strsqltags = string.Format("INSERT INTO {1} ({2}, doc_id) VALUES ({3}, '{0}')",
								   SQLEncode(docid),
								   SQLQuoteName(profile + "_Tags"),
								   strparamnames,
								   strparamvalues);

			strsqlretval = "SET @retval = 1";
			strsqlreturnretval = "SELECT @retval";

			strsqloff = "SET IDENTITY_INSERT Queue OFF";
			// Statement order matters: IDENTITY_INSERT comes before the Queue insert, the tag
			// insert follows in the same batch, and @retval becomes 1 only after both inserts.
			strsqlreturn = strsqlidentoff + ";" +
						   strsqldeclare + ";" +
						   strsqlsetvaliable + ";" +
						   strsqlqueue + ";" +
						   strsqltags + ";" +
						   strsqlretval + ";" +
						   strsqlreturnretval + ";" +
						   strsqloff;

			bool bopen = false;
			SqlConnection conn = null;
			SqlCommand cmd = null;

			SqlTransaction tx = null;
			// The pre-check runs on the same command before any transaction starts. Any row
			// returned for the id means it is taken, and the method then returns 0 without
			// touching the tables.
			string strsqlprechk = string.Format("SELECT doc_id FROM Queue WHERE doc_id = '{0}'", SQLEncode(docid));

			try
			{
				conn = new SqlConnection(strconnectionstring);

				cmd = new SqlCommand(strsqlprechk);
				cmd.Connection = conn;

				conn.Open();
				bopen = true;

				object o = cmd.ExecuteScalar();
				if (o != null)
				{
					nret = 0;
					strerrmsg = "Document ID already exists";
				}
				else
				{
					// The transaction is attached to cmd because SqlClient rejects commands on a
					// connection with a pending local transaction unless they carry it. If
					// ExecuteScalar throws, both inserts roll back together.
					tx = conn.BeginTransaction();
					cmd.Transaction = tx;
					cmd.CommandText = strsqlreturn;
					nret = (int)cmd.ExecuteScalar();
					tx.Commit();
					// Clearing tx after Commit keeps the catch block from trying to roll back a
					// committed transaction.
					tx = null;
				}
			}
			catch (System.Exception e)
			{
				strerrmsg = e.ToString();
				nret = 0;
				// Rollback errors are swallowed so strerrmsg keeps the text of the original
				// exception.
				if (tx != null)
				{
					try
					{
						tx.Rollback();
					}
					catch (System.Exception)
					{
					}
				}
			}
			finally
			{
				if (bopen)
					cmd.Connection.Close();
			}

			return nret;
		}
		/// <summary>
		/// Builds matching comma-separated column and value lists from parallel arrays. It returns
		/// false, with both outputs empty, when either array is null, the lengths differ or the
		/// arrays are empty. Names {"A]","B"} with values {"1",null} give [A]]], [B] and '1', '',
		/// since SQLEncode turns null into an empty string.
		/// </summary>
		static bool GenerateSQLInsertParams(string[] arrparamnames,
											string[] arrparamvalues,
											out string sqlparamnames,
											out string sqlparamvalues)
		{
			sqlparamnames = "";
			sqlparamvalues = "";

			if ((arrparamnames == null) || (arrparamvalues == null))
				return false;
			if (arrparamnames.Length != arrparamvalues.Length)
				return false;
			if (arrparamnames.Length == 0)
				return false;

			for (int n = 0; n < arrparamnames.Length; n++)
			{
				// The emptiness test marks the first item and is reliable because every appended
				// piece is at least [] or '' and so never empty.
				if (!string.IsNullOrEmpty(sqlparamnames))
					sqlparamnames += ", ";
				sqlparamnames += SQLQuoteName(arrparamnames[n]);

				if (!string.IsNullOrEmpty(sqlparamvalues))
					sqlparamvalues += ", ";
				sqlparamvalues += ("'" + SQLEncode(arrparamvalues[n]) + "'");
			}

			return true;
		}
		/// <summary>
		/// Wraps the name in brackets and doubles every ], so ab]c becomes [ab]]c]; null gives [],
		/// an empty identifier.
		/// </summary>
		internal static string SQLQuoteName(string strin)
		{
			if (strin == null)
				return "[]";

			return "[" + strin.Replace("]", "]]") + "]";
		}
		/// <summary>
		/// Doubles single quotes for use inside a quoted literal supplied by the caller, so it's
		/// becomes it''s; null becomes the empty string.
		/// </summary>
		static string SQLEncode(string strin)
		{
			string strencoded = "";

			if (strin == null)
				return strencoded;

			strencoded = strin.Replace("'", "''");
			return strencoded;
		}
	}
}
