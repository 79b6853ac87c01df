Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class AskMobil
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AskMobil))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Cmd14 = New System.Windows.Forms.Button()
		Me.Cmd11 = New System.Windows.Forms.Button()
		Me.Cmd12 = New System.Windows.Forms.Button()
		Me.Text2 = New System.Windows.Forms.TextBox()
		Me.Text1 = New System.Windows.Forms.TextBox()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
		Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
		Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
		Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
		Me.Text0 = New System.Windows.Forms.TextBox()
		Me.ModelsByCoil = New System.Windows.Forms.ComboBox()
		Me.MTO_ACCESSORIES = New System.Windows.Forms.CheckedListBox()
		Me.ExtPressVal = New System.Windows.Forms.TextBox()
		Me.CVP_ACCESSORIES = New System.Windows.Forms.CheckedListBox()
		Me.CVP_pic_Combo = New System.Windows.Forms.Panel()
		Me.CVP_BTN_DROPDOWN = New System.Windows.Forms.Button()
		Me.CVP_LBL_COMBO = New System.Windows.Forms.Label()
		Me.CVP_pic_Combo.SuspendLayout()
		Me.SuspendLayout()
		'
		'Cmd14
		'
		Me.Cmd14.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd14.Image = My.Resources.Resources.application_exit
		Me.Cmd14.Location = New System.Drawing.Point(704, 414)
		Me.Cmd14.Margin = New System.Windows.Forms.Padding(4)
		Me.Cmd14.Name = "Cmd14"
		Me.Cmd14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd14.Size = New System.Drawing.Size(119, 43)
		Me.Cmd14.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.Cmd14, "Exit")
		Me.Cmd14.UseVisualStyleBackColor = False
		'
		'Cmd11
		'
		Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd11.Image = My.Resources.Resources.lc06300
		Me.Cmd11.Location = New System.Drawing.Point(555, 414)
		Me.Cmd11.Margin = New System.Windows.Forms.Padding(4)
		Me.Cmd11.Name = "Cmd11"
		Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd11.Size = New System.Drawing.Size(119, 43)
		Me.Cmd11.TabIndex = 4
		Me.ToolTip1.SetToolTip(Me.Cmd11, "Continue")
		Me.Cmd11.UseVisualStyleBackColor = False
		'
		'Cmd12
		'
		Me.Cmd12.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd12.Image = My.Resources.Resources.back_large
		Me.Cmd12.Location = New System.Drawing.Point(405, 414)
		Me.Cmd12.Margin = New System.Windows.Forms.Padding(4)
		Me.Cmd12.Name = "Cmd12"
		Me.Cmd12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd12.Size = New System.Drawing.Size(119, 43)
		Me.Cmd12.TabIndex = 5
		Me.Cmd12.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd12, "Back")
		Me.Cmd12.UseVisualStyleBackColor = False
		'
		'Text2
		'
		Me.Text2.AcceptsReturn = True
		Me.Text2.BackColor = System.Drawing.SystemColors.Window
		Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Text2.ForeColor = System.Drawing.Color.Black
		Me.Text2.Location = New System.Drawing.Point(192, 364)
		Me.Text2.Margin = New System.Windows.Forms.Padding(4)
		Me.Text2.MaxLength = 0
		Me.Text2.Name = "Text2"
		Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text2.Size = New System.Drawing.Size(501, 26)
		Me.Text2.TabIndex = 43
		Me.Text2.Text = "Text1"
		Me.Text2.Visible = False
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.SystemColors.Window
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Text1.ForeColor = System.Drawing.Color.Black
		Me.Text1.Location = New System.Drawing.Point(171, 354)
		Me.Text1.Margin = New System.Windows.Forms.Padding(4)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(501, 26)
		Me.Text1.TabIndex = 42
		Me.Text1.Text = "Text1"
		Me.Text1.Visible = False
		'
		'Text0
		'
		Me.Text0.AcceptsReturn = True
		Me.Text0.BackColor = System.Drawing.SystemColors.Window
		Me.Text0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Text0.ForeColor = System.Drawing.Color.Black
		Me.Text0.Location = New System.Drawing.Point(119, 335)
		Me.Text0.Margin = New System.Windows.Forms.Padding(4)
		Me.Text0.MaxLength = 0
		Me.Text0.Name = "Text0"
		Me.Text0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text0.Size = New System.Drawing.Size(501, 26)
		Me.Text0.TabIndex = 3
		Me.Text0.Text = "Text1"
		Me.Text0.Visible = False
		'
		'ModelsByCoil
		'
		Me.ModelsByCoil.DropDownHeight = 800
		Me.ModelsByCoil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ModelsByCoil.IntegralHeight = False
		Me.ModelsByCoil.ItemHeight = 16
		Me.ModelsByCoil.Items.AddRange(New Object() {"aaaaaaaaaaaa", "bbbbbbbbbbbbbb"})
		Me.ModelsByCoil.Location = New System.Drawing.Point(240, 425)
		Me.ModelsByCoil.Margin = New System.Windows.Forms.Padding(4)
		Me.ModelsByCoil.Name = "ModelsByCoil"
		Me.ModelsByCoil.Size = New System.Drawing.Size(147, 24)
		Me.ModelsByCoil.TabIndex = 44
		Me.ModelsByCoil.Visible = False
		'
		'MTO_ACCESSORIES
		'
		Me.MTO_ACCESSORIES.AllowDrop = True
		Me.MTO_ACCESSORIES.CheckOnClick = True
		Me.MTO_ACCESSORIES.ColumnWidth = 160
		Me.MTO_ACCESSORIES.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.MTO_ACCESSORIES.ForeColor = System.Drawing.Color.Black
		Me.MTO_ACCESSORIES.FormattingEnabled = True
		Me.MTO_ACCESSORIES.IntegralHeight = False
		Me.MTO_ACCESSORIES.Items.AddRange(New Object() {"Filtro G3 ", "Filtro F6 ", "Plenum"})
		Me.MTO_ACCESSORIES.Location = New System.Drawing.Point(12, 542)
		Me.MTO_ACCESSORIES.MultiColumn = True
		Me.MTO_ACCESSORIES.Name = "MTO_ACCESSORIES"
		Me.MTO_ACCESSORIES.Size = New System.Drawing.Size(512, 21)
		Me.MTO_ACCESSORIES.TabIndex = 45
		'
		'ExtPressVal
		'
		Me.ExtPressVal.AcceptsReturn = True
		Me.ExtPressVal.BackColor = System.Drawing.SystemColors.Window
		Me.ExtPressVal.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ExtPressVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.ExtPressVal.ForeColor = System.Drawing.Color.Black
		Me.ExtPressVal.Location = New System.Drawing.Point(194, 274)
		Me.ExtPressVal.Margin = New System.Windows.Forms.Padding(4)
		Me.ExtPressVal.MaxLength = 0
		Me.ExtPressVal.Name = "ExtPressVal"
		Me.ExtPressVal.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ExtPressVal.Size = New System.Drawing.Size(501, 26)
		Me.ExtPressVal.TabIndex = 46
		Me.ExtPressVal.Text = "ExtPressVal"
		Me.ExtPressVal.Visible = False
        '
        'CVP_ACCESSORIES
        '
        Me.CVP_ACCESSORIES.BackColor = System.Drawing.Color.White
        Me.CVP_ACCESSORIES.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CVP_ACCESSORIES.ForeColor = System.Drawing.Color.Black
        Me.CVP_ACCESSORIES.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
        Me.CVP_ACCESSORIES.Location = New System.Drawing.Point(613, 59)
        Me.CVP_ACCESSORIES.Name = "CVP_ACCESSORIES"
        Me.CVP_ACCESSORIES.Size = New System.Drawing.Size(237, 48)
        Me.CVP_ACCESSORIES.TabIndex = 47
        Me.CVP_ACCESSORIES.Visible = False
        '
        'CVP_pic_Combo
        '
        Me.CVP_pic_Combo.BackColor = System.Drawing.Color.White
        Me.CVP_pic_Combo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CVP_pic_Combo.Controls.Add(Me.CVP_BTN_DROPDOWN)
        Me.CVP_pic_Combo.Controls.Add(Me.CVP_LBL_COMBO)
        Me.CVP_pic_Combo.Cursor = System.Windows.Forms.Cursors.Default
        Me.CVP_pic_Combo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CVP_pic_Combo.Location = New System.Drawing.Point(613, 33)
        Me.CVP_pic_Combo.Name = "CVP_pic_Combo"
        Me.CVP_pic_Combo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CVP_pic_Combo.Size = New System.Drawing.Size(237, 25)
        Me.CVP_pic_Combo.TabIndex = 49
        Me.CVP_pic_Combo.TabStop = True
        '
        'CVP_BTN_DROPDOWN
        '
        Me.CVP_BTN_DROPDOWN.BackColor = System.Drawing.SystemColors.Control
        Me.CVP_BTN_DROPDOWN.Cursor = System.Windows.Forms.Cursors.Default
        Me.CVP_BTN_DROPDOWN.Dock = System.Windows.Forms.DockStyle.Right
        Me.CVP_BTN_DROPDOWN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CVP_BTN_DROPDOWN.Image = CType(resources.GetObject("CVP_BTN_DROPDOWN.Image"), System.Drawing.Image)
        Me.CVP_BTN_DROPDOWN.Location = New System.Drawing.Point(214, 0)
        Me.CVP_BTN_DROPDOWN.Name = "CVP_BTN_DROPDOWN"
        Me.CVP_BTN_DROPDOWN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CVP_BTN_DROPDOWN.Size = New System.Drawing.Size(19, 21)
        Me.CVP_BTN_DROPDOWN.TabIndex = 8
        Me.CVP_BTN_DROPDOWN.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CVP_BTN_DROPDOWN.UseVisualStyleBackColor = False
        Me.CVP_BTN_DROPDOWN.Visible = False
        '
        'CVP_LBL_COMBO
        '
        Me.CVP_LBL_COMBO.BackColor = System.Drawing.Color.White
        Me.CVP_LBL_COMBO.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CVP_LBL_COMBO.Cursor = System.Windows.Forms.Cursors.Default
        Me.CVP_LBL_COMBO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CVP_LBL_COMBO.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CVP_LBL_COMBO.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CVP_LBL_COMBO.Location = New System.Drawing.Point(0, 0)
        Me.CVP_LBL_COMBO.Name = "CVP_LBL_COMBO"
        Me.CVP_LBL_COMBO.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CVP_LBL_COMBO.Size = New System.Drawing.Size(233, 21)
        Me.CVP_LBL_COMBO.TabIndex = 7
        Me.CVP_LBL_COMBO.Visible = False
        '
        'AskMobil
        '
        Me.AcceptButton = Me.Cmd11
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Cmd12
        Me.ClientSize = New System.Drawing.Size(853, 575)
        Me.Controls.Add(Me.CVP_pic_Combo)
        Me.Controls.Add(Me.CVP_ACCESSORIES)
        Me.Controls.Add(Me.ExtPressVal)
        Me.Controls.Add(Me.MTO_ACCESSORIES)
        Me.Controls.Add(Me.ModelsByCoil)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Cmd12)
        Me.Controls.Add(Me.Cmd14)
        Me.Controls.Add(Me.Cmd11)
        Me.Controls.Add(Me.Text0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(77, 106)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "AskMobil"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ASK_MOBIL"
        Me.CVP_pic_Combo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ModelsByCoil As System.Windows.Forms.ComboBox
    Friend WithEvents MTO_ACCESSORIES As System.Windows.Forms.CheckedListBox
    Public WithEvents ExtPressVal As System.Windows.Forms.TextBox
    Friend WithEvents CVP_ACCESSORIES As System.Windows.Forms.CheckedListBox
    Public WithEvents CVP_pic_Combo As System.Windows.Forms.Panel
    Public WithEvents CVP_BTN_DROPDOWN As System.Windows.Forms.Button
    Public WithEvents CVP_LBL_COMBO As System.Windows.Forms.Label
    Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Cmd12 As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents Cmd14 As System.Windows.Forms.Button
    Public WithEvents Cmd11 As System.Windows.Forms.Button
    Public WithEvents Text0 As System.Windows.Forms.TextBox
#End Region
End Class
