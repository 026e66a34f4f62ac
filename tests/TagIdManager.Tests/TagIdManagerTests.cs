using System;
using DorteTia.LightODBC;
using Xunit;

namespace ZenteBex.TagIdManager.Tests
{
    // Runs through the ODBC DSN LockView5-Main (the SQL Server stand-in that .ci/run starts), as the
    // program reaches its database, in a database of its own (TagIdManagerTest): the test replaces
    // the DrugTypes table. LIGHTODBC_TEST_CS overrides the connection string.
    public class TagIdManagerTests : IDisposable
    {
        private const string Dsn = "DSN=LockView5-Main;UID=lockview;PWD=lockview";
        private static readonly string ConnStr = Environment.GetEnvironmentVariable("LIGHTODBC_TEST_CS")
            ?? Dsn + ";Database=TagIdManagerTest";

        private ADOConnection db = new ADOConnection(ADOLibraryKind.Odbc);

        public TagIdManagerTests()
        {
            using (var server = new ADOConnection(ADOLibraryKind.Odbc))
            {
                object affected = null;
                server.Open(Dsn);
                server.Execute("CREATE DATABASE IF NOT EXISTS TagIdManagerTest", ref affected);
            }
            db.Open(ConnStr);
            Execute("DROP TABLE IF EXISTS DrugTypes");
            Execute("CREATE TABLE DrugTypes (ID INT NOT NULL PRIMARY KEY, NarcName VARCHAR(50) NOT NULL, NarcName6 VARCHAR(6) NOT NULL)");
            Execute("INSERT INTO DrugTypes (ID, NarcName, NarcName6) VALUES (7, 'Morphine', 'MORPHN'), (9, 'Fentanyl', 'FENTNL')");
        }

        private void Execute(string sql)
        {
            object affected = null;
            db.Execute(sql, ref affected);
        }

        public void Dispose()
        {
            db.Dispose();
        }

        [Fact]
        public void TagBecomesEpcAndEpcTheSameTag()
        {
            var fromTag = new TagIdManager("Morphine-3-1234", ref db);
            Assert.Equal("C0DEA1AB", fromTag.Header);
            Assert.Equal("030004D2", fromTag.UuidHex);
            Assert.Equal(24, fromTag.EPC.Length);

            var fromEpc = new TagIdManager(fromTag.EPC, ref db);
            Assert.Equal("Morphine-3-1234", fromEpc.TagId);
            Assert.Equal(7, fromEpc.NarcNameId);
        }

        [Fact]
        public void EpcOfUnknownDrugIsRefused()
        {
            var codec = new TagIdManager();
            string epc = "C0DEA1AB" + codec.EncodeNarcName6("ASPIRN") + "030004D2";
            Assert.Throws<FormatException>(() => new TagIdManager(epc, ref db));
        }

        [Fact]
        public void TagWithStationOutOfRangeIsRefused()
        {
            Assert.Throws<FormatException>(() => new TagIdManager("Morphine-0-1234", ref db));
        }
    }
}
