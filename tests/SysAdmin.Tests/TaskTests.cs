/*
 * Exercises the task and user-task data classes against the database through cnnCls. Each test
 * walks one record through add, duplicate add, read-back, update, listing and delete, asserting on
 * the bool each call returns.
 */
using RALNEZO;
using Xunit;

namespace SysAdmin.Tests
{
    public class TaskTests : DbTest
    {
        [Fact]
        public void TaskAddGetUpdateAndDelete()
        {
            clsSysTask objTask = new clsSysTask { cnnCls = cnnCls, TaskId = Key(10), TaskName = "Close day" };
            Assert.True(objTask.Add());
            // Adding the same TaskId twice must return false rather than throw.
            Assert.False(objTask.Add());
            clsSysTask objRead = new clsSysTask { cnnCls = cnnCls, TaskId = objTask.TaskId };
            Assert.True(objRead.GetByKey());
            Assert.Equal("Close day", objRead.TaskName);

            objTask.TaskName = "Close month";
            Assert.True(objTask.Update());
            Assert.True(objRead.GetByKey());
            Assert.Equal("Close month", objRead.TaskName);
            Assert.Contains(objTask.TaskId, Column(objTask.GetAll(), "TaskId"));

            Assert.True(objTask.Delete());
            // After Delete, GetByKey on the reader must report the row as gone.
            Assert.False(objRead.GetByKey());
        }

        [Fact]
        public void UserTaskAddGetMoveAndDelete()
        {
            string strUser1 = AddUser(), strUser2 = AddUser(), strTaskId = Key(10);
            clsSysUserTask objUserTask = new clsSysUserTask { cnnCls = cnnCls, UserId = strUser1, TaskId = strTaskId };
            Assert.True(objUserTask.Add());
            Assert.False(objUserTask.Add());
            // The reader sets only TaskId, so the test relies on GetByKey finding the row by task
            // alone and filling UserId.
            clsSysUserTask objRead = new clsSysUserTask { cnnCls = cnnCls, TaskId = strTaskId };
            Assert.True(objRead.GetByKey());
            Assert.Equal(strUser1, objRead.UserId);
            Assert.Contains(strTaskId, Column(objUserTask.GetAll(), "TaskId"));

            // Changing UserId and calling Update moves the same task to the second user.
            objUserTask.UserId = strUser2;
            Assert.True(objUserTask.Update());
            Assert.True(objRead.GetByKey());
            Assert.Equal(strUser2, objRead.UserId);

            Assert.True(objUserTask.Delete());
            Assert.False(objRead.GetByKey());
        }
    }
}
