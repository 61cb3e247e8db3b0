/*
 * Covers rights, user rights and group rights. AddRight creates a right under parent "SAM" with
 * the given V14 flag. UserRight builds a clsSysUserRight and is given an empty UserId or RightId
 * where a lookup or delete works from the other field alone. The last test links a group, a member
 * and a group right to show that CheckUserRight follows group membership.
 */
using Xunit;

namespace SysAdmin.Tests
{
    public class RightTests : DbTest
    {
        string AddRight(int intV14)
        {
            clsSysRight objRight = new clsSysRight { cnnCls = cnnCls, RightId = Key(12), ParentRight = "SAM", RightDescription = "Test right", IsDefault = true };
            // Add takes the V14 flag and a second argument, 1, and must return true.
            Assert.True(objRight.Add(intV14, 1));
            return objRight.RightId;
        }

        clsSysUserRight UserRight(string strUserId, string strRightId)
        {
            return new clsSysUserRight { cnnCls = cnnCls, UserId = strUserId, RightId = strRightId };
        }

        [Fact]
        public void RightAddGetUpdateAndDelete()
        {
            clsSysRight objRight = new clsSysRight { cnnCls = cnnCls, RightId = AddRight(0) };
            Assert.True(objRight.GetByKey());
            Assert.Equal(new object[] { "SAM", "Test right", true }, new object[] { objRight.ParentRight, objRight.RightDescription, objRight.IsDefault });
            Assert.Contains(objRight.RightId, Column(objRight.GetAll(0), "RightId"));
            // A right added with V14 0 shows in GetAll(0) but not in GetAll(1) until UpdateV14 is
            // called below.
            Assert.DoesNotContain(objRight.RightId, Column(objRight.GetAll(1), "RightId"));

            objRight.RightDescription = "Changed";
            objRight.IsDefault = false;
            Assert.True(objRight.Update(0));
            // UpdateV14 marks the right as V14, so the GetAll(1) check further down finds it.
            Assert.True(objRight.UpdateV14());
            clsSysRight objRead = new clsSysRight { cnnCls = cnnCls, RightId = objRight.RightId };
            Assert.True(objRead.GetByKey());
            Assert.Equal(new object[] { "Changed", false }, new object[] { objRead.RightDescription, objRead.IsDefault });
            Assert.Contains(objRight.RightId, Column(objRight.GetAll(1), "RightId"));

            Assert.True(objRight.Delete());
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void UpdateWithV14ZeroKeepsTheStoredV14()
        {
            clsSysRight objRight = new clsSysRight { cnnCls = cnnCls, RightId = AddRight(1) };
            Assert.True(objRight.GetByKey());
            // Update(0) on a right stored with V14 1 leaves it in GetAll(1), so passing 0 does not
            // clear the stored flag.
            Assert.True(objRight.Update(0));
            Assert.Contains(objRight.RightId, Column(objRight.GetAll(1), "RightId"));
        }

        [Fact]
        public void UserRightAddCheckMoveAndDelete()
        {
            string strUserId = AddUser(), strRight1 = AddRight(0), strRight2 = AddRight(0);
            Assert.True(UserRight(strUserId, strRight1).Add());
            clsSysUserRight objRead = UserRight(strUserId, "");
            // With RightId empty, GetByKey finds the user's row and fills RightId with strRight1.
            Assert.True(objRead.GetByKey());
            Assert.Equal(strRight1, objRead.RightId);
            Assert.True(UserRight(strUserId, strRight1).CheckRight());
            Assert.False(UserRight(strUserId, strRight2).CheckRight());
            // CheckRight and CheckUserRight both report true for the granted right, while
            // CheckRight is false for strRight2, which was never granted.
            Assert.True(UserRight(strUserId, strRight1).CheckUserRight());
            Assert.Equal(new[] { strUserId }, Column(UserRight("", strRight1).GetUsersHaveRight(), "UserId"));
            Assert.Contains(strUserId, Column(objRead.GetAll(), "UserId"));

            // Update replaces the user's right: afterwards strRight1 is gone and strRight2 is
            // held.
            Assert.True(UserRight(strUserId, strRight2).Update());
            Assert.False(UserRight(strUserId, strRight1).CheckUserRight());
            Assert.True(UserRight(strUserId, strRight2).CheckUserRight());

            // Delete with an empty RightId removes the user's rights, strRight2 included.
            Assert.True(UserRight(strUserId, "").Delete());
            Assert.False(UserRight(strUserId, strRight2).CheckRight());
            Assert.False(UserRight(strUserId, strRight2).CheckUserRight());
        }

        [Fact]
        public void GroupRightIsGivenToMembersOnly()
        {
            string strMember = AddUser(), strOther = AddUser(), strRightId = AddRight(0), strGroupId = Key(10);
            Assert.True(new clsSysGroup { cnnCls = cnnCls, GroupId = strGroupId, GroupName = "G", Status = true }.Add(""));
            Assert.True(new clsSysGroupUser { cnnCls = cnnCls, GroupId = strGroupId, UserId = strMember }.Add());
            clsSysGroupRight objGroupRight = new clsSysGroupRight { cnnCls = cnnCls, GroupId = strGroupId, RightId = strRightId };
            Assert.True(objGroupRight.Add());

            // The member gets the right through the group and the other user does not; holding a
            // child right does not grant its parent "SAM".
            Assert.True(UserRight(strMember, strRightId).CheckUserRight());
            Assert.False(UserRight(strOther, strRightId).CheckUserRight());
            Assert.False(UserRight(strMember, "SAM").CheckUserRight());
            Assert.Equal(new[] { strGroupId }, Column(objGroupRight.GetGroupsHaveRight(), "GroupId"));
            Assert.Contains(strGroupId, Column(objGroupRight.GetAll(), "GroupId"));
            clsSysGroupRight objRead = new clsSysGroupRight { cnnCls = cnnCls, GroupId = strGroupId };
            Assert.True(objRead.GetByKey());
            Assert.Equal(strRightId, objRead.RightId);

            string strRight2 = AddRight(0);
            objGroupRight.RightId = strRight2;
            // Update moves the group to strRight2, and the member holds it at once through
            // CheckUserRight; Delete takes it away again.
            Assert.True(objGroupRight.Update());
            Assert.True(UserRight(strMember, strRight2).CheckUserRight());
            Assert.True(objGroupRight.Delete());
            Assert.False(UserRight(strMember, strRight2).CheckUserRight());
        }
    }
}
