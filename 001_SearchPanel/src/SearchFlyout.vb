' Builds a search bar: a row of radio buttons kept in a typed collection, each carrying its own
' list of search criteria. Adding a button to SearchRadioButtons also adds it to this control,
' where OnControlAdded wires its CheckedChanged and Click events. Checking a button rolls out a
' panel under the row with one label and textbox per criterion plus a Go button. Clicking Go
' raises GoSearch, and clicking the checked button again raises CancelSearch; either way the
' button is unchecked and the panel rolls up. OnLayout shares the width among the buttons and
' sizes the search panel, and the query properties read the typed text back from the panel's
' textboxes.
Imports System.ComponentModel
Public Class SearchFlyout
  Public Event CancelSearch As CancelSearchEventHandler
  Public Event GoSearch As GoSearchEventHandler
  Private WithEvents BtnGo As Button 'Push to search
  Private WithEvents PnlSearch As Panel 'Open to search
  ''' <summary>
  ''' Gap in pixels used for the row inset, the Go button's top and the search panel's bottom
  ''' padding.
  ''' </summary>
  Private Const margin As Integer = 6
#Region "Original"
  Private mAppearance As Appearance = Appearance.Button
  ''' <summary>
  ''' Its Container is set to this control, so inserting or removing a button also adds it to or
  ''' removes it from Controls.
  ''' </summary>
  Private mSearchRadioButtons As SearchRadioButtonCollection
  Private mButtonHeight As Integer = 32
  ''' <summary>
  ''' Framing panel under the button row that holds PnlSearch; hiding it is how the search area
  ''' rolls up.
  ''' </summary>
  Private PnlBack As Panel

  Public Sub New()
    MyBase.New()

    'Required by the Windows Form Designer
    InitializeComponent()
    ' Builds the collection, the two panels and the Go button in code after the designer setup.
    InitializeControl()
  End Sub

  Private Sub InitializeControl()
    ' Layout is suspended so the adds below are laid out once, at ResumeLayout.
    Me.SuspendLayout()
    mSearchRadioButtons = New SearchRadioButtonCollection
    mSearchRadioButtons.Container = Me

    ' Setup a Background panel
    PnlBack = New Panel
    PnlBack.BackColor = SystemColors.ActiveCaption
    PnlBack.BorderStyle = BorderStyle.Fixed3D
    Me.Controls.Add(PnlBack)

    ' Create and Position the Search Area
    PnlSearch = New Panel
    PnlSearch.BorderStyle = BorderStyle.FixedSingle
    ' Starts at zero height; RollOutSearch gives it its real height from the criteria rows.
    PnlSearch.Height = 0
    PnlSearch.BackColor = SystemColors.Control
    PnlBack.Controls.Add(PnlSearch)

    ' create and position the actual go button itself
    BtnGo = New Button
    BtnGo.Text = "GO !"
    BtnGo.Name = "btnGo"
    BtnGo.Width = 50
    ' Right and top anchoring keeps the button against the panel's right edge when the panel
    ' widens.
    Me.BtnGo.Anchor = AnchorStyles.Right + AnchorStyles.Top
    PnlSearch.Controls.Add(BtnGo)
    Me.ResumeLayout()
  End Sub

  <DefaultValue(Appearance.Button), _
      Description("Display as buttons or check boxes")> _
  Public Property Appearance() As Appearance
    Get
      Return mAppearance
    End Get
    Set(ByVal Value As Appearance)
      mAppearance = Value
      ' Pushes the value to each existing button; buttons inserted later are set to Button by the
      ' collection's OnInsert, whatever this property holds.
      For Each rdo As SearchRadioButton In mSearchRadioButtons
        rdo.Appearance = mAppearance
      Next
    End Set
  End Property

  ''' <summary>
  ''' OnLayout sizes each button with this height and places the search frame just below it, and
  ''' RollUpSearch shrinks the control back to it; setting it does not re-run layout by itself.
  ''' </summary>
  Public Property ButtonHeight() As Integer
    Get
      Return Me.mButtonHeight
    End Get
    Set(ByVal Value As Integer)
      Me.mButtonHeight = Value
    End Set
  End Property

  <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    TypeConverter(GetType(ExpandableObjectConverter)), _
    RefreshProperties(RefreshProperties.All)> _
  Public ReadOnly Property SearchRadioButtons() As SearchRadioButtonCollection
    Get
      Return mSearchRadioButtons
    End Get
  End Property

  <Browsable(False)> _
  Public Property SelectedIndex() As Integer
    Get
      ' Index of the first checked button, or 0 when none is checked.
      Return GetCurrentIndex()
    End Get
    Set(ByVal Value As Integer)
      ChangeCurrent(Value)
    End Set
  End Property

  <Browsable(False)> _
  Public Property SelectedText() As String
    Get
      ' With no button checked this reads the first button's text.
      Return mSearchRadioButtons(GetCurrentIndex).Text
    End Get
    Set(ByVal Value As String)
      ' Checks each button whose text matches; with no match nothing changes.
      For Each rdo As SearchRadioButton In mSearchRadioButtons
        If rdo.Text = Value Then
          rdo.Checked = True
        End If
      Next
    End Set
  End Property

  ReadOnly Property RadioButtonCount() As Integer
    Get
      Return mSearchRadioButtons.Count
    End Get
  End Property

  ''' <summary>
  ''' Returns the first button whose text matches, or Nothing when none does, since the getter then
  ''' ends without a Return.
  ''' </summary>
  Default Public ReadOnly Property RadioButtonByText(ByVal Text As String) As SearchRadioButton
    Get
      For Each rdo As SearchRadioButton In mSearchRadioButtons
        If Text = rdo.Text Then
          Return rdo
        End If
      Next
    End Get
  End Property

  ReadOnly Property CriteriaCount() As Integer
    Get
      ' Tag holds the button whose criteria built the current rows and keeps it after a roll-up;
      ' before the first roll-out it holds none and the count is 0.
      If TypeOf PnlSearch.Tag Is SearchRadioButton Then
        Dim rdo As SearchRadioButton = PnlSearch.Tag
        Return rdo.CriteriaCollection.Count
      End If
    End Get
  End Property

  ReadOnly Property GetCriteria(ByVal index As Integer) As Criteria
    Get
      ' Index runs over the criteria of the button held in Tag; with no such Tag the result is
      ' Nothing.
      If TypeOf PnlSearch.Tag Is SearchRadioButton Then
        Dim rdo As SearchRadioButton = PnlSearch.Tag
        Return rdo.CriteriaCollection(index)
      End If
    End Get
  End Property

  ReadOnly Property GetCriteriaText(ByVal index As Integer) As String
    Get
      Dim i As Integer
      ' Only the textboxes carry a Criteria tag, and rows are added in criteria order after the Go
      ' button, so the nth tagged control is the nth criterion's box. For index 1, the first box
      ' is passed with i = 0 and the second is returned; past the last box the result is Nothing.
      For Each ctrl As Control In PnlSearch.Controls
        If TypeOf ctrl.Tag Is Criteria Then
          If (i = index) Then
            Return ctrl.Text
          End If
          i = i + 1
        End If
      Next
    End Get
  End Property

  Private Function GetCurrentIndex() As Integer
    Dim i As Integer
    Dim Result As Integer
    ' Result starts at 0, so with no checked button, or an empty collection, 0 is returned.
    For i = 0 To mSearchRadioButtons.Count - 1
      If mSearchRadioButtons.Item(i).Checked Then
        Result = i
        Exit For
      End If
    Next
    Return Result
  End Function

  Private Function GetCurrent() As SearchRadioButton
    Return mSearchRadioButtons(GetCurrentIndex)
  End Function

  Private Sub ChangeCurrent(ByVal newIndex As Integer)
    Dim oldIndex As Integer
    oldIndex = GetCurrentIndex()
    ' Unchecking first and checking newIndex second means the old button's CheckedChanged, which
    ' rolls up, comes before the new one's, which rolls out. An out-of-range newIndex leaves
    ' nothing checked.
    If (oldIndex >= 0 And oldIndex < mSearchRadioButtons.Count) Then
      mSearchRadioButtons(GetCurrentIndex).Checked = False
    End If
    If (newIndex >= 0 And newIndex < mSearchRadioButtons.Count) Then
      mSearchRadioButtons(newIndex).Checked = True
    End If
  End Sub

