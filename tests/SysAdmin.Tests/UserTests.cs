/*
 * Tests the user data class against the database: users are written with Add or Update and checked
 * by reading a fresh instance back with GetByKey, so no value comes from the writer's own fields.
 * Further tests cover Delete with linked group and right rows, GetAll against Status, and
 * GetHRMUser against an existing employee.
 */
using System.Data;
using Xunit;

namespace SysAdmin.Tests
{
    public class clsSysUserTests : DbTest
    {
        /// <summary>
        /// Builds an unloaded user bound to the shared connection; an empty id is used where only
        /// list or lookup methods are called.
        /// </summary>
        clsSysUser User(string strId)
        {
            return new clsSysUser { cnnCls = cnnCls, UserId = strId };
        }

        [Fact]
        public void AddThenGetByKeyReadsTheRowBack()
        {
            string strId = Key(10);
            clsSysUser objUser = User(strId);
            objUser.UserName = "Le Van Cuong"; objUser.UserPos = "Clerk"; objUser.MobileNumber = "0912345678";
            objUser.UserPwd = "pw1"; objUser.Status = true;
            Assert.True(objUser.Add(1, "c@example.com", "SGN", 0));

            clsSysUser objRead = User(strId);
            Assert.True(objRead.GetByKey("A"));
            // The 1 passed first to Add is expected back as IsOuterSAGS true, and the e-mail and
            // station arguments as Email and BaseStation.
            Assert.Equal(new object[] { "Le Van Cuong", "Clerk", "0912345678", "pw1", true, true, "c@example.com", "SGN" },
                new object[] { objRead.UserName, objRead.UserPos, objRead.MobileNumber, objRead.UserPwd, objRead.Status,
                               objRead.IsOuterSAGS, objRead.Email, objRead.BaseStation });
            Assert.Equal(new[] { strId }, Column(objRead.GetByKey2(), "UserId"));
        }

        [Fact]
        public void UpdateAndChangePasswordRewriteTheRow()
        {
            clsSysUser objUser = User(AddUser());
            objUser.UserName = "Renamed"; objUser.UserPos = "Chief"; objUser.MobileNumber = "0988"; objUser.UserPwd = "pw";
            objUser.Status = false;
            Assert.True(objUser.Update(1, "new@example.com", "HAN"));
            objUser.UserPwd = "changed";
            // ChangePassword runs after Update, so the read-back must show the changed password
            // while keeping the other updated fields.
            Assert.True(objUser.ChangePassword());

            clsSysUser objRead = User(objUser.UserId);
            Assert.True(objRead.GetByKey("A"));
            Assert.Equal(new object[] { "Renamed", "Chief", "0988", "changed", false, true, "new@example.com", "HAN" },
                new object[] { objRead.UserName, objRead.UserPos, objRead.MobileNumber, objRead.UserPwd, objRead.Status,
                               objRead.IsOuterSAGS, objRead.Email, objRead.BaseStation });
        }

        [Fact]
        public void DeleteRemovesTheUserWithItsGroupsAndRights()
        {
            string strId = AddUser();
            Assert.True(new clsSysGroupUser { cnnCls = cnnCls, GroupId = "ADMIN", UserId = strId }.Add());
            // Both linked rows are added first so the test shows Delete also clears them, not only
            // the user row.
            Assert.True(new clsSysUserRight { cnnCls = cnnCls, UserId = strId, RightId = "SAM" }.Add());

            Assert.True(User(strId).Delete());
            Assert.False(User(strId).GetByKey("A"));
            Assert.False(new clsSysGroupUser { cnnCls = cnnCls, GroupId = "ADMIN", UserId = strId }.GetByKey());
            Assert.False(new clsSysUserRight { cnnCls = cnnCls, UserId = strId }.GetByKey());
        }

        [Fact]
        public void GetAllListsActiveUsersOnly()
        {
            string strActive = AddUser();
            clsSysUser objOff = User(AddUser());
            Assert.True(objOff.GetByKey("A"));
            objOff.Status = false;
            // Switching Status to false through Update is what should drop this user from GetAll.
            Assert.True(objOff.Update(0, "", "HO"));

            string[] arrIds = Column(User("").GetAll(), "UserId");
            Assert.Contains(strActive, arrIds);
            Assert.DoesNotContain(objOff.UserId, arrIds);
        }

        [Fact]
        public void HrmLookupFindsTheEmployeeAndAddLinksIt()
        {
            DataRow drEmployee = User("").GetHRMUser("Thi Binh").Tables["HRMUser"].Rows[0];
            // Relies on the database already holding an employee matched by Thi Binh, with UserId
            // 1002.
            Assert.Equal(1002, drEmployee["UserId"]);

            string strId = Key(10);
            clsSysUser objUser = User(strId);
            objUser.UserName = "Tran Thi Binh"; objUser.UserPwd = "pw"; objUser.Status = true;
            Assert.True(objUser.Add(0, "binh@example.com", "HO", 1002));
            // Passing 1002 as Add's last argument links the new user, so the employee row then
            // reports its id as SMISID.
            Assert.Equal(strId, User("").GetHRMUser("Tran Thi Binh").Tables[0].Rows[0]["SMISID"]);
        }

        [Fact]
        public void AddOfAnExistingUserIdFails()
        {
            clsSysUser objUser = User(AddUser());
            objUser.UserPwd = "pw";
            // A duplicate UserId makes Add return false instead of throwing.
            Assert.False(objUser.Add(0, "", "HO", 0));
        }
    }
}
