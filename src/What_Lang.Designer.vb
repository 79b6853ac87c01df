<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class What_Lang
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
	Public WithEvents Cmd11 As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Lst As System.Windows.Forms.ListBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.Cmd11 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Lst = New System.Windows.Forms.ListBox
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Cmd11)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(8, 176)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(329, 57)
		Me.Frame2.TabIndex = 2
		Me.Frame2.TabStop = False
		Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
		Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cmd11.Image = Global.PELNEDOR.My.Resources.Resources.lc06300
		Me.Cmd11.Location = New System.Drawing.Point(271, 14)
		Me.Cmd11.Name = "Cmd11"
		Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cmd11.Size = New System.Drawing.Size(50, 37)
		Me.Cmd11.TabIndex = 3
		Me.Cmd11.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Cmd11, "OK")
		Me.Cmd11.UseVisualStyleBackColor = False
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Lst)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(8, 0)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(329, 177)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Lst.BackColor = System.Drawing.SystemColors.Window
		Me.Lst.Cursor = System.Windows.Forms.Cursors.Default
		Me.Lst.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Lst.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Lst.ItemHeight = 16
		Me.Lst.Location = New System.Drawing.Point(8, 16)
		Me.Lst.Name = "Lst"
		Me.Lst.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Lst.Size = New System.Drawing.Size(313, 148)
		Me.Lst.TabIndex = 1
		Me.AcceptButton = Me.Cmd11
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(346, 239)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(3, 29)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "What_Lang"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Form2"
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
