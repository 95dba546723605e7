'============================================================
' Employee Class: Used for adddept/addemp
'============================================================
Class Employee
  ''' <summary>
  ''' Each field feeds one bind parameter of an addemp call, with ename and job as Varchar2,
  ''' hiredate as Date and the rest as Decimal.
  ''' </summary>
  Public EmployeeNumber As Decimal
  Public ename As String
  Public job As String
  Public ManagerNumber As Decimal
  Public hiredate As Date
  Public Salary As Decimal
  Public comm As Decimal
  Public deptno As Decimal
End Class

'============================================================
' Dept Class: Used for adddept/addemp
'============================================================
Class Dept
  ''' <summary>
  ''' SetUpNewDept copies deptno into every employee's deptno.
  ''' </summary>
  Public deptno As Decimal
  Public dname As String
  Public Location As String
End Class
