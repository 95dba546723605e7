' Builds one department and three employees in memory, then inserts them through a single
' anonymous PL/SQL block. The block calls payrollmaint.adddept once and payrollmaint.addemp once
' per employee. Main fills the objects through SetUpNewDept and passes them to AddDeptAndEmps.
' AddDeptAndEmps grows the shared ablock text and the command's bind parameters in step. The block
' runs in one transaction, which is committed on success and rolled back on an OracleException.
Imports Oracle.DataAccess.Client
Imports Oracle.DataAccess.Types

'============================================================
' PayrollLoader: contains Main()
'============================================================
Class PayrollLoader

  ''' <summary>
  ''' Shared text that AddDeptAndEmps extends; it opens with BEGIN and gets END; after every call is
  ''' appended.
  ''' </summary>
  Private Shared ablock As String = " BEGIN "

  <STAThread> _
  Shared Sub Main(ByVal args() As String)
    Dim dpt As Dept = Nothing
    Dim emp() As Employee = Nothing

    ' Both arguments are ByRef, so SetUpNewDept can replace the Nothing values with new objects.
    SetUpNewDept(dpt, emp)
    AddDeptAndEmps(dpt, emp)
  End Sub

  Public Shared Sub SetUpNewDept(ByRef d As Dept, ByRef e() As Employee)
    Dim i As Int32

    d = New Dept
    d.deptno = 80
    d.dname = "Research"
    d.Location = "Portland"

    ' An upper bound of 2 gives three elements, indices 0 to 2.
    ReDim e(2)

    For i = 0 To e.Length - 1
      e(i) = New Employee
      ' Each employee takes the department number, so its row belongs to the department added in
      ' the same block.
      e(i).deptno = d.deptno
      e(i).comm = 0
    Next i

    ' set up the emp array - supply data for 3 employees

    e(0).EmployeeNumber = 8001
    e(0).ename = "NEWMAN"
    e(0).hiredate = Date.Now
    e(0).job = "MANAGER"
    e(0).Salary = 4000
    e(0).ManagerNumber = 7839

    e(1).EmployeeNumber = 8002
    e(1).ename = "HOWARD"
    e(1).hiredate = Date.Now
    e(1).job = "PRGRAMMER"
    e(1).Salary = 3600
    e(1).ManagerNumber = 8001

    e(2).EmployeeNumber = 8003
    e(2).ename = "FINE"
    e(2).hiredate = Date.Now
    e(2).job = "SCIENTIST"
    e(2).Salary = 3800
    e(2).ManagerNumber = 8001

  End Sub

  Public Shared Sub AddDeptAndEmps(ByRef d As Dept, ByRef e() As Employee)
    Dim cn As _
       New OracleConnection("data source=<data source>;user id=scott;password=<password>")
    Dim cmd As New OracleCommand
    Dim txn As OracleTransaction = Nothing
    Dim RowsAdded As Int32
    Dim OraErr As OracleException
    Dim idx As Int32

    cmd.CommandType = CommandType.Text
    ablock = ablock & "payrollmaint.adddept(:1, :2, :3); "

    ' add the parameters for the adddept call

    cmd.Parameters.Add("1", OracleDbType.Decimal)
    cmd.Parameters.Add("2", OracleDbType.Varchar2)
    cmd.Parameters.Add("3", OracleDbType.Varchar2)

    cmd.Parameters(0).Value = d.deptno
    cmd.Parameters(1).Value = d.dname
    cmd.Parameters(2).Value = d.Location

    For idx = 0 To e.Length - 1
      ' Placeholders continue from the current count: for idx 0 the count is 3, giving :4 to :11,
      ' and for idx 1 it is 11, giving :12 to :19.
      ablock = ablock & _
        String.Format("payrollmaint.addemp(:{0}, :{1}, :{2}, :{3}, " & _
                      ":{4}, :{5}, :{6}, :{7}); ", _
                      cmd.Parameters.Count + 1, cmd.Parameters.Count + 2, _
                      cmd.Parameters.Count + 3, cmd.Parameters.Count + 4, _
                      cmd.Parameters.Count + 5, cmd.Parameters.Count + 6, _
                      cmd.Parameters.Count + 7, cmd.Parameters.Count + 8)

      ' Each name is its 1-based position, read before the Add, so it matches the placeholder just
      ' written.
      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Decimal)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Varchar2)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Varchar2)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Decimal)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Date)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Decimal)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Decimal)

      cmd.Parameters.Add(String.Format("{0}", _
          cmd.Parameters.Count + 1), OracleDbType.Decimal)

      ' After eight adds, Count - 8 is this employee's first parameter: for idx 0, Count is 11, so
      ' index 3 holds :4. The value order must follow the addemp placeholder order.
      cmd.Parameters(cmd.Parameters.Count - 8).Value = e(idx).EmployeeNumber
      cmd.Parameters(cmd.Parameters.Count - 7).Value = e(idx).ename
      cmd.Parameters(cmd.Parameters.Count - 6).Value = e(idx).job
      cmd.Parameters(cmd.Parameters.Count - 5).Value = e(idx).ManagerNumber
      cmd.Parameters(cmd.Parameters.Count - 4).Value = e(idx).hiredate
      cmd.Parameters(cmd.Parameters.Count - 3).Value = e(idx).Salary
      cmd.Parameters(cmd.Parameters.Count - 2).Value = e(idx).comm
      cmd.Parameters(cmd.Parameters.Count - 1).Value = e(idx).deptno

    Next idx

    For idx = 0 To cmd.Parameters.Count - 1
      Console.WriteLine("Param {0} value {1}", idx, cmd.Parameters(idx).Value)
    Next idx

    ablock = ablock & " END;"

    cmd.CommandText = ablock
    cmd.Connection = cn

    Try
      RowsAdded = 0
      cn.Open()
      txn = cn.BeginTransaction()
      ' Every adddept and addemp call runs in this one execution, and an OracleException skips the
      ' commit.
      RowsAdded = cmd.ExecuteNonQuery()
      Console.WriteLine("{0} rows added", RowsAdded)
      txn.Commit()
    Catch OraErr
      Console.WriteLine("Error {0} occured", OraErr.Message)
      ' txn is still Nothing if Open or BeginTransaction failed, so rollback runs only when a
      ' transaction began.
      If txn IsNot Nothing Then txn.Rollback()
    Finally
      ' Runs on both success and failure.
      cmd.Dispose()
      cn.Close()
      cn.Dispose()
    End Try

  End Sub

End Class
