/*
 * Tests the privilege lists and the per-user and per-group privilege and service rows. They rely
 * on the database already holding privileges PRINT and EXPORT, with only PRINT among the V14 ones,
 * and services 1 "Handling charge" and 2 "Storage charge". Failing statements are expected to
 * throw, either InvalidOperationException on an unopened connection or SqlException on a duplicate
 * insert.
 */
using Xunit;

namespace SysAdmin.Tests
{
    public class PrivilegeServiceTests : DbTest
    {
        [Fact]
        public void PrivilegesListAllOrOnlyV14()
        {
            clsPrivilege objPrivilege = new clsPrivilege { cnnCls = cnnCls };
            // Assert.Subset takes the superset first, so both PRINT and EXPORT must appear among
            // all privileges.
            Assert.Subset(new System.Collections.Generic.HashSet<string>(Column(objPrivilege.GetAllPrivileges(), "PrivilegeId")),
                new System.Collections.Generic.HashSet<string> { "PRINT", "EXPORT" });
            string[] arrV14 = Column(objPrivilege.GetAllV14Privileges(), "PrivilegeId");
            Assert.Contains("PRINT", arrV14);
            Assert.DoesNotContain("EXPORT", arrV14);
        }

        [Fact]
        public void UserPrivilegesAddListAndDelete()
        {
            string strUserId = AddUser();
            // The results of Add are not checked here; the row count below confirms both rows.
            new clsUserPrivilege { cnnCls = cnnCls, UserId = strUserId, PrivilegeId = "PRINT" }.Add();
            new clsUserPrivilege { cnnCls = cnnCls, UserId = strUserId, PrivilegeId = "EXPORT" }.Add();
            clsUserPrivilege objPrivilege = new clsUserPrivilege { cnnCls = cnnCls, UserId = strUserId, PrivilegeId = "PRINT" };
            Assert.Equal(2, objPrivilege.GetByUserId().Tables["UserPrivilege"].Rows.Count);

            // DeleteById removes only the row for the object's PrivilegeId, PRINT, leaving EXPORT;
            // DeleteAll then clears the user's remaining rows.
            Assert.True(objPrivilege.DeleteById());
            Assert.Equal(new[] { "EXPORT" }, Column(objPrivilege.GetByUserId(), "PrivilegeId"));
            Assert.True(objPrivilege.DeleteAll());
            Assert.Empty(Column(objPrivilege.GetByUserId(), "PrivilegeId"));

            // Swapping in a connection that was never opened makes Add throw
            // InvalidOperationException.
            objPrivilege.cnnCls = new System.Data.SqlClient.SqlConnection(strCnn);
            Assert.Throws<System.InvalidOperationException>(() => objPrivilege.Add());
        }

        [Fact]
        public void GroupPrivilegesAddListAndDelete()
        {
            // No group row is created; a random GroupId is enough for the privilege rows.
            string strGroupId = Key(10);
            new clsGroupPrivileges { cnnCls = cnnCls, GroupId = strGroupId, PrivilegeId = "PRINT" }.Add();
            new clsGroupPrivileges { cnnCls = cnnCls, GroupId = strGroupId, PrivilegeId = "EXPORT" }.Add();
            Assert.Throws<System.InvalidOperationException>(() => new clsGroupPrivileges { cnnCls = new System.Data.SqlClient.SqlConnection(strCnn), GroupId = strGroupId, PrivilegeId = "PRINT" }.Add());
            clsGroupPrivileges objPrivilege = new clsGroupPrivileges { cnnCls = cnnCls, GroupId = strGroupId, PrivilegeId = "EXPORT" };
            Assert.Equal(2, objPrivilege.GetByGroupId().Tables["GroupPrivilege"].Rows.Count);

            Assert.True(objPrivilege.DeleteById());
            Assert.Equal(new[] { "PRINT" }, Column(objPrivilege.GetByGroupId(), "PrivilegeId"));
            Assert.True(objPrivilege.DeleteAll());
            Assert.Empty(Column(objPrivilege.GetByGroupId(), "PrivilegeId"));
        }

        [Fact]
        public void ServiceListsSkipCancelledServicesInTheirOrder()
        {
            // The lists must equal exactly "1" then "2", so any other service in the table, such
            // as a cancelled one, must be left out, and the order matters.
            Assert.Equal(new[] { "1", "2" }, Column(new clsUserService { cnnCls = cnnCls }.GetAll(), "ServiceId"));
            Assert.Equal(new[] { "1", "2" }, Column(new clsGroupService { cnnCls = cnnCls }.GetAll(), "ServiceId"));
        }

        [Fact]
        public void UserServicesInsertListAndDelete()
        {
            string strUserId = AddUser();
            clsUserService objService = new clsUserService { cnnCls = cnnCls, UserId = strUserId, ServiceId = 2 };
            objService.Insert();
            // Inserting the same user and service again is expected to raise SqlException rather
            // than return quietly.
            Assert.Throws<System.Data.SqlClient.SqlException>(() => objService.Insert());
            Assert.Equal(new[] { "Storage charge" }, Column(objService.GetByUser(), "ServiceName"));
            // Delete returns nothing, so the empty list afterwards is the check.
            objService.Delete();
            Assert.Empty(Column(objService.GetByUser(), "ServiceName"));
        }

        [Fact]
        public void GroupServicesInsertListAndDelete()
        {
            clsGroupService objService = new clsGroupService { cnnCls = cnnCls, GroupId = Key(10), ServiceId = 1 };
            objService.Insert();
            // As with users, inserting the same group and service twice raises SqlException.
            Assert.Throws<System.Data.SqlClient.SqlException>(() => objService.Insert());
            Assert.Equal(new[] { "Handling charge" }, Column(objService.GetByGroup(), "ServiceName"));
            objService.Delete();
            Assert.Empty(Column(objService.GetByGroup(), "ServiceName"));
        }
    }
}