#Region "event stuff"
  Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
    MyBase.OnControlAdded(e)
    ' Only SearchRadioButtons are wired, and they arrive here through the collection's OnInsert;
    ' the panels added to Controls pass through untouched.
    If TypeOf e.Control Is SearchRadioButton Then
      Dim rdo As SearchRadioButton = e.Control
      AddHandler rdo.CheckedChanged, AddressOf OnRadioButtonChanged
      AddHandler rdo.Click, AddressOf OnRadioButtonClick
    End If
  End Sub

  ''' <summary>
  ''' A button being checked arrives with WasChecked still False, because Click sets it only after
  ''' the check. Any unchecking, including the one a radio button gets when a sibling is checked,
  ''' takes the Else branch and hides the panel.
  ''' </summary>
  Protected Overridable Sub OnRadioButtonChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    If TypeOf sender Is SearchRadioButton Then
      Dim rdo As SearchRadioButton = sender
      ' was it checking that popped us open?
      If rdo.Checked And Not rdo.WasChecked Then
        ' yep, OK expand the search area
        Me.RollOutSearch(rdo)
      Else
        ' we're closing this no matter what.
        rdo.WasChecked = False
        Me.RollUpSearch()
      End If
    End If
  End Sub

  ''' <summary>
  ''' WasChecked separates the first click, which has just checked the button and rolled out the
  ''' panel, from a later click on the already checked button. That later click raises CancelSearch
  ''' and unchecks the button, which through OnRadioButtonChanged clears WasChecked and rolls up.
  ''' </summary>
  Protected Overridable Sub OnRadioButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    If TypeOf sender Is SearchRadioButton Then
      Dim rdo As SearchRadioButton = sender
      ' we only get here if we were already checked.
      If rdo.WasChecked Then
        ' we need to turn it off.
        RaiseEvent CancelSearch(Me, New System.EventArgs)
        rdo.Checked = False
      Else
        rdo.WasChecked = True
      End If
    End If
  End Sub
