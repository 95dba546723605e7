''' <summary>
''' The SearchFlyout control in a shown form, and FlyOutTest as the program builds it. PerformClick
''' raises CheckedChanged and then Click, as a mouse click does.
''' </summary>
Public Class SearchFlyoutTests
  Implements IDisposable

  ''' <summary>
  ''' The form owns the flyout once it is added, so disposing the form in Dispose also disposes the
  ''' flyout and its buttons.
  ''' </summary>
  Private ReadOnly Host As New Form
  Private ReadOnly Flyout As New SearchPanel.SearchFlyout
  ''' <summary>
  ''' Field initializers run in declaration order, so Flyout must be declared above; both kinds are
  ''' added before the constructor docks and shows it.
  ''' </summary>
  Private ReadOnly ByName As SearchPanel.SearchFlyout.SearchRadioButton = AddKind("By Name", TypeCode.String, "First Name", "Last Name")
  Private ReadOnly ByZip As SearchPanel.SearchFlyout.SearchRadioButton = AddKind("By Zip Code", TypeCode.Int32, "Zip Code")

  Public Sub New()
    Flyout.Dock = DockStyle.Top
    Host.Controls.Add(Flyout)
    ' Shown so the controls are created and laid out as in the running program.
    Host.Show()
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    Host.Dispose()
  End Sub

  Private Function AddKind(text As String, type As TypeCode, ParamArray captions() As String) As SearchPanel.SearchFlyout.SearchRadioButton
    Dim kind As New SearchPanel.SearchFlyout.SearchRadioButton
    kind.Text = text
    For Each caption As String In captions
      Dim criteria As New SearchPanel.SearchFlyout.Criteria
      criteria.Caption = caption
      criteria.Type = type
      ' One Criteria per caption, all of the kind's type: By Name gets two String criteria, By Zip
      ' Code one Int32.
      kind.CriteriaCollection.Add(criteria)
    Next
    Flyout.SearchRadioButtons.Add(kind)
    Return kind
  End Function

  ' The search area inside the back panel: GO ! first, then a caption and a box per criterion.
  Private Shared Function SearchArea(flyout As SearchPanel.SearchFlyout) As Control
    ' This is positional: if SearchFlyout reorders its child controls, every test that uses this
    ' helper breaks.
    Return flyout.Controls(0).Controls(0)
  End Function

  Private Function Boxes() As TextBox()
    ' Boxes come back in control order, so index 0 belongs to the first criterion.
    Return SearchArea(Flyout).Controls.OfType(Of TextBox)().ToArray()
  End Function

  <Fact>
  Public Sub ChoosingAKindBuildsACaptionAndABoxPerCriterion()
    ByName.PerformClick()

    Assert.Equal({"First Name", "Last Name"}, SearchArea(Flyout).Controls.OfType(Of Label)().Select(Function(caption) caption.Text))
    Assert.Equal(2, Boxes().Length)
    ' Opening the search area grows the flyout past its button row.
    Assert.True(Flyout.Height > Flyout.ButtonHeight)
  End Sub

  <Fact>
  Public Sub GoRaisesGoSearchWithTheKindAndTypedTextThenRollsUp()
    Dim search As String = Nothing
    ' The text is captured at the moment GoSearch is raised, before the flyout rolls up.
    AddHandler Flyout.GoSearch, Sub() search = Flyout.SelectedText & ": " & Flyout.GetCriteriaText(0) & " " & Flyout.GetCriteriaText(1)
    ByName.PerformClick()
    Boxes()(0).Text = "Jane"
    Boxes()(1).Text = "Doe"

    ' Controls(0) is GO !, per the layout noted at SearchArea.
    CType(SearchArea(Flyout).Controls(0), Button).PerformClick()

    Assert.Equal("By Name: Jane Doe", search)
    Assert.Equal(Flyout.ButtonHeight, Flyout.Height)
  End Sub

  <Fact>
  Public Sub ClickingTheChosenKindAgainCancelsAndRollsUp()
    Dim cancelled As Boolean
    AddHandler Flyout.CancelSearch, Sub() cancelled = True
    ByName.PerformClick()

    ' A second click on the checked kind is the cancel gesture, not a reselection.
    ByName.PerformClick()

    Assert.True(cancelled)
    Assert.False(ByName.Checked)
    Assert.Equal(Flyout.ButtonHeight, Flyout.Height)
  End Sub

  <Fact>
  Public Sub ReopeningAKindKeepsItsTextAndSwitchingRebuildsTheRows()
    ByName.PerformClick()
    Boxes()(0).Text = "Jane"
    ' Closes the area while "Jane" is still typed.
    ByName.PerformClick()

    ByName.PerformClick()
    Assert.Equal("Jane", Flyout.GetCriteriaText(0))

    ByZip.PerformClick()
    Assert.Equal({"Zip Code"}, SearchArea(Flyout).Controls.OfType(Of Label)().Select(Function(caption) caption.Text))
    ' Switching kinds rebuilds the rows, so the zip box starts empty instead of inheriting "Jane".
    Assert.Equal("", Flyout.GetCriteriaText(0))
  End Sub

  <Fact>
  Public Sub AddAddRangeAndRemovePutButtonsInAndOutAndOtherTypesAreRefused()
    ' Adding to SearchRadioButtons makes the flyout itself the button's parent.
    Assert.Same(Flyout, ByZip.Parent)
    ByZip.PerformClick()
    ' CriteriaCount follows the selected kind, which has one criterion for zip.
    Assert.Equal(1, Flyout.CriteriaCount)
    Dim ranged As New SearchPanel.SearchFlyout.SearchRadioButton
    Flyout.SearchRadioButtons.AddRange({ranged})
    Assert.Same(Flyout, ranged.Parent)

    Flyout.SearchRadioButtons.Remove(ByZip)
    Assert.Null(ByZip.Parent)
    ' Through the non-generic IList, a plain Button is refused because it is not a
    ' SearchRadioButton.
    Assert.Throws(Of ArgumentException)(Function() CType(Flyout.SearchRadioButtons, IList).Add(New Button))
  End Sub

  <Fact>
  Public Sub FlyOutTestHoldsItsFiveKindsAndOpensWithAllsRowsBesideGo()
    Using form As New SearchFlyout.FlyOutTest
      form.Show()
      ' Found by the control name the program gives it.
      Dim search As SearchPanel.SearchFlyout = form.Controls("SearchPanel")

      Assert.Equal({"All 8", "By Name 3", "By Zip Code 1", "By Account Info 2", "By Last Purchase 2"},
                   search.SearchRadioButtons.Cast(Of SearchPanel.SearchFlyout.SearchRadioButton)().Select(Function(kind) kind.Text & " " & kind.CriteriaCollection.Count))
      Assert.Equal(0, search.SelectedIndex)
      Assert.Equal("All", search.SelectedText)
      Dim area As Control = SearchArea(search)
      Dim go As Control = area.Controls(0)
      ' All eight boxes of the All row sit left of GO, and GO stays within the area's width.
      Assert.Equal(8, area.Controls.OfType(Of TextBox)().Count(Function(box) box.Right <= go.Left))
      Assert.True(go.Right <= area.ClientSize.Width)
    End Using
  End Sub
End Class
