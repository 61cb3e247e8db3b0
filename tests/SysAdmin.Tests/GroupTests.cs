/*
 * Covers groups, group membership, the group-user view and the task-assign list. AddGroup and the
 * inherited AddUser create fresh rows with random keys. Member builds a clsSysGroupUser and is
 * given an empty GroupId or UserId where a call works from the other field alone, such as listing
 * the users of a group.
 */
using Xunit;

namespace SysAdmin.Tests
{
    public class GroupTests : DbTest
    {
        /// <summary>
        /// Creates a group named "Test group" with Status true, passing "1900" to Add, which must
        /// return true.
        /// </summary>
        string AddGroup()
        {
            clsSysGroup objGroup = new clsSysGroup { cnnCls = cnnCls, GroupId = Key(10), GroupName = "Test group", Status = true };
            Assert.True(objGroup.Add("1900"));
            return objGroup.GroupId;
        }

        clsSysGroupUser Member(string strGroupId, string strUserId)
        {
            return new clsSysGroupUser { cnnCls = cnnCls, GroupId = strGroupId, UserId = strUserId };
        }

        [Fact]
        public void GroupAddGetUpdateAndDelete()
        {
            clsSysGroup objGroup = new clsSysGroup { cnnCls = cnnCls, GroupId = AddGroup() };
            Assert.True(objGroup.GetByKey());
            Assert.Equal("Test group", objGroup.GroupName);
            Assert.True(objGroup.Status);
            Assert.Contains(objGroup.GroupId, Column(objGroup.GetAll(), "GroupId"));

            objGroup.GroupName = "Renamed";
            objGroup.Status = false;
            // Update also takes an argument, here "1800"; a fresh reader then shows that the new
            // name and the false Status were stored.
            Assert.True(objGroup.Update("1800"));
            clsSysGroup objRead = new clsSysGroup { cnnCls = cnnCls, GroupId = objGroup.GroupId };
            Assert.True(objRead.GetByKey());
            Assert.Equal("Renamed", objRead.GroupName);
            Assert.False(objRead.Status);

            Assert.True(objGroup.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void MembersAddListMoveAndDelete()
        {
            string strGroupId = AddGroup(), strUser1 = AddUser(), strUser2 = AddUser();
            Assert.True(Member(strGroupId, strUser1).Add());
            Assert.True(Member(strGroupId, strUser2).Add());
            Assert.True(Member(strGroupId, strUser1).GetByKey());
            // GetUserOfGroup needs only GroupId and returns both members in its UserOfGroup table.
            Assert.Equal(2, Member(strGroupId, "").GetUserOfGroup().Tables["UserOfGroup"].Rows.Count);
            Assert.Contains(strGroupId, Column(Member("", strUser1).GetGroupOfUser(0), "GroupId"));
            Assert.Contains(strGroupId, Column(Member("", "").GetAll(), "GroupId"));

            Assert.True(Member(strGroupId, strUser1).Delete());
            // After this delete only user2's row remains in the group; the Update below turns that
            // row into user1, so the list then holds exactly user1.
            Assert.False(Member(strGroupId, strUser1).GetByKey());
            // Update moves every membership of the group to the user given.
            Assert.True(Member(strGroupId, strUser1).Update());
            Assert.Equal(new[] { strUser1 }, Column(Member(strGroupId, "").GetUserOfGroup(), "UserId"));

            Assert.True(Member(strGroupId, "").DeleteAllUserOfGroup());
            Assert.Empty(Column(Member(strGroupId, "").GetUserOfGroup(), "UserId"));
            // An ADMIN membership for user2 is added so that DeleteAllGroupOfUser, given only the
            // user, has a row to remove.
            Assert.True(Member("ADMIN", strUser2).Add());
            Assert.True(Member("", strUser2).DeleteAllGroupOfUser());
            Assert.False(Member("ADMIN", strUser2).GetByKey());
        }

        [Fact]
        public void AddingAMemberTwiceFails()
        {
            string strGroupId = AddGroup(), strUserId = AddUser();
            Assert.True(Member(strGroupId, strUserId).Add());
            // A second identical membership is expected to give false rather than throw.
            Assert.False(Member(strGroupId, strUserId).Add());
        }

        [Fact]
        public void ViewJoinsGroupAndUserNames()
        {
            string strGroupId = AddGroup(), strUserId = AddUser();
            Assert.True(Member(strGroupId, strUserId).Add());
            clsvwGroupUser objView = new clsvwGroupUser { cnnCls = cnnCls, GroupId = strGroupId, UserId = strUserId };

            // The first GroupOfUser row carries the group and user names next to their ids: "Test
            // group" from AddGroup and "Test user" from AddUser.
            System.Data.DataRow drRow = objView.GetGroupOfUser().Tables["GroupOfUser"].Rows[0];
            Assert.Equal(new object[] { strGroupId, "Test group", strUserId, "Test user" },
                new[] { drRow["GroupId"], drRow["GroupName"], drRow["UserId"], drRow["UserName"] });
            Assert.Equal(new[] { strUserId }, Column(objView.GetUserOfGroup(0), "UserId"));
            Assert.Contains(strUserId, Column(objView.GetAll(), "UserId"));
        }

        [Fact]
        public void TaskAssignAllowKeepsTheListedUsers()
        {
            string strUser1 = AddUser(), strUser2 = AddUser();
            clsvwGroupUser objView = new clsvwGroupUser { cnnCls = cnnCls, GroupId = AddGroup() };
            // The users are passed as one comma-separated string; the second call with only user2
            // replaces the list, leaving one row.
            objView.AddTaskAssignAllow(strUser1 + "," + strUser2);
            Assert.Equal(2, objView.GetTaskAssignAllow().Tables[0].Rows.Count);
            objView.AddTaskAssignAllow(strUser2);
            Assert.Equal(new[] { strUser2 }, Column(objView.GetTaskAssignAllow(), "UserId"));
        }
    }
}
