/*
 * Runs SQL against a library's database through the shared provider from DatabaseManager.Instance.
 * It covers row counts, a GUID lookup, column checks and paged lists. For a paged list it builds a
 * random key, runs the library's install script with placeholders filled in to create
 * key-qualified stored procedures, and calls the procedure. It then runs the uninstall script.
 * Errors are caught and passed to the current application's "Messages" library, and the caller
 * receives a default: an empty table, 0, null or false.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using System.Data.Common;
using System.Data;
using Welvoro.Comm.Extensions;

using System.Resources;
using Welvoro.Comm.Singletons;
using System.Text.RegularExpressions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public   class SqlConnect: ISqlConnect
    {



        /// <summary>
        /// Exceptions are reported to the Messages library, and the new, empty DataTable is
        /// returned either way.
        /// </summary>
        public   virtual DataTable GetTables(ILibraryComm library, ICommContext context )
        {
            DataTable dt = new DataTable();

            try
            {
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);

                DbCommand dbCommand = db.GetCommand();
                dbCommand.Connection = con;
                dbCommand.CommandText = "SHOW TABLES;";
                using (con)
                {
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return dt;
        }

       
        /// <summary>
        /// Same result as GetCommCountFromDB, which it calls directly.
        /// </summary>
        public int GetCommCount(ILibraryComm library, string tableName, ICommContext context)
        {

            return GetCommCountFromDB(library, tableName, context);
        }

        /// <summary>
        /// Counts all rows of TablePrefix plus tableName; for example, prefix "w_" with table
        /// "Parts" queries w_Parts. A failure also returns 0, so 0 does not by itself mean an empty
        /// table.
        /// </summary>
        public   int GetCommCountFromDB(ILibraryComm library, string tableName, ICommContext context)
        {
            int rows = 0;

            try
            {
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);

                DbCommand dbCommand = db.GetCommand();
                dbCommand.Connection = con;
                dbCommand.CommandText = "SELECT Count(*) FROM " + library.TablePrefix + tableName;
                using (con)
                {
                    con.Open();
                    rows = Convert.ToInt32(dbCommand.ExecuteScalar());
                    con.Close();
                }
            }
            catch (Exception ex)
            {
               ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return rows;
        }
        /// <summary>
        /// The where text follows WHERE exactly as passed, so it must be a complete SQL condition
        /// written against the prefixed table.
        /// </summary>
        public   int GetCommCountWhere(ILibraryComm library, string where, string tableName, ICommContext context)
        {
            int rows = 0;

            try
            {
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);

                DbCommand dbCommand = db.GetCommand();
                dbCommand.Connection = con;
                dbCommand.CommandText = "SELECT Count(*) FROM " + library.TablePrefix + tableName + " WHERE " + where;
                using (con)
                {
                    con.Open();
                    rows = Convert.ToInt32(dbCommand.ExecuteScalar());
                    con.Close();
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return rows;
        }
        /// <summary>
        /// The order of steps matters: install creates the key-qualified procedures, the call runs
        /// the first of them, and uninstall drops them afterwards. "1=1" fills {whereExp} with a
        /// condition true for every row.
        /// </summary>
        public   DataTable GetPagedCommList(ILibraryComm library, int startRow, int maxRows, string sortField, bool isAscending, string tableName, List<string> fields, ICommContext context)
        {
            DataTable dt = new DataTable();

            try
            {
                // Key example: ten capital letters plus "_", such as "ABCDEFGHIJ_". The procedure
                // called is then db.DBO followed by "ABCDEFGHIJ_GetPagedComms", so concurrent
                // calls use separate procedures.
                string key = getRandomKey() + "_";
                install(library, key, "1=1", sortField, isAscending, tableName, fields, context);
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);
                DbCommand cmd = db.GetCommand();
                cmd.Connection = con;
                cmd.CommandText = db.DBO + key + "GetPagedComms";
                cmd.CommandType = CommandType.StoredProcedure;
                sortField = (!string.IsNullOrEmpty(sortField)) ? library.ColumnPrefix + sortField : library.ColumnPrefix + "Name";
                db.AddWithValue(cmd, "@StartRowIndex", startRow);
                db.AddWithValue(cmd, "@MaximumRows", maxRows);
                con.Open();
                // CloseConnection closes the connection when the reader is closed, and
                // DataTable.Load reads the whole result set.
                DbDataReader dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
                dt.Load(dr);
                con.Close();
                uninstall(library, key, tableName, context);
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return dt;
        }

        /// <summary>
        /// Works like GetPagedCommList, but passes the caller's where text into {whereExp} and
        /// calls the GetPagedCommsWhere procedure.
        /// </summary>
        public   DataTable GetPagedCommListWhere(ILibraryComm library, int startRow, int maxRows, string sortField, bool isAscending, string where, string tableName, List<string> fields, ICommContext context)
        {
            DataTable dt = new DataTable();

            try
            {
                string key = getRandomKey() + "_";
                install(library, key, where, sortField, isAscending, tableName, fields, context);
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);
                DbCommand cmd = db.GetCommand();

                cmd.Connection = con;
                cmd.CommandText = db.DBO + key + "GetPagedCommsWhere";
                cmd.CommandType = CommandType.StoredProcedure;
                sortField = (!string.IsNullOrEmpty(sortField)) ? library.ColumnPrefix + sortField : library.ColumnPrefix + "Name";
                db.AddWithValue(cmd, "@StartRowIndex", startRow);
                db.AddWithValue(cmd, "@MaximumRows", maxRows);
                con.Open();
                DbDataReader dr = cmd.ExecuteReader(CommandBehavior.CloseConnection);
                dt.Load(dr);
                uninstall(library, key, tableName, context);
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return dt;
        }

        /// <summary>
        /// sqlCon must already be open; install opens it before this call. Errors are reported here
        /// and are not thrown back to install.
        /// </summary>
        private   void ExecuteSql(DbConnection sqlCon, ILibraryComm library, string key,
                                  string where, string sortBy, bool isAscending, string tableName, List<string> fields, ICommContext context )
        {
            try
            {
                IDatabaseConnect db = DatabaseManager.Instance.Provider;

                // With Multiline, "^" matches at the start of every line. The script is therefore
                // cut wherever a line begins with the provider's batch separator, in any letter
                // case.
                Regex regex = new Regex("^" + db.GoStatement,
         RegexOptions.IgnoreCase | RegexOptions.Multiline);
                // split script on GO command
                if (String.IsNullOrEmpty(tableName))
                {
                    // An empty or null table name falls back to the library's own table.
                    tableName = library.TableName;
                }
                string sqlScript = parseSQLScript(library.GetScript(tableName, db.InstallDBResourceId, context), library, key, where, sortBy, isAscending, tableName, fields, context);
                string[] commandTextArray = regex.Split(sqlScript);
                DbCommand command = sqlCon.CreateCommand();
                command.Connection = sqlCon;
                foreach (string commandText in commandTextArray)
                {
                    // Empty pieces, such as the one before a leading separator, are skipped. Each
                    // remaining batch runs in order on the one reused command.
                    if (commandText.Length > 0)
                    {
                        command.CommandText = commandText;
                        command.CommandType = System.Data.CommandType.Text;
                        command.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }

        }

        /// <summary>
        /// Closes and reopens the connection it is given, then runs the library's uninstall script
        /// for the same key. The same key yields the object names the install script created.
        /// </summary>
        private   void ExecuteDrop(DbConnection sqlCon, ILibraryComm library, string key,  string tableName, ICommContext context )
        {
            try
            {


                if (sqlCon.State != System.Data.ConnectionState.Closed)
                {
                    sqlCon.Close();
                }
                IDatabaseConnect db = DatabaseManager.Instance.Provider;

                Regex regex = new Regex("^" + db.GoStatement,
         RegexOptions.IgnoreCase | RegexOptions.Multiline);
                sqlCon.Open();
                // split script on GO command
                DbCommand command = sqlCon.CreateCommand();
                command.Connection = sqlCon;
                // The placeholder values here fill the uninstall script: where "1", an empty sort,
                // and an empty field list. The empty field list makes the three field placeholders
                // empty strings.
                string sqlScript = parseSQLScript(library.GetScript(tableName,  db.UninstallDBResourceId, context), library, key, "1", "", true,  tableName, new List<string>(), context);
                string[] commandTextArray = regex.Split(sqlScript);

                foreach (string commandText in commandTextArray)
                {
                    if (commandText.Length > 0)
                    {
                        command.CommandText = commandText;
                        command.CommandType = System.Data.CommandType.Text;
                        command.ExecuteNonQuery();
                    }
                }

                sqlCon.Close();

            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }

        }

        /// <summary>
        /// Opens its own connection for the install script and returns true whenever it returns.
        /// Connection errors propagate to the calling method's catch.
        /// </summary>
        protected   bool install(ILibraryComm library, string key, string where,
                                string sortBy, bool isAscending, string tableName, List<string> fields, ICommContext context)
        {


            DbConnection connection = DatabaseManager.Instance.Provider.GetConnection(library.ConnectionString);
            connection.Open();

            ExecuteSql(connection,   library, key, where, sortBy, isAscending, tableName, fields, context);

            connection.Close();


            return true;
        }

        /// <summary>
        /// Mirror of install for the uninstall script, also on a fresh connection.
        /// </summary>
        protected   bool uninstall(ILibraryComm library, string key, string tableName, ICommContext context)
        {



            DbConnection connection = DatabaseManager.Instance.Provider.GetConnection(library.ConnectionString);
            connection.Open();

            ExecuteDrop(connection,  library, key,  tableName, context);

            connection.Close();


            return true;
        }

        /// <summary>
        /// Overload that uses the library's default table name.
        /// </summary>
        protected   virtual string parseSQLScript(string script, ILibraryComm library, string key,
           string where, string sortBy, bool isAscending, List<string> fields, ICommContext context)
        {
            return parseSQLScript(script, library, key, where, sortBy, isAscending, library.TableName, fields, context);
        }
        /// <summary>
        /// Fills the script's {…} placeholders. Field fragments and the sort key come from the
        /// table's column info, and the remaining placeholders come from the provider, the key and
        /// the library. On an exception, the script keeps only the replacements made before the
        /// error.
        /// </summary>
        protected   virtual string parseSQLScript(string script, ILibraryComm library, string key,
                                            string where, string sortBy, bool isAscending, string table, List<string> fields, ICommContext context)
        {
            string sqlScript = script;

            try
            {
                IDatabaseConnect db = DatabaseManager.Instance.Provider;

                StringBuilder returnFieldsInfo = new StringBuilder();
                StringBuilder selectFieldsInfo = new StringBuilder();
                StringBuilder intoFieldsInfo = new StringBuilder();
                // The table is looked up by its upper-cased name. When it is not found, the three
                // field placeholders become empty strings.
                if (library.HasTable(table.ToUpper(), context))
                {


                    foreach (Dictionary<string, object> row in library.GetTableByTableName(table, context).GetColumnInfo(context))
                    {

                        string properName = StringUtilities.ConvertObjectToString(row["ProperName"]);
                        string fieldName = StringUtilities.ConvertObjectToString(row["FieldName"]);
                        string properShortName = StringUtilities.ConvertObjectToString(row["ProperShortName"]);
                       
                        if (properName != "GUID")//We are not going to use the long guid any longer for performance reasons.
                        {
                            // A sort given as a field name or proper name becomes the column's
                            // short name. For example, if sortBy "Name" matches a column with
                            // short name "Nm", {sortField} is filled from GetSortInfo("Nm",
                            // isAscending).
                            if (sortBy == fieldName || sortBy == properName)
                            {
                                sortBy = properShortName;
                            }
                            // A column is emitted if the requested fields list it under any of its
                            // three names. Its fragments are appended in column-info order, not in
                            // the order of fields.
                            if (fields.Contains(properName) || fields.Contains(fieldName) || fields.Contains(properShortName))
                            {
                                //not only does it have to be true it should also only be true for the fields needed.

                                FieldTypes fieldType = (FieldTypes)row["FieldType"];
                                returnFieldsInfo.Append(db.GetReturnFieldInfo(properShortName, fieldType));
                                selectFieldsInfo.Append(db.GetSelectFieldInfo(properShortName));
                                intoFieldsInfo.Append(db.GetIntoFieldInfo(properShortName));
                            }
                        }
                    }
                }
                sqlScript = sqlScript.Replace("{returnFieldsInfo}", returnFieldsInfo.ToString());
                sqlScript = sqlScript.Replace("{selectFieldsInfo}", selectFieldsInfo.ToString());
                sqlScript = sqlScript.Replace("{intoFieldsInfo}", intoFieldsInfo.ToString());
                sqlScript = sqlScript.Replace("{sortField}", db.GetSortInfo(sortBy, isAscending));
                sqlScript = sqlScript.Replace("{databaseOwner}", db.DBO);
                sqlScript = sqlScript.Replace("{objectQualifier}", key);
                sqlScript = sqlScript.Replace("{whereExp}", where);
                sqlScript = sqlScript.Replace("{columnPrefix}", library.ColumnPrefix);
                // Both the table placeholder and the count queries use TablePrefix plus the table
                // name.
                sqlScript = sqlScript.Replace("{tableName}", library.TablePrefix + table);
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }

            return sqlScript;
        }

        /// <summary>
        /// Builds a ten-letter key from 'A' to 'Z'. Floor(26 * r + 65) with r in [0, 1) gives codes
        /// 65 to 90. Seeding from a new GUID gives each call its own seed.
        /// </summary>
        private   static string getRandomKey()
        {
            StringBuilder strKey = new StringBuilder();
            Random ra = new Random(Guid.NewGuid().GetHashCode());
            for (int i = 0; i < 10; i++)
            {
                char c = Convert.ToChar(Convert.ToInt32(System.Math.Floor(26 * ra.NextDouble() + 65)));
                strKey.Append(c);
            }
            return strKey.ToString();
        }

        /// <summary>
        /// Returns true only if every requested name is among the table's columns, compared without
        /// regard to case. With no names requested it returns true. If the schema read fails the
        /// set stays empty, so any requested name gives false.
        /// </summary>
        public   bool HasColumns(ILibraryComm library, string tableName, ICommContext context, params string[] columns ) 
        {

            var columnSet = new HashSet<string>(StringComparer.OrdinalIgnoreCase);

            try
            {
                // restrictions: [ 0] = TABLE_CATALOG (skip / null)
                //               [ 1] = TABLE_SCHEMA  (often "dbo")
                //               [ 2] = TABLE_NAME
                //               [ 3] = COLUMN_NAME (skip / null)
                string[] restrictions = { null, 
                              null,
                              (library.TablePrefix + tableName.ToUpper()).Replace(" ","_"), 
                              null };

                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection conn = db.GetConnection(library.ConnectionString);
                using (conn)
                {
                    // Must open before calling GetSchema
                    conn.Open();

                    // Columns collection returns one row per column
                    DataTable cols = conn.GetSchema("Columns", restrictions);

                    // One schema row per column of the matched table.
                    foreach (DataRow r in cols.Rows)
                    {
                        // Column name is always present and case-insensitive comparison
                        columnSet.Add((string)r["COLUMN_NAME"]);
                    }

                    conn.Close();
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            // Compare regardless of case
            foreach (string needed in columns)
            {
                if (!columnSet.Contains(needed))
                    return false;
            }
            return true;
        }



        /// <summary>
        /// ModelName and MakerName are bound as parameters, and null becomes an empty string.
        /// ExecuteScalar yields the first GUID found, or null when no row matches or an error is
        /// reported.
        /// </summary>
        public   string GetCommGUIDWhere(ILibraryComm library, string ModelName, string MakerName, string tableName, ICommContext context) 
        {
            string guid = null;
            
           
            string where = "ModelName = @ModelName And MakerName = @MakerName";
            try
            {
               
                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);

                DbCommand dbCommand = db.GetCommand();
                dbCommand.Connection = con;
                dbCommand.CommandText = "SELECT GUID FROM " + library.TablePrefix + tableName + " WHERE " + where;
                db.AddWithValue(dbCommand, "@ModelName", ModelName ?? string.Empty);
                db.AddWithValue(dbCommand, "@MakerName", MakerName ?? string.Empty);
                using (con)
                {
                    con.Open();
                    guid=(string)dbCommand.ExecuteScalar();
                    con.Close();
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
            return guid;
        }


        /// <summary>
        /// Issues DROP TABLE for the table named TABLE_ followed by OldName. Failures go to the
        /// Messages library like the other methods.
        /// </summary>
        public void ChangeName(ILibraryComm library, string OldName, string NewName, ICommContext context) 
        {
            try
            {

                IDatabaseConnect db = DatabaseManager.Instance.Provider;
                DbConnection con = db.GetConnection(library.ConnectionString);

                DbCommand dbCommand = db.GetCommand();
                dbCommand.Connection = con;
                dbCommand.CommandText = "Drop TABLE TABLE_" + OldName;
                using (con)
                {
                    con.Open();
                    string sqlScripts=(string)dbCommand.ExecuteScalar();
                    con.Close();
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddLightException(ex, context);
            }
        }

    }
}
