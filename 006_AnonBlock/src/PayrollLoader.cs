/*
 * Builds one new department and three employees in memory, then inserts them all in one database
 * round trip. Main fills a Dept and an Emp array through SetUpNewDept, then AddDeptAndEmps appends
 * to the shared static string ablock to form one anonymous PL/SQL block: one payrollmaint.adddept
 * call, then one payrollmaint.addemp call per employee, with every value bound as a numbered
 * parameter. The block runs in a transaction that is committed on success and rolled back on an
 * Oracle error.
 */
namespace AnonBlock;
using Oracle.DataAccess.Client;
using System;
using System.Data;

/// <summary>
/// Fields follow the order of the eight addemp arguments bound below.
/// </summary>
class Emp
{
    public decimal empno;
    public string ename;
    public string job;
    public decimal mgr;
    public DateTime hiredate;
    public decimal sal;
    public decimal comm;
    public decimal deptno;
}

class Dept
{
    public decimal deptno;
    public string dname;
    public string loc;
}

class PayrollLoader
{
    /// <summary>
    /// Opening of the anonymous block; AddDeptAndEmps appends to it and never resets it, so each
    /// call extends the text left by earlier calls.
    /// </summary>
    static string ablock = " BEGIN ";
    static void Main(string[] args)
    {
        Dept d = null;
        Emp[] e = null;

        // SetUpNewDept must run first: it allocates d and e, which AddDeptAndEmps dereferences.
        SetUpNewDept(ref d, ref e);
        AddDeptAndEmps(ref d, ref e);
    }

    static void SetUpNewDept(ref Dept d, ref Emp[] e)
    {
        d = new Dept();
        d.deptno = 80;
        d.dname = "Research";
        d.loc = "Portland";

        e = new Emp[3];
        for (int i = 0; i < e.Length; i++)
        {
            e[i] = new Emp();
            // Every employee copies the department number (80), so the addemp calls refer to the
            // department that adddept creates earlier in the same block.
            e[i].deptno = d.deptno;
            e[i].comm = 0;
        }
        e[0].empno = 8001;
        e[0].ename = "NEWMAN";
        e[0].hiredate = DateTime.Now;
        e[0].job = "MANAGER";
        e[0].sal = 4000;
        e[0].mgr = 7839;

        e[1].empno = 8002;
        e[1].ename = "HOWARD";
        e[1].hiredate = DateTime.Now;
        e[1].job = "PRGRAMMER";
        e[1].sal = 3600;
        // Employees 8002 and 8003 report to 8001, whose addemp call comes first in the block.
        e[1].mgr = 8001;

        e[2].empno = 8003;
        e[2].ename = "FINE";
        e[2].hiredate = DateTime.Now;
        e[2].job = "SCIENTIST";
        e[2].sal = 3800;
        e[2].mgr = 8001;
    }

    //Add a department and a related employees through
    //a call to the payrollmaint stored procedure package.
    static void AddDeptAndEmps(ref Dept d, ref Emp[] e)
    {
        OracleConnection conn = new OracleConnection("data source=payrolldb.example;user id=<user>;password=<password>");

        OracleCommand cmd = new OracleCommand();
        cmd.CommandType = CommandType.Text;

        // The department call is appended before any employee call.
        ablock += "payrollmaint.adddept(:1, :2, :3); ";
        cmd.Parameters.Add("1", OracleDbType.Decimal); //deptno
        cmd.Parameters.Add("2", OracleDbType.Varchar2); //dname
        cmd.Parameters.Add("3", OracleDbType.Varchar2); //loc

        cmd.Parameters[0].Value = d.deptno;
        cmd.Parameters[1].Value = d.dname;
        cmd.Parameters[2].Value = d.loc;
        for (int i = 0; i < e.Length; i++)
        {
            // Placeholders are numbered from the current parameter count. The first employee sees
            // a count of 3 and gets :4 to :11, the second gets :12 to :19 and the third gets :20
            // to :27, for 27 parameters in all.
            ablock += "payrollmaint.addemp(:" + (cmd.Parameters.Count + 1) + ", :" +
                                        (cmd.Parameters.Count + 2) + ", :" +
                                        (cmd.Parameters.Count + 3) + ", :" +
                                        (cmd.Parameters.Count + 4) + ", :" +
                                        (cmd.Parameters.Count + 5) + ", :" +
                                        (cmd.Parameters.Count + 6) + ", :" +
                                        (cmd.Parameters.Count + 7) + ", :" +
                                        (cmd.Parameters.Count + 8) +"); ";
            // Each name is taken from the count after the previous Add, so the names run in step
            // with the placeholders just appended.
            cmd.Parameters.Add(""+ (cmd.Parameters.Count+1), OracleDbType.Decimal);//empno
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Varchar2);//ename
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Varchar2);//job
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Decimal);//mgr
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Date);//hiredate
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Decimal);//sal
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Decimal);//comm
            cmd.Parameters.Add("" + (cmd.Parameters.Count + 1), OracleDbType.Decimal);//deptno

            // Offsets from the end address the eight parameters just added: Count - 8 is empno and
            // Count - 1 is deptno.
            cmd.Parameters[cmd.Parameters.Count - 8].Value = e[i].empno;
            cmd.Parameters[cmd.Parameters.Count - 7].Value = e[i].ename;
            cmd.Parameters[cmd.Parameters.Count - 6].Value = e[i].job;
            cmd.Parameters[cmd.Parameters.Count - 5].Value = e[i].mgr;
            cmd.Parameters[cmd.Parameters.Count - 4].Value = e[i].hiredate;
            cmd.Parameters[cmd.Parameters.Count - 3].Value = e[i].sal;
            cmd.Parameters[cmd.Parameters.Count - 2].Value = e[i].comm;
            cmd.Parameters[cmd.Parameters.Count - 1].Value = e[i].deptno;
        }
        for (int i = 0; i < cmd.Parameters.Count; i++)
            System.Console.WriteLine("Param {0} value {1}", i, cmd.Parameters[i].Value);

        // Declared outside the try so the catch can tell whether a transaction was started.
        OracleTransaction t = null;
        ablock += " END;";
        cmd.CommandText = ablock;
        cmd.Connection = conn;
        try
        {
            int result = 0;

            conn.Open();
            // If Open throws, t stays null and the catch skips Rollback.
            t = conn.BeginTransaction();
            result = cmd.ExecuteNonQuery();
            System.Console.WriteLine("{0} rows added", result);
            t.Commit();
        }
        catch (OracleException exc)
        {
            System.Console.WriteLine("Error {0} occured", exc.Message);
            if (t != null)
                t.Rollback();
        }
        finally
        {
            // Runs after success, after an Oracle error, and before any other exception
            // propagates.
            cmd.Dispose();
            conn.Close();
            conn.Dispose();
        }
    }
}
