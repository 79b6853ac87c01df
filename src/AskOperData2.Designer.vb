<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskOperData2
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.t1 = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd12 = New System.Windows.Forms.Button
        Me.Cmd11 = New System.Windows.Forms.Button
        Me.Cmd14 = New System.Windows.Forms.Button
        Me.CoilCalcMethod1 = New System.Windows.Forms.RadioButton
        Me.CoilCalcMethod2 = New System.Windows.Forms.RadioButton
        Me.FrameCoilCalcMethods = New System.Windows.Forms.GroupBox
        Me.FrameCoilCalcMethods.SuspendLayout()
        Me.SuspendLayout()
        '
        't1
        '
        Me.t1.AcceptsReturn = True
        Me.t1.BackColor = System.Drawing.SystemColors.Window
        Me.t1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.t1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.t1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.t1.Location = New System.Drawing.Point(83, 15)
        Me.t1.Margin = New System.Windows.Forms.Padding(4)
        Me.t1.MaxLength = 0
        Me.t1.Name = "t1"
        Me.t1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.t1.Size = New System.Drawing.Size(160, 26)
        Me.t1.TabIndex = 2
        Me.t1.TabStop = False
        Me.t1.Text = " t1"
        '
        'Cmd12
        '
        Me.Cmd12.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd12.Image = My.Resources.Resources.back_large
        Me.Cmd12.Location = New System.Drawing.Point(24, 140)
        Me.Cmd12.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd12.Name = "Cmd12"
        Me.Cmd12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd12.Size = New System.Drawing.Size(85, 47)
        Me.Cmd12.TabIndex = 9
        Me.Cmd12.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd12, "Back")
        Me.Cmd12.UseVisualStyleBackColor = False
        '
        'Cmd11
        '
        Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd11.Image = My.Resources.Resources.lc06300
        Me.Cmd11.Location = New System.Drawing.Point(152, 140)
        Me.Cmd11.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd11.Name = "Cmd11"
        Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd11.Size = New System.Drawing.Size(85, 47)
        Me.Cmd11.TabIndex = 8
        Me.Cmd11.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd11, "OK")
        Me.Cmd11.UseVisualStyleBackColor = False
        '
        'Cmd14
        '
        Me.Cmd14.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd14.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd14.Image = My.Resources.Resources.application_exit
        Me.Cmd14.Location = New System.Drawing.Point(280, 140)
        Me.Cmd14.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd14.Name = "Cmd14"
        Me.Cmd14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd14.Size = New System.Drawing.Size(85, 47)
        Me.Cmd14.TabIndex = 7
        Me.Cmd14.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd14, "Exit")
        Me.Cmd14.UseVisualStyleBackColor = False
        '
        'CoilCalcMethod1
        '
        Me.CoilCalcMethod1.AutoSize = True
        Me.CoilCalcMethod1.Location = New System.Drawing.Point(6, 15)
        Me.CoilCalcMethod1.Name = "CoilCalcMethod1"
        Me.CoilCalcMethod1.Size = New System.Drawing.Size(38, 21)
        Me.CoilCalcMethod1.TabIndex = 28
        Me.CoilCalcMethod1.TabStop = True
        Me.CoilCalcMethod1.Text = "1"
        Me.CoilCalcMethod1.UseVisualStyleBackColor = True
        '
        'CoilCalcMethod2
        '
        Me.CoilCalcMethod2.AutoSize = True
        Me.CoilCalcMethod2.Location = New System.Drawing.Point(46, 15)
        Me.CoilCalcMethod2.Name = "CoilCalcMethod2"
        Me.CoilCalcMethod2.Size = New System.Drawing.Size(38, 21)
        Me.CoilCalcMethod2.TabIndex = 29
        Me.CoilCalcMethod2.TabStop = True
        Me.CoilCalcMethod2.Text = "2"
        Me.CoilCalcMethod2.UseVisualStyleBackColor = True
        '
        'FrameCoilCalcMethods
        '
        Me.FrameCoilCalcMethods.Controls.Add(Me.CoilCalcMethod2)
        Me.FrameCoilCalcMethods.Controls.Add(Me.CoilCalcMethod1)
        Me.FrameCoilCalcMethods.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FrameCoilCalcMethods.Location = New System.Drawing.Point(390, 140)
        Me.FrameCoilCalcMethods.Name = "FrameCoilCalcMethods"
        Me.FrameCoilCalcMethods.Size = New System.Drawing.Size(84, 47)
        Me.FrameCoilCalcMethods.TabIndex = 10
        Me.FrameCoilCalcMethods.TabStop = False
        Me.FrameCoilCalcMethods.Text = "Coil Calc"
        '
        'AskOperData2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(885, 613)
        Me.Controls.Add(Me.FrameCoilCalcMethods)
        Me.Controls.Add(Me.Cmd12)
        Me.Controls.Add(Me.Cmd11)
        Me.Controls.Add(Me.Cmd14)
        Me.Controls.Add(Me.t1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "AskOperData2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form2"
        Me.FrameCoilCalcMethods.ResumeLayout(False)
        Me.FrameCoilCalcMethods.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents t1 As System.Windows.Forms.TextBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Cmd12 As System.Windows.Forms.Button
    Public WithEvents Cmd11 As System.Windows.Forms.Button
    Public WithEvents Cmd14 As System.Windows.Forms.Button
    Friend WithEvents FrameCoilCalcMethods As System.Windows.Forms.GroupBox
    Friend WithEvents CoilCalcMethod1 As System.Windows.Forms.RadioButton
    Friend WithEvents CoilCalcMethod2 As System.Windows.Forms.RadioButton
End Class
