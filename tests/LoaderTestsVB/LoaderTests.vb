''' <summary>
''' Runs each Visual Basic loader in its own process, as a user does, against the payroll database
''' (PAYROLL_DB, as for the loaders), then reads back what it left there. One class, so that the
''' runs never overlap; each test starts and ends without department 80 and its staff.
''' </summary>
Public Class LoaderTests
  Implements IDisposable

  ''' <summary>
  ''' Falls back to a local default when PAYROLL_DB is unset, and Run hands the same value to each
  ''' loader, so the tests and the loaders share one database.
  ''' </summary>
  Private Shared ReadOnly Database As String = If(Environment.GetEnvironmentVariable("PAYROLL_DB"), "Host=localhost;Username=postgres;Database=payroll")
  ''' <summary>
  ''' Query joins each row's columns with spaces and the rows with ", ", so this select comes back
  ''' as a single line compared as a string; ORDER BY empno keeps that line stable.
  ''' </summary>
  Private Const Staff As String = "SELECT dname, loc, empno, ename, job, mgr, sal FROM dept JOIN emp USING (deptno) WHERE deptno = 80 ORDER BY empno"

  Public Sub New()
    ' Clearing before each test as well as after means rows left by an interrupted run cannot
    ' change a test's outcome.
    Dispose()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Query("DELETE FROM emp WHERE empno BETWEEN 8001 AND 8003; DELETE FROM dept WHERE deptno = 80")
  End Sub

  Private Shared Function Query(sql As String) As String
    Dim rows As New List(Of String)
    Using cn As New NpgsqlConnection(Database)
      cn.Open()
      Using reader = New NpgsqlCommand(sql, cn).ExecuteReader()
        While reader.Read()
          ' A null column shows as empty text between two spaces, because DBNull prints as an
          ' empty string.
          rows.Add(String.Join(" ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) reader(i))))
        End While
      End Using
    End Using
    ' No rows give an empty string, which the rollback test compares against.
    Return String.Join(", ", rows)
  End Function

  Private Shared Function Run(exe As String, Optional connection As String = Nothing) As String
    Dim start As New ProcessStartInfo("mono", exe) With {.UseShellExecute = False, .RedirectStandardOutput = True}
    ' Overriding the inherited variable lets a test point a loader at another database, as the
    ' missing-database case does.
    start.EnvironmentVariables("PAYROLL_DB") = If(connection, Database)
    Using loader = Process.Start(start)
      ' ReadToEnd returns only when the loader closes its output, so the queries that follow see
      ' what it committed.
      Return loader.StandardOutput.ReadToEnd()
    End Using
  End Function

  <Theory>
  <InlineData("AnonBlockVB.exe", "Param 26 value 80", "4 rows added")>
  <InlineData("MultiParmVB.exe", "1 dept added", "3 emps added")>
  Public Sub LoaderAddsTheDepartmentAndStaffOnceAndASecondRunChangesNothing(exe As String, firstLine As String, lastLine As String)
    Dim output = Run(exe)
    Assert.Contains(firstLine, output)
    Assert.Contains(lastLine, output)
    Dim loaded = Query(Staff)
    Assert.Equal("Research Portland 8001 NEWMAN MANAGER 7839 4000, Research Portland 8002 HOWARD PRGRAMMER 8001 3600, Research Portland 8003 FINE SCIENTIST 8001 3800", loaded)

    ' The second run must fail on the keys of the rows already loaded and leave those three rows
    ' unchanged.
    Assert.Matches("Error 23505: duplicate key .* occured", Run(exe))
    Assert.Equal(loaded, Query(Staff))
  End Sub

  <Theory>
  <InlineData("AnonBlockVB.exe")>
  <InlineData("MultiParmVB.exe")>
  Public Sub AFailingLastEmployeeRollsBackTheWholeLoadAndAMissingDatabaseIsReported(exe As String)
    ' Taking 8003 in department 10 makes the last insert fail after the department and the first
    ' two employees went in; Dispose removes this row because it lies in 8001 to 8003.
    Query("INSERT INTO emp (empno, ename, deptno) VALUES (8003, 'TAKEN', 10)")
    Assert.Matches("Error 23505: duplicate key .* occured", Run(exe))
    ' An empty result from both keys shows that none of the earlier inserts survived the failure.
    Assert.Equal("", Query("SELECT deptno FROM dept WHERE deptno = 80 UNION ALL SELECT empno FROM emp WHERE empno IN (8001, 8002)"))

    ' 3D000 is the PostgreSQL code for a database that does not exist.
    Assert.Matches("Error 3D000: .* occured", Run(exe, "Host=localhost;Username=postgres;Database=missing"))
  End Sub
End Class
