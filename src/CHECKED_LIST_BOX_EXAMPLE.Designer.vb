<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CHECKED_LIST_BOX_EXAMPLE
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents picCombo As System.Windows.Forms.Panel
	Public WithEvents lstMonths As System.Windows.Forms.CheckedListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CHECKED_LIST_BOX_EXAMPLE))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picCombo = New System.Windows.Forms.Panel
        Me.cmdDropDown = New System.Windows.Forms.Button
        Me.lblSelections = New System.Windows.Forms.Label
        Me.lstMonths = New System.Windows.Forms.CheckedListBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.picCombo.SuspendLayout()
        Me.SuspendLayout()
        '
        'picCombo
        '
        Me.picCombo.BackColor = System.Drawing.Color.White
        Me.picCombo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picCombo.Controls.Add(Me.cmdDropDown)
        Me.picCombo.Controls.Add(Me.lblSelections)
        Me.picCombo.Cursor = System.Windows.Forms.Cursors.Default
        Me.picCombo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picCombo.Location = New System.Drawing.Point(10, 12)
        Me.picCombo.Name = "picCombo"
        Me.picCombo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picCombo.Size = New System.Drawing.Size(192, 25)
        Me.picCombo.TabIndex = 1
        Me.picCombo.TabStop = True
        '
        'cmdDropDown
        '
        Me.cmdDropDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDropDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDropDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDropDown.Image = CType(resources.GetObject("cmdDropDown.Image"), System.Drawing.Image)
        Me.cmdDropDown.Location = New System.Drawing.Point(171, -2)
        Me.cmdDropDown.Name = "cmdDropDown"
        Me.cmdDropDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDropDown.Size = New System.Drawing.Size(19, 20)
        Me.cmdDropDown.TabIndex = 8
        Me.cmdDropDown.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdDropDown.UseVisualStyleBackColor = False
        '
        'lblSelections
        '
        Me.lblSelections.BackColor = System.Drawing.Color.White
        Me.lblSelections.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelections.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSelections.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSelections.Location = New System.Drawing.Point(-2, 0)
        Me.lblSelections.Name = "lblSelections"
        Me.lblSelections.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSelections.Size = New System.Drawing.Size(187, 19)
        Me.lblSelections.TabIndex = 7
        Me.lblSelections.Text = "WWWWWWWWWWWWWW"
        '
        'lstMonths
        '
        Me.lstMonths.BackColor = System.Drawing.SystemColors.Window
        Me.lstMonths.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstMonths.CheckOnClick = True
        Me.lstMonths.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstMonths.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstMonths.Items.AddRange(New Object() {"lstMonths"})
        Me.lstMonths.Location = New System.Drawing.Point(10, 36)
        Me.lstMonths.Name = "lstMonths"
        Me.lstMonths.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstMonths.Size = New System.Drawing.Size(192, 249)
        Me.lstMonths.TabIndex = 0
        Me.lstMonths.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(254, 50)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 51)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(249, 118)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(100, 21)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.MistyRose
        Me.GroupBox1.Location = New System.Drawing.Point(331, 184)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(182, 139)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'CHECKED_LIST_BOX_EXAMPLE
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(629, 482)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.picCombo)
        Me.Controls.Add(Me.lstMonths)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(250, 180)
        Me.Name = "CHECKED_LIST_BOX_EXAMPLE"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form1"
        Me.picCombo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
	Public WithEvents cmdDropDown As System.Windows.Forms.Button
	Public WithEvents lblSelections As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
#End Region
End Class
