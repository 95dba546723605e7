' Builds one department and three employees in memory, then writes them to an Oracle database
' through two stored procedures in a single transaction. Main passes empty references to
' SetUpNewDept, which fills them through ByRef, then hands them to AddDeptAndEmps. The department
' goes through one ordinary parameterised call. The employees are split into one array per column
' and sent with array binding, so a single execute runs the employee procedure once per employee.
' An OracleException rolls back both inserts once the transaction has begun.
Imports Oracle.DataAccess.Client

Class Employee
  Public EmpNo As Decimal
  Public ename As String
  Public job As String
  Public ManagerNo As Decimal
  Public hiredate As DateTime
  Public Salary As Decimal
  Public comm As Decimal
  Public deptno As Decimal
End Class

Class Dept
  Public deptno As Decimal
  Public dname As String
  Public Location As String
End Class

Class DeptEmpLoader
  <STAThread()> _
  Public Shared Sub Main(ByVal args() As String)
    Dim d As Dept
    Dim e() As Employee
    ' Both variables start as Nothing and are only created inside SetUpNewDept through ByRef.
    SetUpNewDept(d, e)
    AddDeptAndEmps(d, e)
  End Sub

  '------------------------------------------------------------------
  Public Shared Sub SetUpNewDept(ByRef d As Dept, _
                                 ByRef e() As Employee)

    d = New Dept()
    d.deptno = 80
    d.dname = "Research"
    d.Location = "Portland"

    ReDim e(2) 'indices are 0 to 2

    For i As Integer = 0 To e.Length - 1
      e(i) = New Employee()
      ' Every employee takes the department's number, 80, so all three belong to the department
      ' inserted with them.
      e(i).deptno = d.deptno
      e(i).comm = 0
    Next

    e(0).EmpNo = 8001
    e(0).ename = "NEWMAN"
    e(0).hiredate = DateTime.Now
    e(0).job = "MANAGER"
    e(0).Salary = 4000
    e(0).ManagerNo = 7839

    e(1).EmpNo = 8002
    e(1).ename = "HOWARD"
    e(1).hiredate = DateTime.Now
    e(1).job = "PRGRAMMER"
    e(1).Salary = 3600
    ' HOWARD and FINE both report to NEWMAN (8001), the employee built just above.
    e(1).ManagerNo = 8001

    e(2).EmpNo = 8003
    e(2).ename = "FINE"
    e(2).hiredate = DateTime.Now
    e(2).job = "SCIENTIST"
    e(2).Salary = 3800
    e(2).ManagerNo = 8001

  End Sub

  '------------------------------------------------------------------
  Public Shared Sub AddDeptAndEmps(ByRef d As Dept, ByRef e() As Employee)

    Dim cnString As String = _
        "data source=dbhost.example;user id=scott;password=<password>"
    Dim cn As Object = New OracleConnection(cnString)

    Dim cmddept As Object = New OracleCommand("payrollmaint.adddept", cn)
    cmddept.CommandType = CommandType.StoredProcedure
    Dim cmdemp As Object = New OracleCommand("payrollmaint.addemp", cn)
    cmdemp.CommandType = CommandType.StoredProcedure

    'Create parms for each column being inserted
    cmddept.Parameters.Add("DEPTNO", OracleDbType.Decimal)
    cmddept.Parameters.Add("DNAME", OracleDbType.Varchar2)
    cmddept.Parameters.Add("LOC", OracleDbType.Varchar2)

    'set values for the single parm
    cmddept.Parameters(0).Value = d.deptno
    cmddept.Parameters(1).Value = d.dname
    cmddept.Parameters(2).Value = d.Location

    cmdemp.Parameters.Add("EMPNO", OracleDbType.Decimal)
    cmdemp.Parameters.Add("ENAME", OracleDbType.Varchar2)
    cmdemp.Parameters.Add("JOB", OracleDbType.Varchar2)
    cmdemp.Parameters.Add("MGR", OracleDbType.Decimal)
    cmdemp.Parameters.Add("HIREDATE", OracleDbType.Date)
    cmdemp.Parameters.Add("SAL", OracleDbType.Decimal)
    cmdemp.Parameters.Add("COMM", OracleDbType.Decimal)
    cmdemp.Parameters.Add("DEPTNO", OracleDbType.Decimal)

    'Create array of scalars to hold values being inserted
    Dim empno(e.Length) As Decimal
    ' Like empno, each column array has upper bound e.Length, so it holds one more slot than there
    ' are employees (0 to 3 for three). ArrayBindCount below binds only the first e.Length slots.
    Dim ename(e.Length) As String
    Dim job(e.Length) As String
    Dim mgr(e.Length) As Decimal
    Dim hiredate(e.Length) As DateTime
    Dim sal(e.Length) As Decimal
    Dim comm(e.Length) As Decimal
    Dim deptno(e.Length) As Decimal

    'load scalar arrays with values for multiple parms
    For i As Integer = 0 To e.Length - 1
      empno(i) = e(i).EmpNo
      ename(i) = e(i).ename
      job(i) = e(i).job
      mgr(i) = e(i).ManagerNo
      hiredate(i) = e(i).hiredate
      sal(i) = e(i).Salary
      comm(i) = e(i).comm
      deptno(i) = e(i).deptno
    Next

    'set the number of array elemnets to be used
    cmdemp.ArrayBindCount = e.Length
    ' Each array goes to the parameter at the same position it was added in, so the order here
    ' must match the Add calls above.
    cmdemp.Parameters(0).Value = empno
    cmdemp.Parameters(1).Value = ename
    cmdemp.Parameters(2).Value = job
    cmdemp.Parameters(3).Value = mgr
    cmdemp.Parameters(4).Value = hiredate
    cmdemp.Parameters(5).Value = sal
    cmdemp.Parameters(6).Value = comm
    cmdemp.Parameters(7).Value = deptno

    'begin transaction, do insert, rollback on error
    Dim trans As OracleTransaction = Nothing
    Try
      Dim rows As Integer = 0
      cn.Open()
      trans = cn.BeginTransaction()
      ' The department is inserted first, so employees carrying its number follow it. Both
      ' commands run on the same connection inside this transaction.
      rows = cmddept.ExecuteNonQuery()
      Console.WriteLine("{0} dept added", rows)
      rows = 0
      ' With ArrayBindCount 3, this one call runs addemp three times, once per array index.
      rows = cmdemp.ExecuteNonQuery()
      Console.WriteLine("{0} emps added", rows)
      trans.Commit()
    Catch ex As OracleException
      Console.WriteLine(ex.Errors.Count)
      Console.WriteLine("Error {0} occured", ex.Message)
      ' Only the first error in the collection is printed in detail.
      Dim er As OracleError = ex.Errors(0)
      Console.WriteLine("Message = {0}", er.Message)
      ' trans is still Nothing if Open or BeginTransaction threw, so in that case there is nothing
      ' to roll back.
      If Not trans Is Nothing Then trans.Rollback()
    Finally
      ' The Finally block runs after both success and failure, so the commands and the connection
      ' are always released.
      cmddept.Dispose()
      cmdemp.Dispose()
      cn.Close()
      cn.Dispose()
    End Try

  End Sub

End Class