#End Region

#Region "Modified"
  Private Sub RollUpSearch()
    ' The rows are only hidden, not cleared, so GetCriteriaText still reads the typed values after
    ' a roll-up.
    PnlBack.Visible = False
    Me.Height = ButtonHeight
  End Sub

  Private Sub RollOutSearch(ByVal rdo As SearchRadioButton)
    ' note: PnlSearch.Tag contains the radio button that created the panel
    Dim lin As Integer = margin 'incrementing top position
    Dim lbl As Label 'caption label
    Dim txt As TextBox
    Dim crit As Criteria
    Dim txtLeft As Integer
    PnlBack.Visible = True
    ' The rows below are sized from Me.Width, so the search panel takes the width OnLayout gives it.
    PnlSearch.Width = Me.Width - 12

    ' Rows are rebuilt only when a different button rolls out; reopening the same button keeps its
    ' rows and typed text.
    If PnlSearch.Tag IsNot rdo Then
      PnlSearch.Tag = rdo
      ' The old rows are disposed; Clear also removes the Go button, so it is added back before
      ' the rows.
      For i As Integer = PnlSearch.Controls.Count - 1 To 0 Step -1
        If PnlSearch.Controls(i) IsNot BtnGo Then PnlSearch.Controls(i).Dispose()
      Next
      PnlSearch.Controls.Clear()
      ' The Go button goes back in first, so every row follows it in Controls order, which
      ' GetCriteriaText relies on.
      PnlSearch.Controls.Add(BtnGo)

      For Each crit In rdo.CriteriaCollection
        'FIRST TIME ONLY
        'construct the interface
        lbl = New Label
        With lbl
          .Location = New Point(margin, lin)
          .Text = crit.Caption
          ' txtLeft is the label's right edge; the textbox starts there.
          txtLeft = .Right
        End With
        Me.PnlSearch.Controls.Add(lbl)

        txt = New TextBox
        With txt
          .Location = New Point(txtLeft, lin)
          ' Leaves room for the Go button plus 30 pixels: with Me.Width 300, a label right edge of
          ' 106 and BtnGo width 50, the box is 300 - 106 - 50 - 30 = 114 wide.
          .Width = Me.Width - txtLeft - BtnGo.Width - 30
          .Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Top
          .Tag = crit
        End With
        Me.PnlSearch.Controls.Add(txt)

        ' Each row is one textbox tall; with two criteria and 20-pixel boxes, lin goes 6, 26, 46.
        lbl.Height = txt.Height
        lin += txt.Height
      Next
      ' The floor keeps room for the Go button when there are few or no rows.
      If lin < 30 Then lin = 30
      ' txt holds the last row's textbox. With no criteria it stays Nothing and the Go button
      ' keeps its old place and size.
      If Not txt Is Nothing Then
        BtnGo.Location = New Point(txt.Right + margin, margin)
        ' The Go button sits right of the last box and spans all rows: with lin 46 it is 40 tall
        ' from top 6.
        BtnGo.Height = lin - margin
      End If
    Else
      ' if we are using an existing search panel just use btn control
      '   bottom as active top value.
      lin = BtnGo.Bottom
    End If

    ' reset ui
    lin += margin
    ' lin ends one margin below the rows, so in the example 46 + 6 = 52. On a reuse, BtnGo.Bottom
    ' is 6 + 40 = 46, so the panel gets the same height it had when built.
    PnlSearch.Height = lin
    ' The frame is 12 taller than the search panel, and the control grows to the frame's bottom so
    ' the rolled-out area shows; 52 gives 64.
    PnlBack.Height = PnlSearch.Height + 12
    Me.Height = PnlBack.Bottom

  End Sub

  Protected Overridable Sub OnBtnGoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnGo.Click
    RaiseEvent GoSearch(Me, New System.EventArgs)
    ' GoSearch is raised before the uncheck, so handlers still see the active SelectedIndex; the
    ' uncheck then rolls the panel up through OnRadioButtonChanged.
    GetCurrent.Checked = False
  End Sub

  Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)
    Dim cCount As Integer = Me.RadioButtonCount
    Dim Sz As Integer = 30
    Dim iLeft As Integer

    If cCount > 0 Then
      ' Integer division shares the width: 200 pixels and 3 buttons give 66 each, at lefts 0, 66
      ' and 132, leaving 2 pixels unused.
      Sz = Me.Width \ cCount

      Dim ctrl As Control
      ' Buttons are placed left to right in Controls order, which OnInsert keeps in the
      ' collection's order.
      For Each ctrl In Controls
        If TypeOf ctrl Is SearchRadioButton Then

          ctrl.Left = iLeft
          ctrl.Size = New Size(Sz, Me.ButtonHeight)
          iLeft += ctrl.Width
        End If
      Next
    End If

    ' While rolled out, the frame sits just under the button row, and the search panel keeps the
    ' height RollOutSearch gave it, with the same width minus 12 used there.
    If PnlBack.Visible Then
      PnlBack.Top = ButtonHeight
      PnlBack.Size = New Size(Me.Width, PnlSearch.Height + 12)
      PnlSearch.Location = New Point(1, 2)
      PnlSearch.Size = New Size(Me.Width - 12, PnlSearch.Height)
    End If
  End Sub

  ''' <summary>
  ''' Typed list of buttons that mirrors each change into its Container's Controls, so the
  ''' collection decides which buttons the control shows and in what order.
  ''' </summary>
  Public Class SearchRadioButtonCollection
    Inherits CollectionBase
    Private mContainer As Panel
    Friend Property Container() As Panel
      Get
        Return mContainer
      End Get
      Set(ByVal Value As Panel)
        mContainer = Value
      End Set
    End Property

    Default Public Property Item(ByVal index As Integer) As SearchRadioButton
      Get
        Return List.Item(index)
      End Get
      Set(ByVal Value As SearchRadioButton)
        List.Item(index) = Value
      End Set
    End Property

    Public Function Add(ByVal value As SearchRadioButton) As Integer
      Return List.Add(value)
    End Function

    Public Sub AddRange(ByVal value As SearchRadioButton())
      For Each rdo As SearchRadioButton In value
        Add(rdo)
      Next
    End Sub

    Public Function IndexOf(ByVal value As SearchRadioButton) As Integer
      Return List.IndexOf(value)
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As SearchRadioButton)
      List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As SearchRadioButton)
      List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As SearchRadioButton) As Boolean
      Return List.Contains(value)
    End Function

    ''' <summary>
    ''' CollectionBase calls this before the item enters the inner list, so Count is still the old
    ''' count and List(index) is the item that will move right. When inserting before the end, the
    ''' new button takes that item's child index, which keeps Controls in collection order for
    ''' OnLayout. Each button is forced to Button appearance with centred text.
    ''' </summary>
    Protected Overrides Sub OnInsert(ByVal index As Integer, _
       ByVal value As Object)
      If TypeOf (value) Is SearchRadioButton Then
        MyBase.OnInsert(index, value)
        With CType(value, SearchRadioButton)
          .Appearance = Appearance.Button
          .TextAlign = ContentAlignment.MiddleCenter
        End With
        Me.Container.Controls.Add(CType(value, SearchRadioButton))
        If index < Count Then Me.Container.Controls.SetChildIndex(CType(value, SearchRadioButton), Me.Container.Controls.GetChildIndex(List(index)))
      Else
        Throw New ArgumentException( _
  "value must be of type SearchRadioButton. dOOd", "value")
      End If
    End Sub


    ''' <summary>
    ''' Taking a button out of the list also takes it off the control.
    ''' </summary>
    Protected Overrides Sub OnRemove(ByVal index As Integer, _
       ByVal value As Object)
      If TypeOf (value) Is SearchRadioButton Then
        MyBase.OnRemove(index, value)
        Me.Container.Controls.Remove(CType(value, SearchRadioButton))
      Else
        Throw New ArgumentException( _
  "value must be of type SearchRadioButton. dOOd", "value")
      End If
    End Sub

    ''' <summary>
    ''' CollectionBase calls this before replacing the item, so List(index) is still the old button.
    ''' OnInsert puts the new button at the old one's child index before the old one is removed from
    ''' Controls.
    ''' </summary>
    Protected Overrides Sub OnSet(ByVal index As Integer, _
        ByVal oldValue As Object, ByVal newValue As Object)
      If TypeOf (newValue) Is SearchRadioButton AndAlso TypeOf (oldValue) Is SearchRadioButton Then
        MyBase.OnSet(index, oldValue, newValue)
        ' The new button takes the old one's place on the control, restyled and wired.
        OnInsert(index, newValue)
        If newValue IsNot oldValue Then OnRemove(index, oldValue)
      Else
        Throw New ArgumentException( _
  "value must be of type SearchRadioButton. dOOd", "value")
      End If
    End Sub

    ''' <summary>
    ''' The base check rejects Nothing before this type check runs, and CollectionBase validates
    ''' before insert, set and remove.
    ''' </summary>
    Protected Overrides Sub OnValidate(ByVal value As Object)
      MyBase.OnValidate(value)
      If Not TypeOf (value) Is SearchRadioButton Then
        Throw New ArgumentException( _
  "value must be of type SearchRadioButton.  yuck")
      End If
    End Sub
  End Class
