Option Strict On
Imports System.Text

Public Class FlyOutTest
    Inherits System.Windows.Forms.Form

#Region "Constants / Declarations"
#Region " Constants "
    Public Const vbcrlf As String = ControlChars.CrLf
#End Region
#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.InitForm()
    End Sub

#End Region

#Region "Methods"
    Private Sub SearchPanel_GoSearch(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles SearchPanel.GoSearch
        Dim sb As New StringBuilder
        Dim Criteria As SearchPanel.SearchFlyout.Criteria
        Dim afterFirst As Boolean
        Dim RadioPanel As SearchPanel.SearchFlyout
        'This event is fired when the user clicks the Go Search button
        'In this method you should call your query or post a method to do the database search.

        If TypeOf sender Is SearchPanel.SearchFlyout Then
            RadioPanel = CType(sender, SearchPanel.SearchFlyout)
            sb.Append("Call the method to do the search here" & vbcrlf)
            sb.Append("FindBy" & RadioPanel.SelectedText & "(")
            ' With zero criteria the loop is skipped and the text ends as FindByAll().
            For i As Integer = 0 To RadioPanel.CriteriaCount - 1
                Criteria = RadioPanel.GetCriteria(i)
                ' afterFirst starts False, so the comma goes only before the second and later
                ' arguments. With criteria "Smith" and Int32 12345 the result is
                ' FindByAll("Smith", CType("12345", Int32)).
                If afterFirst Then
                    sb.Append(", ")
                End If
                afterFirst = True
                If Criteria.Type = TypeCode.String Then
                    sb.Append("""" & RadioPanel.GetCriteriaText(i) & """")
                Else
                    ' Non-string criteria keep their raw text and name their TypeCode as the
                    ' target type.
                    sb.Append("CType(""" & RadioPanel.GetCriteriaText(i) & """, " & Criteria.Type.ToString & ")")
                End If
            Next
            sb.Append(")")
            MessageBox.Show(sb.ToString)
        End If
    End Sub

    Private Sub SearchPanel_CancelSearch(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles SearchPanel.CancelSearch
        'This event is fired when the use clicks the Cancel Search button
        MessageBox.Show("User cancelled search")
    End Sub

    Private Sub InitForm()
        ' Selecting here, once the buttons have their criteria and text, builds All's rows.
        Me.SearchPanel.SelectedIndex = 0
        Me.SearchPanel.SelectedText = "All"
    End Sub
#End Region

End Class
