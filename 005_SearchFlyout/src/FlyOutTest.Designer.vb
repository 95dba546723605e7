<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FlyOutTest
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents SearchPanel As SearchPanel.SearchFlyout
    Friend ByZipCode As SearchPanel.SearchFlyout.SearchRadioButton
    Friend ByAccountInfo As SearchPanel.SearchFlyout.SearchRadioButton
    Friend ByLastPurchase As SearchPanel.SearchFlyout.SearchRadioButton
    Friend ByAll As SearchPanel.SearchFlyout.SearchRadioButton
    Friend ByName As SearchPanel.SearchFlyout.SearchRadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label

    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FlyOutTest))
        Me.SearchPanel = New SearchPanel.SearchFlyout
        Me.ByAll = New SearchPanel.SearchFlyout.SearchRadioButton
        Me.ByName = New SearchPanel.SearchFlyout.SearchRadioButton
        Me.ByZipCode = New SearchPanel.SearchFlyout.SearchRadioButton
        Me.ByAccountInfo = New SearchPanel.SearchFlyout.SearchRadioButton
        Me.ByLastPurchase = New SearchPanel.SearchFlyout.SearchRadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.SearchPanel.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SearchPanel
        '
        Me.SearchPanel.Appearance = System.Windows.Forms.Appearance.Normal
        Me.SearchPanel.ButtonHeight = 32
        Me.SearchPanel.Controls.Add(Me.ByAll)
        Me.SearchPanel.Controls.Add(Me.ByName)
        Me.SearchPanel.Controls.Add(Me.ByZipCode)
        Me.SearchPanel.Controls.Add(Me.ByAccountInfo)
        Me.SearchPanel.Controls.Add(Me.ByLastPurchase)
        Me.SearchPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchPanel.Name = "SearchPanel"
        Me.SearchPanel.SearchRadioButtons.AddRange(New SearchPanel.SearchFlyout.SearchRadioButton() {Me.ByAll, Me.ByName, Me.ByZipCode, Me.ByAccountInfo, Me.ByLastPurchase})
        Me.SearchPanel.Size = New System.Drawing.Size(384, 32)
        Me.SearchPanel.TabIndex = 0
        '
        'ByAll
        '
        Me.ByAll.Appearance = System.Windows.Forms.Appearance.Button
        Me.ByAll.CriteriaCollection.AddRange(New SearchPanel.SearchFlyout.Criteria() {CType(resources.GetObject("ByAll.CriteriaCollection"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection1"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection2"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection3"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection4"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection5"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection6"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAll.CriteriaCollection7"), SearchPanel.SearchFlyout.Criteria)})
        Me.ByAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ByAll.Location = New System.Drawing.Point(0, 0)
        Me.ByAll.Name = "ByAll"
        Me.ByAll.Size = New System.Drawing.Size(76, 32)
        Me.ByAll.TabIndex = 4
        Me.ByAll.Text = "All"
        Me.ByAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ByName
        '
        Me.ByName.Appearance = System.Windows.Forms.Appearance.Button
        Me.ByName.CriteriaCollection.AddRange(New SearchPanel.SearchFlyout.Criteria() {CType(resources.GetObject("ByName.CriteriaCollection"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByName.CriteriaCollection1"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByName.CriteriaCollection2"), SearchPanel.SearchFlyout.Criteria)})
        Me.ByName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ByName.Location = New System.Drawing.Point(76, 0)
        Me.ByName.Name = "ByName"
        Me.ByName.Size = New System.Drawing.Size(76, 32)
        Me.ByName.TabIndex = 8
        Me.ByName.Text = "By Name"
        Me.ByName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ByZipCode
        '
        Me.ByZipCode.Appearance = System.Windows.Forms.Appearance.Button
        Me.ByZipCode.CriteriaCollection.AddRange(New SearchPanel.SearchFlyout.Criteria() {CType(resources.GetObject("ByZipCode.CriteriaCollection"), SearchPanel.SearchFlyout.Criteria)})
        Me.ByZipCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ByZipCode.Location = New System.Drawing.Point(152, 0)
        Me.ByZipCode.Name = "ByZipCode"
        Me.ByZipCode.Size = New System.Drawing.Size(76, 32)
        Me.ByZipCode.TabIndex = 5
        Me.ByZipCode.Text = "By Zip Code"
        Me.ByZipCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ByAccountInfo
        '
        Me.ByAccountInfo.Appearance = System.Windows.Forms.Appearance.Button
        Me.ByAccountInfo.CriteriaCollection.AddRange(New SearchPanel.SearchFlyout.Criteria() {CType(resources.GetObject("ByAccountInfo.CriteriaCollection"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByAccountInfo.CriteriaCollection1"), SearchPanel.SearchFlyout.Criteria)})
        Me.ByAccountInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ByAccountInfo.Location = New System.Drawing.Point(228, 0)
        Me.ByAccountInfo.Name = "ByAccountInfo"
        Me.ByAccountInfo.Size = New System.Drawing.Size(76, 32)
        Me.ByAccountInfo.TabIndex = 6
        Me.ByAccountInfo.Text = "By Account Info"
        Me.ByAccountInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ByLastPurchase
        '
        Me.ByLastPurchase.Appearance = System.Windows.Forms.Appearance.Button
        Me.ByLastPurchase.CriteriaCollection.AddRange(New SearchPanel.SearchFlyout.Criteria() {CType(resources.GetObject("ByLastPurchase.CriteriaCollection"), SearchPanel.SearchFlyout.Criteria), CType(resources.GetObject("ByLastPurchase.CriteriaCollection1"), SearchPanel.SearchFlyout.Criteria)})
        Me.ByLastPurchase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ByLastPurchase.Location = New System.Drawing.Point(304, 0)
        Me.ByLastPurchase.Name = "ByLastPurchase"
        Me.ByLastPurchase.Size = New System.Drawing.Size(76, 32)
        Me.ByLastPurchase.TabIndex = 7
        Me.ByLastPurchase.Text = "By Last Purchase"
        Me.ByLastPurchase.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Account Number"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(112, 40)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(104, 20)
        Me.TextBox1.TabIndex = 2
        Me.TextBox1.Text = ""
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(112, 64)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(256, 20)
        Me.TextBox2.TabIndex = 4
        Me.TextBox2.Text = ""
        '
        'Label2
        '
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Last Name"
        '
        'DataGrid1
        '
        Me.DataGrid1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DataGrid1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(0, 111)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(384, 75)
        Me.DataGrid1.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label5.Location = New System.Drawing.Point(0, 96)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(392, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Order History"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(288, 40)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(80, 20)
        Me.TextBox5.TabIndex = 12
        Me.TextBox5.Text = ""
        '
        'Label6
        '
        Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label6.Location = New System.Drawing.Point(224, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 23)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Open Date"
        '
        'FlyOutTest
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 181)
        Me.Controls.Add(Me.SearchPanel)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Name = "FlyOutTest"
        Me.Text = "FlyOutTest"
        Me.SearchPanel.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
