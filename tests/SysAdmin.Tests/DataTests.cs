/*
 * Exercises the data classes for carrier access, dynamic settings, per-user values, tables and
 * reports against a live database, mostly through add, read, update and delete round trips. Each
 * test builds its objects on the open connection from DbTest and uses random keys from Key, so
 * rows written by different tests do not collide. The last test points the classes at a server
 * that is down and expects reads to give null rather than throw.
 */
using System;
using System.Data.SqlClient;
using Xunit;

namespace SysAdmin.Tests
{
    public class DataTests : DbTest
    {
        [Fact]
        public void CarrierAccessAddListAndDelete()
        {
            // Both rows share one UserOrGroupId and differ only by Carrier, so GetByKey returns
            // both of them in its CarrierAccess table.
            clsCarrierAccess objAccess = new clsCarrierAccess { cnnCls = cnnCls, UserOrGroupId = Key(10), Carrier = "VN" };
            Assert.True(objAccess.Add());
            objAccess.Carrier = "QH";
            Assert.True(objAccess.Add());
            Assert.Equal(2, objAccess.GetByKey().Tables["CarrierAccess"].Rows.Count);

            // Delete2 runs while Carrier is still "QH", and only "VN" is left afterwards, so it
            // removes the single row that matches both fields; Delete then clears what is left for
            // the UserOrGroupId.
            Assert.True(objAccess.Delete2());
            Assert.Equal(new[] { "VN" }, Column(objAccess.GetByKey(), "Carrier"));
            Assert.True(objAccess.Delete());
            Assert.Empty(Column(objAccess.GetByKey(), "Carrier"));
        }

