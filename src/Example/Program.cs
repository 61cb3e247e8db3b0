/*
 * Runs one pass through the libraries against a database. A clock-based key names a new user,
 * group, right and task, which are then linked through membership, group-right and user-task
 * objects. The program prints each call's result, a user-right check and the read-backs, then
 * deletes the records with the user last and returns 0. Every library object works over the single
 * SqlConnection opened at the start and set on its cnnCls field. The connection string itself also
 * goes to clsGeneral.SQL_CONNECTION_STRING and clsLog.WriteLog.
 */
using System;
using System.Configuration;
using System.Data;
using System.Data.SqlClient;
using RALNEZO;
using SysAdmin;

namespace Example
{
    /// <summary>
    /// Adds a user, a group, a right and a task through the libraries, reads them back, and removes
    /// them again. The connection string is the first argument, else WELNONO of App.config.
    /// </summary>
    class Program
    {
        static int Main(string[] args)
        {
            string strCnn = args.Length > 0 ? args[0] : ConfigurationManager.ConnectionStrings["WELNONO"].ConnectionString;
            clsGeneral.SQL_CONNECTION_STRING = strCnn;
            SqlConnection cnnCls = new SqlConnection(strCnn);
            // This one open connection is handed to every library object through cnnCls and is
            // closed only at the end of Main.
            cnnCls.Open();
            // The key is EX plus the time of day, e.g. 14:05:09 gives EX140509, so two runs in the
            // same second, or at the same clock time on different days, use the same key.
            string strId = "EX" + DateTime.Now.ToString("HHmmss");

            clsSysUser objUser = new clsSysUser();
            objUser.cnnCls = cnnCls;
            objUser.UserId = strId;
            objUser.UserName = "Example user";
            objUser.UserPos = "Clerk";
            objUser.MobileNumber = "0900000000";
            objUser.UserPwd = "secret";
            objUser.Status = true;
            Console.WriteLine("Add user {0}: {1}", strId, objUser.Add(0, "ex@example.com", "HO", 0));

            clsSysGroup objGroup = new clsSysGroup();
            objGroup.cnnCls = cnnCls;
            objGroup.GroupId = strId;
            objGroup.GroupName = "Example group";
            objGroup.Status = true;
            Console.WriteLine("Add group {0}: {1}", strId, objGroup.Add("1900"));

            clsSysGroupUser objMember = new clsSysGroupUser();
            objMember.cnnCls = cnnCls;
            objMember.GroupId = strId;
            objMember.UserId = strId;
            Console.WriteLine("Add member: {0}", objMember.Add());

            clsSysRight objRight = new clsSysRight();
            objRight.cnnCls = cnnCls;
            objRight.RightId = strId;
            objRight.ParentRight = "SAM";
            objRight.RightDescription = "Example right";
            Console.WriteLine("Add right {0}: {1}", strId, objRight.Add(0, 1));

            clsSysGroupRight objGroupRight = new clsSysGroupRight();
            objGroupRight.cnnCls = cnnCls;
            objGroupRight.GroupId = strId;
            objGroupRight.RightId = strId;
            Console.WriteLine("Give the right to the group: {0}", objGroupRight.Add());

            clsSysUserRight objUserRight = new clsSysUserRight();
            objUserRight.cnnCls = cnnCls;
            objUserRight.UserId = strId;
            objUserRight.RightId = strId;
            // No right was given to the user directly; it holds this right only through the group
            // membership and the group right added above.
            Console.WriteLine("User has the right through the group: {0}", objUserRight.CheckUserRight());

            // Clearing UserName first makes the printout show what GetByKey puts back rather than
            // the name set when the user was added.
            objUser.UserName = string.Empty;
            objUser.GetByKey("A");
            Console.WriteLine("User read back: {0} / {1} / {2} / {3}", objUser.UserId, objUser.UserName, objUser.UserPos, objUser.BaseStation);

            clsvwGroupUser objView = new clsvwGroupUser();
            objView.cnnCls = cnnCls;
            objView.UserId = strId;
            // Only the first table of each returned DataSet is printed.
            PrintTable(objView.GetGroupOfUser().Tables[0]);

            clsSysTask objTask = new clsSysTask();
            objTask.cnnCls = cnnCls;
            objTask.TaskId = strId;
            objTask.TaskName = "Example task";
            Console.WriteLine("Add task: {0}", objTask.Add());
            clsSysUserTask objUserTask = new clsSysUserTask();
            objUserTask.cnnCls = cnnCls;
            objUserTask.UserId = strId;
            objUserTask.TaskId = strId;
            Console.WriteLine("Give the task to the user: {0}", objUserTask.Add());
            PrintTable(objUserTask.GetAll().Tables[0]);

            clsLog.WriteLog(strCnn, strId, "Example", "Program", "Main", "example run");

            objUserTask.Delete();
            objTask.Delete();
            objGroupRight.Delete();
            objRight.Delete();
            objGroup.Delete();
            Console.WriteLine("Delete user (and its links): {0}", objUser.Delete());
            Console.WriteLine("User still there: {0}", objUser.GetByKey("A"));
            cnnCls.Close();
            return 0;
        }

        /// <summary>
        /// Writes the table name and row count, then one line per row with the values joined by " |
        /// "; a row holding 7 and "Clerk" prints as "  7 | Clerk", and a DBNull prints as nothing.
        /// </summary>
        static void PrintTable(DataTable dtTable)
        {
            Console.WriteLine("{0}: {1} row(s)", dtTable.TableName, dtTable.Rows.Count);
            foreach (DataRow drRow in dtTable.Rows)
                Console.WriteLine("  " + string.Join(" | ", drRow.ItemArray));
        }
    }
}
