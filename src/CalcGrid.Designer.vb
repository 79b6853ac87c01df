Partial Class CalcGrid
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcGrid))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdExcel = New System.Windows.Forms.Button
        Me.Cmd12 = New System.Windows.Forms.Button
        Me.Cmd11 = New System.Windows.Forms.Button
        Me.Cmd14 = New System.Windows.Forms.Button
        Me.CmdExport = New System.Windows.Forms.Button
        Me.printPreviewButton = New System.Windows.Forms.Button
        Me.Cmd_PDF = New System.Windows.Forms.Button
        Me.CMD_PDF_VIEW = New System.Windows.Forms.Button
        Me.Cmd_WORD_EXPORT_INVISIB = New System.Windows.Forms.Button
        Me.Cmd_WORD_EXPORT_VISIB = New System.Windows.Forms.Button
        Me.CmdClearAll = New System.Windows.Forms.Button
        Me.CmdSelectAll = New System.Windows.Forms.Button
        Me.GrupLinesByModel = New System.Windows.Forms.RadioButton
        Me.GrupLinesByFunction = New System.Windows.Forms.RadioButton
        Me.ORIEN_LANDSCAPE = New System.Windows.Forms.RadioButton
        Me.ORIEN_PORTRAIT = New System.Windows.Forms.RadioButton
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LblSort = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LblChecked = New System.Windows.Forms.Label
        Me.LblUnchecked = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.grd = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.Quant = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Code = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel
        Me.Frame2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdExcel
        '
        Me.CmdExcel.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExcel.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExcel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdExcel.Image = My.Resources.Resources.excel2
        Me.CmdExcel.Location = New System.Drawing.Point(717, 17)
        Me.CmdExcel.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdExcel.Name = "CmdExcel"
        Me.CmdExcel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExcel.Size = New System.Drawing.Size(64, 49)
        Me.CmdExcel.TabIndex = 8
        Me.CmdExcel.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdExcel, "Export (xls)")
        Me.CmdExcel.UseVisualStyleBackColor = False
        '
        'Cmd12
        '
        Me.Cmd12.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd12.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd12.Image = My.Resources.Resources.back_large
        Me.Cmd12.Location = New System.Drawing.Point(933, 17)
        Me.Cmd12.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd12.Name = "Cmd12"
        Me.Cmd12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd12.Size = New System.Drawing.Size(64, 49)
        Me.Cmd12.TabIndex = 7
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
        Me.Cmd11.Location = New System.Drawing.Point(1005, 17)
        Me.Cmd11.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd11.Name = "Cmd11"
        Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd11.Size = New System.Drawing.Size(64, 49)
        Me.Cmd11.TabIndex = 6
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
        Me.Cmd14.Location = New System.Drawing.Point(861, 17)
        Me.Cmd14.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd14.Name = "Cmd14"
        Me.Cmd14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd14.Size = New System.Drawing.Size(64, 49)
        Me.Cmd14.TabIndex = 5
        Me.Cmd14.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd14, "Exit")
        Me.Cmd14.UseVisualStyleBackColor = False
        '
        'CmdExport
        '
        Me.CmdExport.BackColor = System.Drawing.SystemColors.Control
        Me.CmdExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdExport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdExport.Image = My.Resources.Resources.TXT
        Me.CmdExport.Location = New System.Drawing.Point(789, 17)
        Me.CmdExport.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdExport.Name = "CmdExport"
        Me.CmdExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdExport.Size = New System.Drawing.Size(64, 49)
        Me.CmdExport.TabIndex = 3
        Me.CmdExport.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdExport, "Export (txt)")
        Me.CmdExport.UseVisualStyleBackColor = False
        '
        'printPreviewButton
        '
        Me.printPreviewButton.BackColor = System.Drawing.SystemColors.Control
        Me.printPreviewButton.Cursor = System.Windows.Forms.Cursors.Default
        Me.printPreviewButton.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.printPreviewButton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.printPreviewButton.Image = My.Resources.Resources.lc_print
        Me.printPreviewButton.Location = New System.Drawing.Point(645, 17)
        Me.printPreviewButton.Margin = New System.Windows.Forms.Padding(4)
        Me.printPreviewButton.Name = "printPreviewButton"
        Me.printPreviewButton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.printPreviewButton.Size = New System.Drawing.Size(64, 49)
        Me.printPreviewButton.TabIndex = 9
        Me.printPreviewButton.TabStop = False
        Me.ToolTip1.SetToolTip(Me.printPreviewButton, "Print")
        Me.printPreviewButton.UseVisualStyleBackColor = False
        '
        'Cmd_PDF
        '
        Me.Cmd_PDF.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_PDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_PDF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_PDF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_PDF.Image = My.Resources.Resources.lch_exportdirecttopdf
        Me.Cmd_PDF.Location = New System.Drawing.Point(573, 17)
        Me.Cmd_PDF.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_PDF.Name = "Cmd_PDF"
        Me.Cmd_PDF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_PDF.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_PDF.TabIndex = 10
        Me.Cmd_PDF.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_PDF, "Export (PDF)")
        Me.Cmd_PDF.UseVisualStyleBackColor = False
        '
        'CMD_PDF_VIEW
        '
        Me.CMD_PDF_VIEW.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_PDF_VIEW.Cursor = System.Windows.Forms.Cursors.Default
        Me.CMD_PDF_VIEW.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMD_PDF_VIEW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CMD_PDF_VIEW.Image = My.Resources.Resources.lc_exportdirecttopdf
        Me.CMD_PDF_VIEW.Location = New System.Drawing.Point(501, 17)
        Me.CMD_PDF_VIEW.Margin = New System.Windows.Forms.Padding(4)
        Me.CMD_PDF_VIEW.Name = "CMD_PDF_VIEW"
        Me.CMD_PDF_VIEW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CMD_PDF_VIEW.Size = New System.Drawing.Size(64, 49)
        Me.CMD_PDF_VIEW.TabIndex = 11
        Me.CMD_PDF_VIEW.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CMD_PDF_VIEW, "Export + view (pdf)")
        Me.CMD_PDF_VIEW.UseVisualStyleBackColor = False
        '
        'Cmd_WORD_EXPORT_INVISIB
        '
        Me.Cmd_WORD_EXPORT_INVISIB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_WORD_EXPORT_INVISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_INVISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_INVISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_INVISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_INVISIB.Image = My.Resources.Resources.word_print
        Me.Cmd_WORD_EXPORT_INVISIB.Location = New System.Drawing.Point(357, 17)
        Me.Cmd_WORD_EXPORT_INVISIB.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_WORD_EXPORT_INVISIB.Name = "Cmd_WORD_EXPORT_INVISIB"
        Me.Cmd_WORD_EXPORT_INVISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_INVISIB.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_WORD_EXPORT_INVISIB.TabIndex = 13
        Me.Cmd_WORD_EXPORT_INVISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_INVISIB, "Print by MS Word invisible")
        Me.Cmd_WORD_EXPORT_INVISIB.UseVisualStyleBackColor = False
        '
        'Cmd_WORD_EXPORT_VISIB
        '
        Me.Cmd_WORD_EXPORT_VISIB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_WORD_EXPORT_VISIB.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_WORD_EXPORT_VISIB.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_WORD_EXPORT_VISIB.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd_WORD_EXPORT_VISIB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_WORD_EXPORT_VISIB.Image = My.Resources.Resources.word2
        Me.Cmd_WORD_EXPORT_VISIB.Location = New System.Drawing.Point(429, 17)
        Me.Cmd_WORD_EXPORT_VISIB.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd_WORD_EXPORT_VISIB.Name = "Cmd_WORD_EXPORT_VISIB"
        Me.Cmd_WORD_EXPORT_VISIB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_WORD_EXPORT_VISIB.Size = New System.Drawing.Size(64, 49)
        Me.Cmd_WORD_EXPORT_VISIB.TabIndex = 12
        Me.Cmd_WORD_EXPORT_VISIB.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Cmd_WORD_EXPORT_VISIB, "Export DOC")
        Me.Cmd_WORD_EXPORT_VISIB.UseVisualStyleBackColor = False
        '
        'CmdClearAll
        '
        Me.CmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClearAll.Image = My.Resources.Resources.ClearAll
        Me.CmdClearAll.Location = New System.Drawing.Point(158, 16)
        Me.CmdClearAll.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdClearAll.Name = "CmdClearAll"
        Me.CmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClearAll.Size = New System.Drawing.Size(64, 49)
        Me.CmdClearAll.TabIndex = 24
        Me.CmdClearAll.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdClearAll, "Clear All Selected ")
        Me.CmdClearAll.UseVisualStyleBackColor = False
        Me.CmdClearAll.Visible = False
        '
        'CmdSelectAll
        '
        Me.CmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSelectAll.Image = My.Resources.Resources.Select_all
        Me.CmdSelectAll.Location = New System.Drawing.Point(86, 16)
        Me.CmdSelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.CmdSelectAll.Name = "CmdSelectAll"
        Me.CmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSelectAll.Size = New System.Drawing.Size(64, 49)
        Me.CmdSelectAll.TabIndex = 25
        Me.CmdSelectAll.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdSelectAll, "Select all")
        Me.CmdSelectAll.UseVisualStyleBackColor = False
        Me.CmdSelectAll.Visible = False
        '
        'GrupLinesByModel
        '
        Me.GrupLinesByModel.Image = My.Resources.Resources.linee2
        Me.GrupLinesByModel.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.GrupLinesByModel.Location = New System.Drawing.Point(6, 39)
        Me.GrupLinesByModel.Name = "GrupLinesByModel"
        Me.GrupLinesByModel.Size = New System.Drawing.Size(42, 32)
        Me.GrupLinesByModel.TabIndex = 29
        Me.GrupLinesByModel.TabStop = True
        Me.ToolTip1.SetToolTip(Me.GrupLinesByModel, "Group Lines By Model")
        Me.GrupLinesByModel.UseVisualStyleBackColor = True
        '
        'GrupLinesByFunction
        '
        Me.GrupLinesByFunction.Image = My.Resources.Resources.linee1
        Me.GrupLinesByFunction.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.GrupLinesByFunction.Location = New System.Drawing.Point(6, 12)
        Me.GrupLinesByFunction.Name = "GrupLinesByFunction"
        Me.GrupLinesByFunction.Size = New System.Drawing.Size(42, 32)
        Me.GrupLinesByFunction.TabIndex = 28
        Me.GrupLinesByFunction.TabStop = True
        Me.ToolTip1.SetToolTip(Me.GrupLinesByFunction, "Group Lines By Function")
        Me.GrupLinesByFunction.UseVisualStyleBackColor = True
        '
        'ORIEN_LANDSCAPE
        '
        Me.ORIEN_LANDSCAPE.Image = My.Resources.Resources.orien_landscape
        Me.ORIEN_LANDSCAPE.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ORIEN_LANDSCAPE.Location = New System.Drawing.Point(6, 10)
        Me.ORIEN_LANDSCAPE.Name = "ORIEN_LANDSCAPE"
        Me.ORIEN_LANDSCAPE.Size = New System.Drawing.Size(46, 33)
        Me.ORIEN_LANDSCAPE.TabIndex = 29
        Me.ORIEN_LANDSCAPE.TabStop = True
        Me.ToolTip1.SetToolTip(Me.ORIEN_LANDSCAPE, "Page orientation: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "horizontal")
        Me.ORIEN_LANDSCAPE.UseVisualStyleBackColor = True
        '
        'ORIEN_PORTRAIT
        '
        Me.ORIEN_PORTRAIT.Image = My.Resources.Resources.orien_portrait
        Me.ORIEN_PORTRAIT.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.ORIEN_PORTRAIT.Location = New System.Drawing.Point(6, 38)
        Me.ORIEN_PORTRAIT.Name = "ORIEN_PORTRAIT"
        Me.ORIEN_PORTRAIT.Size = New System.Drawing.Size(49, 32)
        Me.ORIEN_PORTRAIT.TabIndex = 28
        Me.ORIEN_PORTRAIT.TabStop = True
        Me.ToolTip1.SetToolTip(Me.ORIEN_PORTRAIT, "Page orientation: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Vertical")
        Me.ORIEN_PORTRAIT.UseVisualStyleBackColor = True
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.GroupBox2)
        Me.Frame2.Controls.Add(Me.LblSort)
        Me.Frame2.Controls.Add(Me.GroupBox1)
        Me.Frame2.Controls.Add(Me.CmdSelectAll)
        Me.Frame2.Controls.Add(Me.CmdClearAll)
        Me.Frame2.Controls.Add(Me.LblChecked)
        Me.Frame2.Controls.Add(Me.LblUnchecked)
        Me.Frame2.Controls.Add(Me.Cmd_WORD_EXPORT_INVISIB)
        Me.Frame2.Controls.Add(Me.Cmd_WORD_EXPORT_VISIB)
        Me.Frame2.Controls.Add(Me.CMD_PDF_VIEW)
        Me.Frame2.Controls.Add(Me.Cmd_PDF)
        Me.Frame2.Controls.Add(Me.printPreviewButton)
        Me.Frame2.Controls.Add(Me.CmdExcel)
        Me.Frame2.Controls.Add(Me.Cmd12)
        Me.Frame2.Controls.Add(Me.Cmd11)
        Me.Frame2.Controls.Add(Me.Cmd14)
        Me.Frame2.Controls.Add(Me.CmdExport)
        Me.Frame2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(8, 562)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1079, 70)
        Me.Frame2.TabIndex = 2
        Me.Frame2.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ORIEN_PORTRAIT)
        Me.GroupBox2.Controls.Add(Me.ORIEN_LANDSCAPE)
        Me.GroupBox2.Location = New System.Drawing.Point(287, 1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(59, 69)
        Me.GroupBox2.TabIndex = 29
        Me.GroupBox2.TabStop = False
        '
        'LblSort
        '
        Me.LblSort.Image = CType(resources.GetObject("LblSort.Image"), System.Drawing.Image)
        Me.LblSort.Location = New System.Drawing.Point(-4, 43)
        Me.LblSort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblSort.Name = "LblSort"
        Me.LblSort.Size = New System.Drawing.Size(39, 32)
        Me.LblSort.TabIndex = 29
        Me.LblSort.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GrupLinesByModel)
        Me.GroupBox1.Controls.Add(Me.GrupLinesByFunction)
        Me.GroupBox1.Location = New System.Drawing.Point(229, 1)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(52, 69)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'LblChecked
        '
        Me.LblChecked.Image = My.Resources.Resources.apply
        Me.LblChecked.Location = New System.Drawing.Point(4, 0)
        Me.LblChecked.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblChecked.Name = "LblChecked"
        Me.LblChecked.Size = New System.Drawing.Size(31, 23)
        Me.LblChecked.TabIndex = 23
        Me.LblChecked.Visible = False
        '
        'LblUnchecked
        '
        Me.LblUnchecked.Image = My.Resources.Resources.b_drop
        Me.LblUnchecked.Location = New System.Drawing.Point(-4, 23)
        Me.LblUnchecked.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblUnchecked.Name = "LblUnchecked"
        Me.LblUnchecked.Size = New System.Drawing.Size(39, 16)
        Me.LblUnchecked.TabIndex = 22
        Me.LblUnchecked.Visible = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.grd)
        Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 15)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1079, 540)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        '
        'grd
        '
        Me.grd.AllowUserToAddRows = False
        Me.grd.AllowUserToDeleteRows = False
        Me.grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Quant, Me.Code, Me.Descr})
        Me.grd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grd.Location = New System.Drawing.Point(0, 19)
        Me.grd.Margin = New System.Windows.Forms.Padding(4)
        Me.grd.Name = "grd"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grd.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.grd.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grd.RowTemplate.Height = 24
        Me.grd.Size = New System.Drawing.Size(1079, 521)
        Me.grd.TabIndex = 1
        '
        'Column1
        '
        Me.Column1.FillWeight = 0.6656961!
        Me.Column1.HeaderText = "Select"
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.ToolTipText = "Click to select accessory"
        Me.Column1.Width = 5
        '
        'Quant
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Format = "0"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.Quant.DefaultCellStyle = DataGridViewCellStyle5
        Me.Quant.FillWeight = 0.6656961!
        Me.Quant.HeaderText = "Quant"
        Me.Quant.MaxInputLength = 3
        Me.Quant.Name = "Quant"
        Me.Quant.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Quant.ToolTipText = "Input num. of pieces"
        Me.Quant.Width = 6
        '
        'Code
        '
        Me.Code.HeaderText = "Code"
        Me.Code.Name = "Code"
        Me.Code.ReadOnly = True
        Me.Code.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Code.Width = 821
        '
        'Descr
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.Descr.DefaultCellStyle = DataGridViewCellStyle6
        Me.Descr.FillWeight = 24.89703!
        Me.Descr.HeaderText = "Descr"
        Me.Descr.Name = "Descr"
        Me.Descr.ReadOnly = True
        Me.Descr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Descr.Width = 204
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 629)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1095, 25)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(163, 20)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'CalcGrid
        '
        Me.AcceptButton = Me.Cmd11
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1095, 654)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "CalcGrid"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalcGrid"
        Me.Frame2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
