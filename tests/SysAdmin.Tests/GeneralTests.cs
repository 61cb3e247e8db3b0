/*
 * Checks the shared helpers: clsGeneral.GetSqlData reading SysData rows, clsLog.WriteLog inserting
 * into Log, clsGeneral.WriteErrLogFile appending to a text file, and clsINI writing and reading an
 * ini file. The tests change static settings of clsGeneral to point it at the test database, a
 * dead server or a temporary file.
 */
using System;
using System.IO;
using Xunit;

namespace SysAdmin.Tests
{
    public class GeneralTests : DbTest
    {
        [Fact]
        public void GetSqlDataFillsTheNamedTableFromGetData()
        {
            string strKind = Key(3);
            // The three rows share the random Kind: two under Para P1 with codes A and B, and one
            // under P2 with code C.
            Scalar("INSERT INTO SysData (Kind, Para, Code, Description) VALUES (@p0, 'P1', 'A', 'First'); " +
                   "INSERT INTO SysData (Kind, Para, Code, Description) VALUES (@p0, 'P1', 'B', 'Second'); " +
                   "INSERT INTO SysData (Kind, Para, Code, Description) VALUES (@p0, 'P2', 'C', 'Third')", strKind);
            clsGeneral.SQL_CONNECTION_STRING = strCnn;
            // The parameter arrives blank-padded to 100 characters and must still match.
            Assert.Equal(new[] { "A", "B" }, Column(clsGeneral.GetSqlData(strKind, "P1", "Items"), "Code"));
            // An empty Para is expected to return every row of the Kind, P1 and P2 alike, so 3.
            Assert.Equal(3, clsGeneral.GetSqlData(strKind, "", "Items").Tables["Items"].Rows.Count);

            // With the static connection string switched to the dead server, GetSqlData is
            // expected to return null.
            clsGeneral.SQL_CONNECTION_STRING = strDeadCnn;
            Assert.Null(clsGeneral.GetSqlData(strKind, "", "Items"));
        }

        [Fact]
        public void WriteLogStampsARowWithTheServerTime()
        {
            string strUserId = Key(10);
            clsLog.WriteLog(strCnn, strUserId, "Tests", "frmTest", "Save", "saved row 7");
            Assert.Equal(1, Convert.ToInt32(Scalar("SELECT COUNT(*) FROM Log WHERE UserId = @p0 AND Project = 'Tests' AND Form = 'frmTest' " +
                                                   "AND Method = 'Save' AND Content = 'saved row 7' AND DateTime IS NOT NULL", strUserId)));
            // No assertion follows; the test only requires that a write to an unreachable server
            // does not throw.
            clsLog.WriteLog(strDeadCnn, strUserId, "Tests", "frmTest", "Save", "lost");
        }

        [Fact]
        public void WriteErrLogFileAppendsEntries()
        {
            string strOld = clsGeneral.strLogFile;
            // strLogFile is static, so a temporary file stands in for it, and the finally block
            // deletes that file and restores the old path.
            clsGeneral.strLogFile = Path.GetTempFileName();
            try
            {
                clsGeneral.WriteErrLogFile("first error");
                clsGeneral.WriteErrLogFile("second error");
                string strLog = File.ReadAllText(clsGeneral.strLogFile);
                Assert.Contains("  :first error", strLog);
                Assert.True(strLog.IndexOf("first error") < strLog.IndexOf("  :second error"));
                // Splitting on the dashed separator yields one more piece than there are
                // separators; two entries give three pieces, and 3 − 1 = 2 separators, one per
                // entry.
                Assert.Equal(2, strLog.Split(new[] { "-------------------------------" }, StringSplitOptions.None).Length - 1);
            }
            finally
            {
                File.Delete(clsGeneral.strLogFile);
                clsGeneral.strLogFile = strOld;
            }
        }

        [Fact]
        public void IniWritesAndReadsValuesBack()
        {
            string strDir = Path.Combine(Path.GetTempPath(), Key(8));
            Directory.CreateDirectory(strDir);
            try
            {
                // clsINI is given a backslash path, so every '/' in the temp path is replaced.
                clsINI objIni = new clsINI(strDir.Replace('/', '\\') + "\\settings.ini");
                objIni.IniWriteValue("Database", "Server", "srv1");
                objIni.IniWriteValue("Database", "User", "sa");
                objIni.IniWriteValue("Client", "Branch", "HO");
                objIni.IniWriteValue("Database", "Server", "srv2");
                Assert.Equal("srv2", objIni.IniReadValue("Database", "Server"));
                Assert.Equal("sa", objIni.IniReadValue("Database", "User"));
                Assert.Equal("HO", objIni.IniReadValue("Client", "Branch"));
                Assert.Equal("", objIni.IniReadValue("Client", "Missing"));
                // The exact text shows that rewriting Server kept its place in the Database
                // section, that sections appear in the order they were first written, and that
                // lines end with a bare newline.
                Assert.Equal("[Database]\nServer=srv2\nUser=sa\n[Client]\nBranch=HO\n", File.ReadAllText(Path.Combine(strDir, "settings.ini")));

                objIni.IniWriteValue("Client", "Note", new string('x', 300));
                // A 300-character value reads back cut to 254 characters.
                Assert.Equal(new string('x', 254), objIni.IniReadValue("Client", "Note"));
            }
            finally
            {
                Directory.Delete(strDir, true);
            }
        }
    }
}