        [Fact]
        public void DynamicAddGetUpdateAndDelete()
        {
            clsSysDynamic objData = new clsSysDynamic { cnnCls = cnnCls, DataKey = Key(10), DataName = "Date format", DataValue = "dd/MM/yyyy", DefaultValue = "MM/dd/yyyy" };
            Assert.True(objData.Add());
            // Adding the same DataKey a second time is expected to return false rather than throw.
            Assert.False(objData.Add());
            // A second object with only DataKey set shows that GetByKey fills DataName, DataValue
            // and DefaultValue from the stored row.
            clsSysDynamic objRead = new clsSysDynamic { cnnCls = cnnCls, DataKey = objData.DataKey };
            Assert.True(objRead.GetByKey());
            Assert.Equal(new[] { "Date format", "dd/MM/yyyy", "MM/dd/yyyy" }, new[] { objRead.DataName, objRead.DataValue, objRead.DefaultValue });

            objData.DataValue = "yyyy-MM-dd";
            Assert.True(objData.Update());
            Assert.True(objRead.GetByKey());
            Assert.Equal("yyyy-MM-dd", objRead.DataValue);
            Assert.Contains(objData.DataKey, Column(objData.GetAll(), "DataKey"));

            Assert.True(objData.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void ValuesAddGetUpdateAndDelete()
        {
            // UserId "" makes this the shared row for the field.
            clsSysValues objValue = new clsSysValues { cnnCls = cnnCls, Field = Key(10), RefControl = "txtBranch", AssignValue = "HO", UserId = "" };
            Assert.True(objValue.Add());
            // "someone" has no row of their own but still receives the shared row's "HO"; the call
            // also fills ValueId, which the steps below rely on.
            clsSysValues objRead = new clsSysValues { cnnCls = cnnCls, Field = objValue.Field, UserId = "someone" };
            Assert.True(objRead.GetByFieldAndUserId());
            Assert.Equal("HO", objRead.AssignValue);

            clsSysValues objById = new clsSysValues { cnnCls = cnnCls, ValueId = objRead.ValueId };
            Assert.True(objById.GetByKey());
            Assert.Equal(new[] { objValue.Field, "txtBranch", "HO", "" }, new[] { objById.Field, objById.RefControl, objById.AssignValue, objById.UserId });
            objById.AssignValue = "SGN";
            Assert.True(objById.Update());
            // This GetByKey works because GetByFieldAndUserId filled objRead.ValueId, so it
            // rereads the same row that was changed through objById.
            Assert.True(objRead.GetByKey());
            Assert.Equal("SGN", objRead.AssignValue);
            Assert.Contains(objValue.Field, Column(objValue.GetAll(), "Field"));

            Assert.True(objById.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void ValuesPreferTheUsersOwnRowToTheSharedOne()
        {
            string strField = Key(10), strUserId = Key(10);
            // Both rows have the same Field, one shared (UserId "") and one for strUserId, so the
            // lookup has a real choice to make.
            Assert.True(new clsSysValues { cnnCls = cnnCls, Field = strField, RefControl = "x", AssignValue = "shared", UserId = "" }.Add());
            Assert.True(new clsSysValues { cnnCls = cnnCls, Field = strField, RefControl = "x", AssignValue = "own", UserId = strUserId }.Add());
            clsSysValues objRead = new clsSysValues { cnnCls = cnnCls, Field = strField, UserId = strUserId };
            Assert.True(objRead.GetByFieldAndUserId());
            Assert.Equal("own", objRead.AssignValue);
        }

        [Fact]
        public void ValuesAddAndUpdateThrowWhenTheStatementFails()
        {
            // The connection is created but never opened; Add and Update are expected to throw
            // InvalidOperationException instead of returning false.
            clsSysValues objValue = new clsSysValues { cnnCls = new SqlConnection(strCnn), Field = "F", RefControl = "", AssignValue = "", UserId = "" };
            Assert.Throws<InvalidOperationException>(() => objValue.Add());
            Assert.Throws<InvalidOperationException>(() => objValue.Update());
        }

        [Fact]
        public void TableAddGetUpdateAndDelete()
        {
            // The second Add with the same alias must return false.
            clsSysTable objTable = new clsSysTable { cnnCls = cnnCls, TableAlias = Key(12), TableName = "SysUser", CanModify = true };
            Assert.True(objTable.Add());
            Assert.False(objTable.Add());
            clsSysTable objRead = new clsSysTable { cnnCls = cnnCls, TableAlias = objTable.TableAlias };
            Assert.True(objRead.GetByKey());
            Assert.Equal(new object[] { "SysUser", true }, new object[] { objRead.TableName, objRead.CanModify });

            objTable.TableName = "SysGroup";
            objTable.CanModify = false;
            Assert.True(objTable.Update());
            Assert.True(objRead.GetByKey());
            Assert.Equal(new object[] { "SysGroup", false }, new object[] { objRead.TableName, objRead.CanModify });
            Assert.Contains(objTable.TableAlias, Column(objTable.GetAll(), "TableAlias"));

            Assert.True(objTable.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void ReportAddGetUpdateAndDelete()
        {
            // ReportId is only three characters long, giving 34 to the power 3, that is 39,304
            // possible keys from Key.
            clsSysReport objReport = new clsSysReport { cnnCls = cnnCls, ReportId = Key(3), ReportTitle = "Users", ReportFile = "rptUsers.rpt", ProcedureName = "Sel_SysUserByUserId", Status = "A" };
            Assert.True(objReport.Add());
            clsSysReport objRead = new clsSysReport { cnnCls = cnnCls, ReportId = objReport.ReportId };
            Assert.True(objRead.GetByKey());
            Assert.Equal(new[] { "Users", "rptUsers.rpt", "Sel_SysUserByUserId" }, new[] { objRead.ReportTitle, objRead.ReportFile, objRead.ProcedureName });
            // Status is trimmed before the comparison, so a value read back with trailing blanks
            // still equals "A".
            Assert.Equal("A", objRead.Status.Trim());

            objReport.ReportTitle = "All users";
            objReport.Status = "X";
            Assert.True(objReport.Update());
            Assert.True(objRead.GetByKey());
            Assert.Equal("All users", objRead.ReportTitle);
            Assert.Contains(objReport.ReportId, Column(objReport.GetAll(), "ReportId"));

            Assert.True(objReport.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void ReadsOnAServerThatIsDownGiveNull()
        {
            // strDeadCnn points at port 1 with a two-second connect timeout, so the connection
            // fails quickly; GetAll and GetByKey are expected to return null instead of raising.
            SqlConnection cnnDead = new SqlConnection(strDeadCnn);
            Assert.Null(new clsSysGroup { cnnCls = cnnDead }.GetAll());
            Assert.Null(new clsCarrierAccess { cnnCls = cnnDead, UserOrGroupId = "x" }.GetByKey());
            Assert.Null(new RALNEZO.clsSysTask { cnnCls = cnnDead }.GetAll());
        }
    }
}
