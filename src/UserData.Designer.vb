<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserData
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
    'Può essere modificata in Progettazione Window Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Cmd11 = New System.Windows.Forms.Button
        Me.Frame12 = New System.Windows.Forms.GroupBox
        Me.CheckBox12D = New System.Windows.Forms.CheckBox
        Me.Label12D = New System.Windows.Forms.Label
        Me.ListBox12C = New System.Windows.Forms.ComboBox
        Me.Label12C = New System.Windows.Forms.Label
        Me.CheckBox12B = New System.Windows.Forms.CheckBox
        Me.Label12B = New System.Windows.Forms.Label
        Me.ListBox12A = New System.Windows.Forms.ComboBox
        Me.Label12A = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label13 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox0 = New System.Windows.Forms.TextBox
        Me.Label0 = New System.Windows.Forms.Label
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.TXT_Decimal_Sep = New System.Windows.Forms.Label
        Me.lst_ExcelDecimalSeparator = New System.Windows.Forms.ComboBox
        Me.Frame12.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd11
        '
        Me.Cmd11.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmd11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd11.Image = My.Resources.Resources.lc06300
        Me.Cmd11.Location = New System.Drawing.Point(884, 533)
        Me.Cmd11.Margin = New System.Windows.Forms.Padding(4)
        Me.Cmd11.Name = "Cmd11"
        Me.Cmd11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd11.Size = New System.Drawing.Size(85, 47)
        Me.Cmd11.TabIndex = 6
        Me.Cmd11.TabStop = False
        Me.Cmd11.UseVisualStyleBackColor = False
        '
        'Frame12
        '
        Me.Frame12.BackColor = System.Drawing.SystemColors.Control
        Me.Frame12.Controls.Add(Me.lst_ExcelDecimalSeparator)
        Me.Frame12.Controls.Add(Me.TXT_Decimal_Sep)
        Me.Frame12.Controls.Add(Me.CheckBox12D)
        Me.Frame12.Controls.Add(Me.Label12D)
        Me.Frame12.Controls.Add(Me.ListBox12C)
        Me.Frame12.Controls.Add(Me.Label12C)
        Me.Frame12.Controls.Add(Me.CheckBox12B)
        Me.Frame12.Controls.Add(Me.Label12B)
        Me.Frame12.Controls.Add(Me.ListBox12A)
        Me.Frame12.Controls.Add(Me.Label12A)
        Me.Frame12.Controls.Add(Me.Cmd11)
        Me.Frame12.Controls.Add(Me.Button1)
        Me.Frame12.Controls.Add(Me.Label13)
        Me.Frame12.Controls.Add(Me.TextBox12)
        Me.Frame12.Controls.Add(Me.Label12)
        Me.Frame12.Controls.Add(Me.TextBox11)
        Me.Frame12.Controls.Add(Me.TextBox10)
        Me.Frame12.Controls.Add(Me.TextBox9)
        Me.Frame12.Controls.Add(Me.TextBox8)
        Me.Frame12.Controls.Add(Me.TextBox7)
        Me.Frame12.Controls.Add(Me.TextBox6)
        Me.Frame12.Controls.Add(Me.TextBox5)
        Me.Frame12.Controls.Add(Me.TextBox4)
        Me.Frame12.Controls.Add(Me.TextBox3)
        Me.Frame12.Controls.Add(Me.TextBox2)
        Me.Frame12.Controls.Add(Me.TextBox1)
        Me.Frame12.Controls.Add(Me.Label11)
        Me.Frame12.Controls.Add(Me.Label10)
        Me.Frame12.Controls.Add(Me.Label9)
        Me.Frame12.Controls.Add(Me.Label8)
        Me.Frame12.Controls.Add(Me.Label7)
        Me.Frame12.Controls.Add(Me.Label6)
        Me.Frame12.Controls.Add(Me.Label5)
        Me.Frame12.Controls.Add(Me.Label4)
        Me.Frame12.Controls.Add(Me.Label3)
        Me.Frame12.Controls.Add(Me.Label2)
        Me.Frame12.Controls.Add(Me.Label1)
        Me.Frame12.Controls.Add(Me.TextBox0)
        Me.Frame12.Controls.Add(Me.Label0)
        Me.Frame12.Controls.Add(Me.TextBox14)
        Me.Frame12.Controls.Add(Me.Label14)
        Me.Frame12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame12.Location = New System.Drawing.Point(16, -1)
        Me.Frame12.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame12.Name = "Frame12"
        Me.Frame12.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame12.Size = New System.Drawing.Size(980, 587)
        Me.Frame12.TabIndex = 12
        Me.Frame12.TabStop = False
        '
        'CheckBox12D
        '
        Me.CheckBox12D.AutoSize = True
        Me.CheckBox12D.Location = New System.Drawing.Point(409, 506)
        Me.CheckBox12D.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox12D.Name = "CheckBox12D"
        Me.CheckBox12D.Size = New System.Drawing.Size(18, 17)
        Me.CheckBox12D.TabIndex = 39
        Me.CheckBox12D.UseVisualStyleBackColor = True
        '
        'Label12D
        '
        Me.Label12D.BackColor = System.Drawing.SystemColors.Control
        Me.Label12D.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12D.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12D.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12D.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12D.Location = New System.Drawing.Point(5, 497)
        Me.Label12D.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12D.Name = "Label12D"
        Me.Label12D.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12D.Size = New System.Drawing.Size(433, 32)
        Me.Label12D.TabIndex = 38
        Me.Label12D.Text = "TYPE-2 excel export"
        Me.Label12D.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListBox12C
        '
        Me.ListBox12C.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListBox12C.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox12C.FormattingEnabled = True
        Me.ListBox12C.Location = New System.Drawing.Point(837, 468)
        Me.ListBox12C.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox12C.Name = "ListBox12C"
        Me.ListBox12C.Size = New System.Drawing.Size(131, 28)
        Me.ListBox12C.TabIndex = 37
        '
        'Label12C
        '
        Me.Label12C.BackColor = System.Drawing.SystemColors.Control
        Me.Label12C.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12C.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12C.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12C.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12C.Location = New System.Drawing.Point(440, 465)
        Me.Label12C.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12C.Name = "Label12C"
        Me.Label12C.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12C.Size = New System.Drawing.Size(536, 32)
        Me.Label12C.TabIndex = 36
        Me.Label12C.Text = "TOLERANCE"
        Me.Label12C.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox12B
        '
        Me.CheckBox12B.AutoSize = True
        Me.CheckBox12B.Location = New System.Drawing.Point(409, 473)
        Me.CheckBox12B.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox12B.Name = "CheckBox12B"
        Me.CheckBox12B.Size = New System.Drawing.Size(18, 17)
        Me.CheckBox12B.TabIndex = 35
        Me.CheckBox12B.UseVisualStyleBackColor = True
        '
        'Label12B
        '
        Me.Label12B.BackColor = System.Drawing.SystemColors.Control
        Me.Label12B.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12B.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12B.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12B.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12B.Location = New System.Drawing.Point(5, 465)
        Me.Label12B.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12B.Name = "Label12B"
        Me.Label12B.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12B.Size = New System.Drawing.Size(433, 32)
        Me.Label12B.TabIndex = 34
        Me.Label12B.Text = "Include user data"
        Me.Label12B.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListBox12A
        '
        Me.ListBox12A.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListBox12A.DropDownWidth = 300
        Me.ListBox12A.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBox12A.FormattingEnabled = True
        Me.ListBox12A.Location = New System.Drawing.Point(246, 436)
        Me.ListBox12A.Margin = New System.Windows.Forms.Padding(4)
        Me.ListBox12A.Name = "ListBox12A"
        Me.ListBox12A.Size = New System.Drawing.Size(186, 28)
        Me.ListBox12A.TabIndex = 33
        '
        'Label12A
        '
        Me.Label12A.BackColor = System.Drawing.SystemColors.Control
        Me.Label12A.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12A.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12A.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12A.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12A.Location = New System.Drawing.Point(5, 433)
        Me.Label12A.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12A.Name = "Label12A"
        Me.Label12A.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12A.Size = New System.Drawing.Size(433, 32)
        Me.Label12A.TabIndex = 32
        Me.Label12A.Text = "Excel language"
        Me.Label12A.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button1
        '
        Me.Button1.Image = My.Resources.Resources.cartella
        Me.Button1.Location = New System.Drawing.Point(384, 401)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(48, 33)
        Me.Button1.TabIndex = 7
        Me.Button1.TabStop = False
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(440, 497)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(528, 32)
        Me.Label13.TabIndex = 31
        Me.Label13.Text = "l13"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox12
        '
        Me.TextBox12.AcceptsReturn = True
        Me.TextBox12.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox12.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox12.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox12.Location = New System.Drawing.Point(440, 406)
        Me.TextBox12.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox12.MaxLength = 0
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox12.Size = New System.Drawing.Size(528, 26)
        Me.TextBox12.TabIndex = 30
        Me.TextBox12.Text = " t10"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(5, 401)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(971, 32)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "archivio"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox11
        '
        Me.TextBox11.AcceptsReturn = True
        Me.TextBox11.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox11.Location = New System.Drawing.Point(440, 374)
        Me.TextBox11.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox11.MaxLength = 0
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox11.Size = New System.Drawing.Size(528, 26)
        Me.TextBox11.TabIndex = 28
        Me.TextBox11.Text = " t10"
        '
        'TextBox10
        '
        Me.TextBox10.AcceptsReturn = True
        Me.TextBox10.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox10.Location = New System.Drawing.Point(440, 342)
        Me.TextBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox10.MaxLength = 0
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox10.Size = New System.Drawing.Size(528, 26)
        Me.TextBox10.TabIndex = 27
        Me.TextBox10.Text = " t10"
        '
        'TextBox9
        '
        Me.TextBox9.AcceptsReturn = True
        Me.TextBox9.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox9.Location = New System.Drawing.Point(440, 310)
        Me.TextBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox9.MaxLength = 0
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox9.Size = New System.Drawing.Size(528, 26)
        Me.TextBox9.TabIndex = 26
        Me.TextBox9.Text = " t10"
        '
        'TextBox8
        '
        Me.TextBox8.AcceptsReturn = True
        Me.TextBox8.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox8.Location = New System.Drawing.Point(440, 278)
        Me.TextBox8.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox8.MaxLength = 0
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox8.Size = New System.Drawing.Size(528, 26)
        Me.TextBox8.TabIndex = 25
        Me.TextBox8.Text = " t10"
        '
        'TextBox7
        '
        Me.TextBox7.AcceptsReturn = True
        Me.TextBox7.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox7.Location = New System.Drawing.Point(440, 245)
        Me.TextBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox7.MaxLength = 0
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox7.Size = New System.Drawing.Size(528, 26)
        Me.TextBox7.TabIndex = 24
        Me.TextBox7.Text = " t10"
        '
        'TextBox6
        '
        Me.TextBox6.AcceptsReturn = True
        Me.TextBox6.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox6.Location = New System.Drawing.Point(440, 214)
        Me.TextBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox6.MaxLength = 0
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox6.Size = New System.Drawing.Size(528, 26)
        Me.TextBox6.TabIndex = 23
        Me.TextBox6.Text = " t10"
        '
        'TextBox5
        '
        Me.TextBox5.AcceptsReturn = True
        Me.TextBox5.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox5.Location = New System.Drawing.Point(440, 182)
        Me.TextBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox5.MaxLength = 0
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox5.Size = New System.Drawing.Size(528, 26)
        Me.TextBox5.TabIndex = 22
        Me.TextBox5.Text = " t10"
        '
        'TextBox4
        '
        Me.TextBox4.AcceptsReturn = True
        Me.TextBox4.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox4.Location = New System.Drawing.Point(440, 150)
        Me.TextBox4.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox4.MaxLength = 0
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox4.Size = New System.Drawing.Size(528, 26)
        Me.TextBox4.TabIndex = 21
        Me.TextBox4.Text = " t10"
        '
        'TextBox3
        '
        Me.TextBox3.AcceptsReturn = True
        Me.TextBox3.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox3.Location = New System.Drawing.Point(440, 118)
        Me.TextBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox3.MaxLength = 0
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox3.Size = New System.Drawing.Size(528, 26)
        Me.TextBox3.TabIndex = 20
        Me.TextBox3.Text = " t10"
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox2.Location = New System.Drawing.Point(440, 86)
        Me.TextBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox2.MaxLength = 0
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox2.Size = New System.Drawing.Size(528, 26)
        Me.TextBox2.TabIndex = 19
        Me.TextBox2.Text = " t10"
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(440, 54)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(528, 26)
        Me.TextBox1.TabIndex = 18
        Me.TextBox1.Text = " t10"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(5, 369)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(971, 32)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "agenzia"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(5, 337)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(971, 32)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "email"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(5, 305)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(971, 32)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "fax"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(5, 273)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(971, 32)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "telefono"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(5, 241)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(971, 32)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "stato"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(5, 209)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(971, 32)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "provincia"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(5, 177)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(971, 32)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "città"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(5, 145)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(971, 32)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "CAP"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(5, 113)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(971, 32)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "indiriz."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(5, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(971, 32)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "società"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 49)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(971, 32)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "cognome"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox0
        '
        Me.TextBox0.AcceptsReturn = True
        Me.TextBox0.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox0.Location = New System.Drawing.Point(440, 21)
        Me.TextBox0.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox0.MaxLength = 0
        Me.TextBox0.Name = "TextBox0"
        Me.TextBox0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox0.Size = New System.Drawing.Size(528, 26)
        Me.TextBox0.TabIndex = 6
        Me.TextBox0.Text = " t10"
        '
        'Label0
        '
        Me.Label0.BackColor = System.Drawing.SystemColors.Control
        Me.Label0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label0.Location = New System.Drawing.Point(5, 16)
        Me.Label0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label0.Name = "Label0"
        Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label0.Size = New System.Drawing.Size(971, 32)
        Me.Label0.TabIndex = 5
        Me.Label0.Text = "nome"
        Me.Label0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox14
        '
        Me.TextBox14.AcceptsReturn = True
        Me.TextBox14.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox14.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox14.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox14.Location = New System.Drawing.Point(440, 534)
        Me.TextBox14.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox14.MaxLength = 0
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox14.Size = New System.Drawing.Size(240, 26)
        Me.TextBox14.TabIndex = 4
        Me.TextBox14.Text = " t1"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(5, 529)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(691, 32)
        Me.Label14.TabIndex = 1
        Me.Label14.Text = "Codice utente "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXT_Decimal_Sep
        '
        Me.TXT_Decimal_Sep.BackColor = System.Drawing.SystemColors.Control
        Me.TXT_Decimal_Sep.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TXT_Decimal_Sep.Cursor = System.Windows.Forms.Cursors.Default
        Me.TXT_Decimal_Sep.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TXT_Decimal_Sep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TXT_Decimal_Sep.Location = New System.Drawing.Point(441, 432)
        Me.TXT_Decimal_Sep.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.TXT_Decimal_Sep.Name = "TXT_Decimal_Sep"
        Me.TXT_Decimal_Sep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TXT_Decimal_Sep.Size = New System.Drawing.Size(535, 32)
        Me.TXT_Decimal_Sep.TabIndex = 41
        Me.TXT_Decimal_Sep.Text = "TXT_Decimal_Sep"
        Me.TXT_Decimal_Sep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lst_ExcelDecimalSeparator
        '
        Me.lst_ExcelDecimalSeparator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lst_ExcelDecimalSeparator.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_ExcelDecimalSeparator.FormattingEnabled = True
        Me.lst_ExcelDecimalSeparator.Items.AddRange(New Object() {"Comma [ , ]", "Point [ . ]"})
        Me.lst_ExcelDecimalSeparator.Location = New System.Drawing.Point(837, 436)
        Me.lst_ExcelDecimalSeparator.Margin = New System.Windows.Forms.Padding(4)
        Me.lst_ExcelDecimalSeparator.Name = "lst_ExcelDecimalSeparator"
        Me.lst_ExcelDecimalSeparator.Size = New System.Drawing.Size(131, 28)
        Me.lst_ExcelDecimalSeparator.TabIndex = 42
        '
        'UserData
        '
        Me.AcceptButton = Me.Cmd11
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1012, 590)
        Me.Controls.Add(Me.Frame12)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "UserData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "UserData"
        Me.Frame12.ResumeLayout(False)
        Me.Frame12.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Cmd11 As System.Windows.Forms.Button
    Public WithEvents Frame12 As System.Windows.Forms.GroupBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents TextBox14 As System.Windows.Forms.TextBox
    Public WithEvents TextBox0 As System.Windows.Forms.TextBox
    Public WithEvents Label0 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents TextBox11 As System.Windows.Forms.TextBox
    Public WithEvents TextBox10 As System.Windows.Forms.TextBox
    Public WithEvents TextBox9 As System.Windows.Forms.TextBox
    Public WithEvents TextBox8 As System.Windows.Forms.TextBox
    Public WithEvents TextBox7 As System.Windows.Forms.TextBox
    Public WithEvents TextBox6 As System.Windows.Forms.TextBox
    Public WithEvents TextBox5 As System.Windows.Forms.TextBox
    Public WithEvents TextBox4 As System.Windows.Forms.TextBox
    Public WithEvents TextBox3 As System.Windows.Forms.TextBox
    Public WithEvents TextBox2 As System.Windows.Forms.TextBox
    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents TextBox12 As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Label12A As System.Windows.Forms.Label
    Friend WithEvents ListBox12A As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox12B As System.Windows.Forms.CheckBox
    Public WithEvents Label12B As System.Windows.Forms.Label
    Friend WithEvents ListBox12C As System.Windows.Forms.ComboBox
    Public WithEvents Label12C As System.Windows.Forms.Label
    Public WithEvents Label12D As System.Windows.Forms.Label
    Friend WithEvents CheckBox12D As System.Windows.Forms.CheckBox
    Public WithEvents TXT_Decimal_Sep As System.Windows.Forms.Label
    Friend WithEvents lst_ExcelDecimalSeparator As System.Windows.Forms.ComboBox
End Class