#End Region

  ''' <summary>
  ''' Radio button carrying its own criteria list, which RollOutSearch turns into label and textbox
  ''' rows.
  ''' </summary>
  Public Class SearchRadioButton
    Inherits System.Windows.Forms.RadioButton
    Private mCriteriaCollection As New CriteriaCollection
    Private mWasChecked As Boolean

    <Description("Search Criteria"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    TypeConverter(GetType(ExpandableObjectConverter)), _
    RefreshProperties(RefreshProperties.All)> _
    Public ReadOnly Property CriteriaCollection() As CriteriaCollection
      Get
        Return mCriteriaCollection
      End Get
    End Property

    ''' <summary>
    ''' Set True by the flyout's click handler after the first click, and cleared when the button is
    ''' unchecked.
    ''' </summary>
    Friend Property WasChecked() As Boolean
      Get
        Return mWasChecked
      End Get
      Set(ByVal Value As Boolean)
        mWasChecked = Value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Typed list of criteria; unlike the button collection, it touches no controls.
  ''' </summary>
  Public Class CriteriaCollection : Inherits CollectionBase

    Default Public Property Item(ByVal index As Integer) As Criteria
      Get
        Return List.Item(index)
      End Get
      Set(ByVal Value As Criteria)
        List.Item(index) = Value
      End Set
    End Property

    Public Function Add(ByVal value As Criteria) As Integer
      Return (List.Add(value))
    End Function

    Public Sub AddRange(ByVal value As Criteria())
      ' Goes straight to InnerList, so unlike Add and Insert, OnValidate and OnInsert don't run
      ' for these items.
      Me.InnerList.AddRange(value)
    End Sub

    Public Function IndexOf(ByVal value As Criteria) As Integer
      Return (List.IndexOf(value))
    End Function

    Public Sub Insert(ByVal index As Integer, ByVal value As Criteria)
      List.Insert(index, value)
    End Sub

    Public Sub Remove(ByVal value As Criteria)
      List.Remove(value)
    End Sub

    Public Function Contains(ByVal value As Criteria) As Boolean
      ' If value is not of type Criteria, this will return false.
      Return (List.Contains(value))
    End Function

    Protected Overrides Sub OnInsert(ByVal index As Integer, _
      ByVal value As Object)
      If TypeOf (value) Is Criteria Then
        MyBase.OnInsert(index, value)
      Else
        Throw New ArgumentException( _
  "value must be of type Criteria. dOOd", "value")
      End If
    End Sub

    Protected Overrides Sub OnRemove(ByVal index As Integer, _
      ByVal value As Object)
      If TypeOf (value) Is Criteria Then
        MyBase.OnRemove(index, value)
      Else
        Throw New ArgumentException( _
  "value must be of type Criteria. dOOd", "value")
      End If
    End Sub

    Protected Overrides Sub OnSet(ByVal index As Integer, _
        ByVal oldValue As Object, ByVal newValue As Object)
      If TypeOf (newValue) Is Criteria AndAlso TypeOf (oldValue) Is Criteria Then
        MyBase.OnSet(index, oldValue, newValue)
      Else
        Throw New ArgumentException( _
  "value must be of type Criteria. dOOd", "value")
      End If
    End Sub

    Protected Overrides Sub OnValidate(ByVal value As Object)
      MyBase.OnValidate(value)
      If Not TypeOf (value) Is Criteria Then
        Throw New ArgumentException( _
  "value must be of type Criteria.  yuck")
      End If
    End Sub
  End Class

  ''' <summary>
  ''' Caption becomes a row's label text; Name, Field and Type are only stored and read back here.
  ''' </summary>
  <Serializable()> Public Class Criteria
    Private mName As String
    Private mCaption As String
    Private mField As String
    Private mType As TypeCode

    Property Name() As String
      Get
        Name = mName
      End Get
      Set(ByVal Value As String)
        mName = Value
      End Set
    End Property

    Property Caption() As String
      Get
        Caption = mCaption
      End Get
      Set(ByVal Value As String)
        mCaption = Value
      End Set
    End Property

    Property Field() As String
      Get
        Field = mField
      End Get
      Set(ByVal Value As String)
        mField = Value
      End Set
    End Property

    Property Type() As TypeCode
      Get
        Type = mType
      End Get
      Set(ByVal Value As TypeCode)
        mType = Value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' GoSearch is raised by OnBtnGoClick; CancelSearch is raised when the checked button is clicked
  ''' again.
  ''' </summary>
  Public Delegate Sub GoSearchEventHandler(ByVal sender As Object, ByVal e As EventArgs)
  Public Delegate Sub CancelSearchEventHandler(ByVal sender As Object, ByVal e As EventArgs)
#End Region

End Class
