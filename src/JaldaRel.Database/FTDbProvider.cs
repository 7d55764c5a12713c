/*
 * Keeps a SQLite database that stores sync records, folder and mail item pairings, and a per-file
 * password table, all behind one static connection string. InitDB must run first: it creates the
 * target directory, sets the connection string and builds or upgrades the schema. Only after that
 * do GetSQLConnection, GetPassword and SetPassword reach the right file. Each call opens and
 * disposes its own connection, so the only state shared between methods is the connection string.
 */
using System;
using System.Linq;
using System.Data.SQLite;
using System.Data;
using System.IO;

namespace JaldaRel.Database
{
    public static class FTDbProvider
    {
        /// <summary>
        /// Returns a new, unopened connection each time; callers own it and must open and dispose
        /// it. Before InitDB has set the connection string, it is built from an empty string.
        /// </summary>
        public static SQLiteConnection GetSQLConnection()
        {
            return new SQLiteConnection(ConnectionString);
        }

        /// <summary>
        /// Maps a column value to text, turning DBNull into an empty string. A null reference makes
        /// ToString throw, and the catch turns that into an empty string too.
        /// </summary>
        public static string GetString(object value)
        {
            try
            {
                if (value != DBNull.Value)
                {
                    return value.ToString();
                }
                else
                {
                    return string.Empty;
                }
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// Looks up the password stored for an exact file path. It returns an empty string when no
        /// row matches, when the stored value is NULL, or when any step throws, so callers cannot
        /// tell these cases apart.
        /// </summary>
        public static string GetPassword(string filePath)
        {
            string strRet = "";
            try
            {
                using (var conn = GetSQLConnection())
                {
                    using (var cmd = conn.CreateCommand())
                    {
                        cmd.CommandText = "SELECT Password from tblStores WHERE FilePath = @FilePath";
                        SQLiteParameter newParameter = new SQLiteParameter("@FilePath", filePath);
                        cmd.Parameters.Add(newParameter);
                        // The connection comes back unopened from GetSQLConnection, so this check
                        // always leads to Open here.
                        if (conn.State != ConnectionState.Open)
                        {
                            conn.Open();
                        }
                        using (var reader = cmd.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                strRet = GetString(reader.GetValue(0));
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return strRet;
        }

        /// <summary>
        /// Stores a password for a file path as an upsert done in two steps. It reads the current
        /// value, then issues an UPDATE when the value differs, an INSERT when no row exists, or
        /// nothing when it already matches. Failures are swallowed, so the caller gets no sign that
        /// nothing was saved.
        /// </summary>
        public static void SetPassword(string filePath, string password)
        {
            try
            {
                using (var conn = GetSQLConnection())
                {
                    using(var cmd = conn.CreateCommand())
                    {
                        cmd.CommandText = "SELECT Password from tblStores WHERE FilePath = @FilePath";
                        SQLiteParameter newParameter = new SQLiteParameter("@FilePath", filePath);
                        // Both parameters are bound up front. The same command object is reused
                        // for the UPDATE or INSERT below, which needs both @FilePath and
                        // @Password.
                        cmd.Parameters.Add(newParameter);
                        newParameter = new SQLiteParameter("@Password", password);
                        cmd.Parameters.Add(newParameter);

                        string strQuery = "";
                        conn.Open();
                        // The reader is closed at the end of this block before the command runs
                        // again. A command cannot run another statement while its reader is still
                        // open.
                        using (var reader = cmd.ExecuteReader())
                        {
                            if(reader.Read())
                            {
                                // Example: a stored "abc" and a new "abc" leave strQuery empty, so
                                // no write happens; a stored "abc" and a new "xyz" pick the
                                // UPDATE.
                                if(GetString(reader.GetValue(0)) != password)
                                {
                                    strQuery = "UPDATE tblStores SET Password = @Password WHERE FilePath = @FilePath";
                                }
                            }
                            else
                            {
                                strQuery = "INSERT INTO tblStores (FilePath, Password) VALUES(@FilePath, @Password)";
                            }
                        }

                        if (!string.IsNullOrEmpty(strQuery))
                        {
                            cmd.CommandText = strQuery;
                            cmd.ExecuteNonQuery();
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Must be called before any other method here. A path with no directory part, such as
        /// "ft.db", makes it return early, so the connection string stays empty and no schema is
        /// created. For "db\\ft.db" the directory "db" is created if it is missing.
        /// </summary>
        public static void InitDB(string DbPath)
        {
            string dir = Path.GetDirectoryName(DbPath);
            if (string.IsNullOrEmpty(dir))
            {
                return;
            }
            DirectoryInfo info = new System.IO.DirectoryInfo(dir);
            if (!info.Exists)
            {
                info.Create();
            }
            string strPassword = "";
            if (string.IsNullOrEmpty(strPassword))
            {
                //No password
                ConnectionString = "Data Source=" + DbPath + ";";
            }
            else
            {
                ConnectionString = string.Format("Data Source={0};Password={1};", DbPath, strPassword);
            }
            // With the connection string set, the first Open in CreateDB creates the database file
            // if it does not exist yet.
            CreateDB();
        }

        /// <summary>
        /// Create DB file and tables if they don't exist created
        /// </summary>
        private static void CreateDB()
        {
            // Every statement can be run again safely because of IF NOT EXISTS, so calling it on
            // an existing database changes nothing except the possible column upgrade. Everything
            // runs in one transaction, so a failure rolls back the whole schema step and rethrows
            // to InitDB's caller.
            using (var conn = GetSQLConnection())
            {
                conn.Open();
                using (var tranCre = conn.BeginTransaction())
                {
                    try
                    {
                        SQLiteCommand cmd;
                        using (cmd = conn.CreateCommand())
                        {
                            //tblSync OL custom folder sync
                            ExecuteNonQuery(ref cmd, "CREATE TABLE IF NOT EXISTS tblSync (ID INTEGER PRIMARY KEY AUTOINCREMENT, PstID1 TEXT DEFAULT \"\", PstID2 TEXT DEFAULT \"\", SyncType INTEGER, LastSyncTime INTEGER);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblSync_PstID1_index on tblSync (PstID1);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblSync_PstID2_index on tblSync (PstID2);");
                            ExecuteNonQuery(ref cmd, "CREATE UNIQUE INDEX IF NOT EXISTS tblSync_ID_index on tblSync (ID ASC);");
                            //tblFolders OL folders
                            ExecuteNonQuery(ref cmd, "CREATE TABLE IF NOT EXISTS tblFolders (ID INTEGER PRIMARY KEY AUTOINCREMENT, EntryID1 TEXT DEFAULT \"\", EntryID2 TEXT DEFAULT \"\", SyncID INTEGER DEFAULT \"\", Active INTEGER);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblFolders_PstID1_index on tblFolders (EntryID1);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblFolders_PstID2_index on tblFolders (EntryID2);");
                            ExecuteNonQuery(ref cmd, "CREATE UNIQUE INDEX IF NOT EXISTS tblFolders_ID_index on tblFolders (ID ASC);");
                            //tblItems Mail items
                            ExecuteNonQuery(ref cmd, "CREATE TABLE IF NOT EXISTS tblItems (ID INTEGER PRIMARY KEY AUTOINCREMENT, EntryID1 TEXT DEFAULT \"\", Subject1 TEXT DEFAULT \"\", CompanyName1 TEXT DEFAULT \"\", LastModificationTime1 INTEGER, Read2 INTEGER, EntryID2 TEXT DEFAULT \"\", Subject2 TEXT DEFAULT \"\", CompanyName2 TEXT DEFAULT \"\", LastModificationTime2 INTEGER, Read1 INTEGER DEFAULT 0, FolderID INTEGER, UnRead INTEGER DEFAULT -1);");
                            ExecuteNonQuery(ref cmd, "CREATE UNIQUE INDEX IF NOT EXISTS tblItems_ID_index on tblItems (ID ASC);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblItems_EntryID1_index on tblItems (EntryID1);");
                            ExecuteNonQuery(ref cmd, "CREATE INDEX IF NOT EXISTS tblItems_EntryID2_index on tblItems (EntryID2);");
                            //tblStores PST password
                            ExecuteNonQuery(ref cmd, "CREATE TABLE IF NOT EXISTS tblStores (ID INTEGER PRIMARY KEY AUTOINCREMENT, FilePath TEXT, Password TEXT);");
                            ExecuteNonQuery(ref cmd, "CREATE UNIQUE INDEX IF NOT EXISTS tblStores_ID_index on tblStores (ID ASC);");
                            // Adds UnRead to tblItems tables created without it. On tables that
                            // already have the column, SQLite rejects the ALTER, and this inner
                            // catch keeps that error from reaching the outer rollback.
                            try
                            {
                                ExecuteNonQuery(ref cmd, "ALTER TABLE tblItems ADD COLUMN UnRead Integer Default -1;");
                            }
                            catch (Exception)
                            {//update tblItems only if not exists
                            }
                        }
                        tranCre.Commit();
                    }
                    catch (Exception)
                    {
                        tranCre.Rollback();
                        throw;
                    }
                }
            }
        }

        /// <summary>
        /// Runs each statement on one shared command object; every call overwrites the previous
        /// CommandText.
        /// </summary>
        private static void ExecuteNonQuery(ref SQLiteCommand cmd, string queryText)
        {
            cmd.CommandText = queryText;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Stays empty until InitDB assigns it; GetSQLConnection reads it on every call.
        /// </summary>
        private static string ConnectionString = string.Empty;
    }
}
