/*
 * Tests the static FTDbProvider against a SQLite file that each test instance places in its own
 * temporary directory. The constructor runs InitDB on that path before every test body, and the
 * later calls take no path, so they depend on that earlier call. The tests check the four tables,
 * how passwords are stored per file path, and that a second InitDB keeps existing data.
 */
using System;
using System.IO;
using JaldaRel.Database;
using Xunit;

namespace CSharpTests
{
    public class FTDbProviderTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "ftdb-" + Guid.NewGuid().ToString("N"));

        public FTDbProviderTests()
        {
            // Neither dir nor its sub folder exists yet, so the File.Exists check in the first
            // test shows that InitDB creates the missing directories.
            FTDbProvider.InitDB(Path.Combine(dir, "sub", "sync.db"));
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// Each query opens its own provider connection and converts the single result to long, so
        /// COUNT(*) results compare directly with the expected counts.
        /// </summary>
        private static long Scalar(string sql)
        {
            using (var conn = FTDbProvider.GetSQLConnection())
            using (var cmd = conn.CreateCommand())
            {
                conn.Open();
                cmd.CommandText = sql;
                return Convert.ToInt64(cmd.ExecuteScalar());
            }
        }

        [Fact]
        public void InitDBCreatesDatabaseAndTables()
        {
            Assert.True(File.Exists(Path.Combine(dir, "sub", "sync.db")));
            Assert.Equal(4, Scalar("SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name IN ('tblSync','tblFolders','tblItems','tblStores')"));
        }

        [Fact]
        public void SetPasswordThenGetPasswordReturnsIt()
        {
            FTDbProvider.SetPassword("/a.pst", "secret");
            Assert.Equal("secret", FTDbProvider.GetPassword("/a.pst"));
        }

        [Fact]
        public void SecondSetPasswordUpdatesTheSameRow()
        {
            FTDbProvider.SetPassword("/a.pst", "one");
            FTDbProvider.SetPassword("/a.pst", "two");
            Assert.Equal("two", FTDbProvider.GetPassword("/a.pst"));
            // A count of 1 shows that a second SetPassword for the same path updates its row
            // instead of adding another.
            Assert.Equal(1, Scalar("SELECT COUNT(*) FROM tblStores"));
        }

        [Fact]
        public void GetPasswordOfUnknownFileIsEmpty()
        {
            // An unknown path gives an empty string, not null.
            Assert.Equal("", FTDbProvider.GetPassword("/missing.pst"));
        }

        [Fact]
        public void InitDBOnExistingDatabaseKeepsRows()
        {
            FTDbProvider.SetPassword("/a.pst", "secret");
            // A second InitDB on an existing file must keep its tables and rows.
            FTDbProvider.InitDB(Path.Combine(dir, "sub", "sync.db"));
            Assert.Equal("secret", FTDbProvider.GetPassword("/a.pst"));
        }
    }
}
