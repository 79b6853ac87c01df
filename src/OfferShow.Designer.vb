<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfferShow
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
  Public WithEvents T As System.Windows.Forms.RichTextBox
  Public WithEvents Frame0 As System.Windows.Forms.GroupBox
  Public WithEvents CmdEXIT As System.Windows.Forms.Button
  Public WithEvents CmdBACK As System.Windows.Forms.Button
  Public WithEvents Cmd_SAVE_AND_SHOW_RTF As System.Windows.Forms.Button
  Public WithEvents CmdSave As System.Windows.Forms.Button
  Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
  Public SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
  Public CommonDialog1Font As System.Windows.Forms.FontDialog
  Public CommonDialog1Color As System.Windows.Forms.ColorDialog
  Public CommonDialog1Print As System.Windows.Forms.PrintDialog
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd_WORD_EXPORT_INVISIB = New System.Windows.Forms.Button
        Me.Cmd_WORD_EXPORT_VISIB = New System.Windows.Forms.Button
        Me.CmdExportXLS = New System.Windows.Forms.Button
        Me.CmdInizio = New System.Windows.Forms.Button
        Me.CmdEXIT = New System.Windows.Forms.Button
        Me.CmdBACK = New System.Windows.Forms.Button
        Me.Cmd_SAVE_AND_SHOW_RTF = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        Me.CMD_PDF_VIEW = New System.Windows.Forms.Button
        Me.Cmd_PDF = New System.Windows.Forms.Button
        Me.ExcelDecimalSeparatorComma = New System.Windows.Forms.RadioButton
        Me.ExcelDecimalSeparatorPoint = New System.Windows.Forms.RadioButton
        Me.T = New System.Windows.Forms.RichTextBox
        Me.Frame0 = New System.Windows.Forms.GroupBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
        Me.Frame0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd_WORD_EXPORT_INVISIB
        '
        Me.Cmd_WORD_EXPORT_INVISIB.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Cmd_WORD_EXPORT_INVISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_INVISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_INVISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_INVISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_INVISIB.Image = My.Resources.Resources.word_print
        Me.Cmd_WORD_EXPORT_INVISIB.Location = New System.Drawing.Point(582, 14)
        Me.Cmd_WORD_EXPORT_INVISIB.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_WORD_EXPORT_INVISIB.Name = "Cmd_WORD_EXPORT_INVISIB"
        Me.Cmd_WORD_EXPORT_INVISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_INVISIB.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_WORD_EXPORT_INVISIB.TabIndex = 8
        Me.Cmd_WORD_EXPORT_INVISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_INVISIB, "Print by MS Word invisible")
        Me.Cmd_WORD_EXPORT_INVISIB.UseVisualStyleBackColor = False
        '
        'Cmd_WORD_EXPORT_VISIB
        '
        Me.Cmd_WORD_EXPORT_VISIB.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Cmd_WORD_EXPORT_VISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_VISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_VISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_VISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_VISIB.Image = My.Resources.Resources.word2
        Me.Cmd_WORD_EXPORT_VISIB.Location = New System.Drawing.Point(657, 14)
        Me.Cmd_WORD_EXPORT_VISIB.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_WORD_EXPORT_VISIB.Name = "Cmd_WORD_EXPORT_VISIB"
        Me.Cmd_WORD_EXPORT_VISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_VISIB.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_WORD_EXPORT_VISIB.TabIndex = 7
        Me.Cmd_WORD_EXPORT_VISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_VISIB, "Export DOC")
        Me.Cmd_WORD_EXPORT_VISIB.UseVisualStyleBackColor = False
        '
        'CmdExportXLS
        '
        Me.CmdExportXLS.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdExportXLS.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExportXLS.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExportXLS.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExportXLS.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdExportXLS.Image = My.Resources.Resources.excel2
        Me.CmdExportXLS.Location = New System.Drawing.Point(376, 14)
        Me.CmdExportXLS.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdExportXLS.Name = "CmdExportXLS"
        Me.CmdExportXLS.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExportXLS.Size = New System.Drawing.Size(46, 49)
        Me.CmdExportXLS.TabIndex = 6
        Me.CmdExportXLS.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdExportXLS, "Export XLS")
        Me.CmdExportXLS.UseVisualStyleBackColor = False
        '
        'CmdInizio
        '
        Me.CmdInizio.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdInizio.BackColor = System.Drawing.SystemColors.Control
        Me.CmdInizio.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdInizio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdInizio.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdInizio.Image = My.Resources.Resources.lc06303
        Me.CmdInizio.Location = New System.Drawing.Point(957, 14)
        Me.CmdInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdInizio.Name = "CmdInizio"
        Me.CmdInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdInizio.Size = New System.Drawing.Size(64, 49)
        Me.CmdInizio.TabIndex = 5
        Me.CmdInizio.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdInizio, "To beginning")
        Me.CmdInizio.UseVisualStyleBackColor = False
        '
        'CmdEXIT
        '
        Me.CmdEXIT.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdEXIT.BackColor = System.Drawing.SystemColors.Control
        Me.CmdEXIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdEXIT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdEXIT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdEXIT.Image = My.Resources.Resources.application_exit
        Me.CmdEXIT.Location = New System.Drawing.Point(807, 14)
        Me.CmdEXIT.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdEXIT.Name = "CmdEXIT"
        Me.CmdEXIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdEXIT.Size = New System.Drawing.Size(64, 49)
        Me.CmdEXIT.TabIndex = 4
        Me.CmdEXIT.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdEXIT, "EXIT")
        Me.CmdEXIT.UseVisualStyleBackColor = False
        '
        'CmdBACK
        '
        Me.CmdBACK.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdBACK.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBACK.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBACK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBACK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBACK.Image = My.Resources.Resources.back_large
        Me.CmdBACK.Location = New System.Drawing.Point(1032, 14)
        Me.CmdBACK.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdBACK.Name = "CmdBACK"
        Me.CmdBACK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBACK.Size = New System.Drawing.Size(64, 49)
        Me.CmdBACK.TabIndex = 3
        Me.CmdBACK.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdBACK, "BACK")
        Me.CmdBACK.UseVisualStyleBackColor = False
        '
        'Cmd_SAVE_AND_SHOW_RTF
        '
        Me.Cmd_SAVE_AND_SHOW_RTF.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.Cmd_SAVE_AND_SHOW_RTF.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_SAVE_AND_SHOW_RTF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_SAVE_AND_SHOW_RTF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_SAVE_AND_SHOW_RTF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_SAVE_AND_SHOW_RTF.Image = My.Resources.Resources.rtf
        Me.Cmd_SAVE_AND_SHOW_RTF.Location = New System.Drawing.Point(732, 14)
        Me.Cmd_SAVE_AND_SHOW_RTF.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_SAVE_AND_SHOW_RTF.Name = "Cmd_SAVE_AND_SHOW_RTF"
        Me.Cmd_SAVE_AND_SHOW_RTF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_SAVE_AND_SHOW_RTF.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_SAVE_AND_SHOW_RTF.TabIndex = 2
        Me.Cmd_SAVE_AND_SHOW_RTF.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_SAVE_AND_SHOW_RTF, "Export RTF")
        Me.Cmd_SAVE_AND_SHOW_RTF.UseVisualStyleBackColor = False
        '
        'CmdSave
        '
        Me.CmdSave.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.CmdSave.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSave.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdSave.ForeColor = System.Drawing.Color.Black
        Me.CmdSave.Image = My.Resources.Resources.lc_saveas
        Me.CmdSave.Location = New System.Drawing.Point(882, 14)
        Me.CmdSave.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSave.Size = New System.Drawing.Size(64, 49)
        Me.CmdSave.TabIndex = 1
        Me.CmdSave.TabStop = False
        Me.CmdSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.ToolTip1.SetToolTip(Me.CmdSave, "SAVE")
        Me.CmdSave.UseVisualStyleBackColor = False
        '
        'CMD_PDF_VIEW
        '
        Me.CMD_PDF_VIEW.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_PDF_VIEW.Cursor = System.Windows.Forms.Cursors.Default
        Me.CMD_PDF_VIEW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_PDF_VIEW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CMD_PDF_VIEW.Image = My.Resources.Resources.lc_exportdirecttopdf
        Me.CMD_PDF_VIEW.Location = New System.Drawing.Point(432, 14)
        Me.CMD_PDF_VIEW.Margin = New System.Windows.Forms.Padding(4)
        Me.CMD_PDF_VIEW.Name = "CMD_PDF_VIEW"
        Me.CMD_PDF_VIEW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CMD_PDF_VIEW.Size = New System.Drawing.Size(64, 49)
        Me.CMD_PDF_VIEW.TabIndex = 13
        Me.CMD_PDF_VIEW.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CMD_PDF_VIEW, "Export + view (pdf)")
        Me.CMD_PDF_VIEW.UseVisualStyleBackColor = False
        Me.CMD_PDF_VIEW.Visible = False
        '
        'Cmd_PDF
        '
        Me.Cmd_PDF.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_PDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_PDF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_PDF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_PDF.Image = My.Resources.Resources.lch_exportdirecttopdf
        Me.Cmd_PDF.Location = New System.Drawing.Point(507, 14)
        Me.Cmd_PDF.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_PDF.Name = "Cmd_PDF"
        Me.Cmd_PDF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_PDF.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_PDF.TabIndex = 12
        Me.Cmd_PDF.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_PDF, "Export (PDF)")
        Me.Cmd_PDF.UseVisualStyleBackColor = False
        Me.Cmd_PDF.Visible = False
        '
        'ExcelDecimalSeparatorComma
        '
        Me.ExcelDecimalSeparatorComma.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ExcelDecimalSeparatorComma.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ExcelDecimalSeparatorComma.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExcelDecimalSeparatorComma.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExcelDecimalSeparatorComma.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcelDecimalSeparatorComma.ForeColor = System.Drawing.Color.DarkRed
        Me.ExcelDecimalSeparatorComma.Location = New System.Drawing.Point(331, 14)
        Me.ExcelDecimalSeparatorComma.Margin = New System.Windows.Forms.Padding(0)
        Me.ExcelDecimalSeparatorComma.Name = "ExcelDecimalSeparatorComma"
        Me.ExcelDecimalSeparatorComma.Size = New System.Drawing.Size(22, 49)
        Me.ExcelDecimalSeparatorComma.TabIndex = 29
        Me.ExcelDecimalSeparatorComma.TabStop = True
        Me.ExcelDecimalSeparatorComma.Text = ","
        Me.ExcelDecimalSeparatorComma.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.ExcelDecimalSeparatorComma, ", = Excel Decimal Separator")
        Me.ExcelDecimalSeparatorComma.UseVisualStyleBackColor = False
        '
        'ExcelDecimalSeparatorPoint
        '
        Me.ExcelDecimalSeparatorPoint.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.CheckAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExcelDecimalSeparatorPoint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExcelDecimalSeparatorPoint.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExcelDecimalSeparatorPoint.ForeColor = System.Drawing.Color.DarkRed
        Me.ExcelDecimalSeparatorPoint.Location = New System.Drawing.Point(353, 14)
        Me.ExcelDecimalSeparatorPoint.Margin = New System.Windows.Forms.Padding(0)
        Me.ExcelDecimalSeparatorPoint.Name = "ExcelDecimalSeparatorPoint"
        Me.ExcelDecimalSeparatorPoint.Size = New System.Drawing.Size(23, 49)
        Me.ExcelDecimalSeparatorPoint.TabIndex = 28
        Me.ExcelDecimalSeparatorPoint.TabStop = True
        Me.ExcelDecimalSeparatorPoint.Text = "."
        Me.ExcelDecimalSeparatorPoint.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ToolTip1.SetToolTip(Me.ExcelDecimalSeparatorPoint, ". = Excel Decimal Separator")
        Me.ExcelDecimalSeparatorPoint.UseVisualStyleBackColor = False
        '
        'T
        '
        Me.T.AcceptsTab = True
        Me.T.BackColor = System.Drawing.Color.White
        Me.T.Dock = System.Windows.Forms.DockStyle.Fill
        Me.T.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T.Location = New System.Drawing.Point(0, 15)
        Me.T.Margin = New System.Windows.Forms.Padding(4)
        Me.T.Name = "T"
        Me.T.Size = New System.Drawing.Size(1102, 597)
        Me.T.TabIndex = 6
        Me.T.Text = "RichTextBox1"
        '
        'Frame0
        '
        Me.Frame0.BackColor = System.Drawing.SystemColors.Control
        Me.Frame0.Controls.Add(Me.T)
        Me.Frame0.Dock = System.Windows.Forms.DockStyle.Top
        Me.Frame0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame0.Location = New System.Drawing.Point(0, 0)
        Me.Frame0.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame0.Name = "Frame0"
        Me.Frame0.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame0.Size = New System.Drawing.Size(1102, 612)
        Me.Frame0.TabIndex = 5
        Me.Frame0.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ExcelDecimalSeparatorComma)
        Me.Frame1.Controls.Add(Me.ExcelDecimalSeparatorPoint)
        Me.Frame1.Controls.Add(Me.CMD_PDF_VIEW)
        Me.Frame1.Controls.Add(Me.Cmd_PDF)
        Me.Frame1.Controls.Add(Me.Cmd_WORD_EXPORT_INVISIB)
        Me.Frame1.Controls.Add(Me.Cmd_WORD_EXPORT_VISIB)
        Me.Frame1.Controls.Add(Me.CmdExportXLS)
        Me.Frame1.Controls.Add(Me.CmdInizio)
        Me.Frame1.Controls.Add(Me.CmdEXIT)
        Me.Frame1.Controls.Add(Me.CmdBACK)
        Me.Frame1.Controls.Add(Me.Cmd_SAVE_AND_SHOW_RTF)
        Me.Frame1.Controls.Add(Me.CmdSave)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 616)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1102, 70)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'OfferShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1102, 681)
        Me.Controls.Add(Me.Frame0)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(10, -6)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "OfferShow"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OfferShow "
        Me.Frame0.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CmdInizio As System.Windows.Forms.Button
  Public WithEvents CmdExportXLS As System.Windows.Forms.Button
  Public WithEvents Cmd_WORD_EXPORT_VISIB As System.Windows.Forms.Button
  Public WithEvents Cmd_WORD_EXPORT_INVISIB As System.Windows.Forms.Button
  Public WithEvents Frame1 As System.Windows.Forms.GroupBox
  Public WithEvents CMD_PDF_VIEW As System.Windows.Forms.Button
  Public WithEvents Cmd_PDF As System.Windows.Forms.Button
  Friend WithEvents ExcelDecimalSeparatorComma As System.Windows.Forms.RadioButton
  Friend WithEvents ExcelDecimalSeparatorPoint As System.Windows.Forms.RadioButton
#End Region
End Class
