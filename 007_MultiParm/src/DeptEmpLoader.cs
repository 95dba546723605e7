/*
 * Builds one department with three employees in memory and inserts them through two Oracle stored
 * procedures inside a single transaction. Main has SetUpNewDept fill both ref arguments, then
 * hands them to AddDeptAndEmps. That method sends the department in one call and all employees in
 * one array-bound call, copying each employee field into a parallel array per parameter. An
 * OracleException in either call rolls back both inserts.
 */
using System;
using System.Data;
using Oracle.DataAccess.Client ;

namespace MultiParm
{
	class DeptEmpLoader
	{
		[STAThread]
		static void Main(string[] args)
		{
			Dept d = null;
			Emp[] e = null;
			SetUpNewDept(ref  d, ref  e);
			AddDeptAndEmps(ref  d, ref  e);
		}
		/// <summary>
		/// Every employee first gets the department's deptno and zero commission; the remaining
		/// fields are set by fixed index 0 to 2, so the array must hold at least three entries.
		/// </summary>
		private static void SetUpNewDept(ref Dept d, ref Emp[] e)
		{
			d = new Dept();
			d.deptno = 80;
			d.dname = "Research";
			d.loc = "Portland";
			e = new Emp[3];
			for(int i = 0; i < e.Length; i++)
			{
				e[i] = new Emp();
				e[i].deptno = d.deptno;
				e[i].comm = 0;
			}
			e[0].empno = 8001;
			e[0].ename = "NEWMAN";
			e[0].hiredate = System.DateTime.Now;
			e[0].job = "MANAGER";
			e[0].sal = 4000;
			e[0].mgr = 7839;
			e[1].empno = 8002;
			e[1].ename = "HOWARD";
			e[1].hiredate = System.DateTime.Now;
			e[1].job = "PRGRAMMER";
			e[1].sal = 3600;
			// Employees 8002 and 8003 name 8001, the first employee of this same batch, as
			// manager.
			e[1].mgr = 8001;
			e[2].empno = 8003;
			e[2].ename = "FINE";
			e[2].hiredate = System.DateTime.Now;
			e[2].job = "SCIENTIST";
			e[2].sal = 3800;
			e[2].mgr = 8001;
		}
		private static void AddDeptAndEmps(ref Dept d, ref Emp[] e)
		{
			OracleConnection cn = new OracleConnection(
      "data source=dbhost.example;user id=<user>;password=<password>");
			OracleCommand cmda = new 
			OracleCommand("payrollmaint.adddept", cn);
			cmda.CommandType = CommandType.StoredProcedure;
			OracleCommand cmde = new 
          	OracleCommand("payrollmaint.addemp", cn);
			cmde.CommandType = CommandType.StoredProcedure;
			// Parameters are bound by position here, so the Add order must match both the
			// procedure's parameter order and the indexes used to assign each Value.
			cmda.Parameters.Add("DEPTNO", OracleDbType.Decimal);
			cmda.Parameters.Add("DNAME", OracleDbType.Varchar2);
			cmda.Parameters.Add("LOC", OracleDbType.Varchar2);
			cmda.Parameters[0].Value = d.deptno;
			cmda.Parameters[1].Value = d.dname;
			cmda.Parameters[2].Value = d.loc;
			cmde.Parameters.Add("EMPNO", OracleDbType.Decimal);
			cmde.Parameters.Add("ENAME", OracleDbType.Varchar2);
			cmde.Parameters.Add("JOB", OracleDbType.Varchar2);
			cmde.Parameters.Add("MGR", OracleDbType.Decimal);
			cmde.Parameters.Add("HIREDATE", OracleDbType.Date);
			cmde.Parameters.Add("SAL", OracleDbType.Decimal);
			cmde.Parameters.Add("COMM", OracleDbType.Decimal);
			cmde.Parameters.Add("DEPTNO", OracleDbType.Decimal);
			decimal[] empnoArray = new decimal[e.Length];
			string[] enameArray = new string[e.Length];
			string[] jobArray = new string[e.Length];
			decimal[] mgrArray = new decimal[e.Length];
			DateTime[] hiredateArray = new DateTime[e.Length];
			decimal[] salArray = new decimal[e.Length];
			decimal[] commArray = new decimal[e.Length];
			decimal[] edeptnoArray = new decimal[e.Length];
			for(int i = 0; i < e.Length; i ++)
			{
				empnoArray[i] = e[i].empno;
				enameArray[i] = e[i].ename;
				jobArray[i] = e[i].job;
				mgrArray[i] = e[i].mgr;
				hiredateArray[i] = e[i].hiredate;
				salArray[i] = e[i].sal;
				commArray[i] = e[i].comm;
				edeptnoArray[i] = e[i].deptno;
			}
			// With ArrayBindCount set to 3, the single ExecuteNonQuery below runs addemp once per
			// array element, taking element i from every array.
			cmde.ArrayBindCount = e.Length;
			cmde.Parameters[0].Value = empnoArray;
			cmde.Parameters[1].Value = enameArray;
			cmde.Parameters[2].Value = jobArray;
			cmde.Parameters[3].Value = mgrArray;
			cmde.Parameters[4].Value = hiredateArray;
			cmde.Parameters[5].Value = salArray;
			cmde.Parameters[6].Value = commArray;
			cmde.Parameters[7].Value = edeptnoArray;
			OracleTransaction txn = null;
			try
			{
				int result = 0;
				cn.Open();
				// Both commands use cn, so they run inside this transaction until Commit.
				txn = cn.BeginTransaction();
				result = cmda.ExecuteNonQuery();
				Console.WriteLine("{0} dept added", result);
				result = 0;
				result = cmde.ExecuteNonQuery();
				Console.WriteLine("{0} emps added", result);
				txn.Commit();
			}
			catch(OracleException ex)
			{
				Console.WriteLine("Error {0} occured", 
				ex.Message);
				// txn is still null when Open or BeginTransaction failed, leaving nothing to roll
				// back.
				if (txn != null)
					txn.Rollback();
			} 
			finally
			{
				cmda.Dispose();
				cmde.Dispose();
				cn.Close();
				cn.Dispose();
			}
		}
	}
	/// <summary>
	/// Plain field holder whose values are copied into the addemp parameter arrays.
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
}
