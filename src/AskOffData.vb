''' <summary>
''' Dialog that shows offer header fields as editable text rows and print options as checkbox rows,
''' then copies them back into InOff and works out the Sconto multiplier when it closes. Load builds
''' the rows through FillData, which uses LoadLs for text rows in Frame1 and LoadLs2 for checkbox
''' rows in Frame2 and records each field's row in an idx field. SizeOnTexts then fits the frames,
''' the form and the buttons around those rows. One textbox, t1, is moved by ShowSel over the
''' selected row's value label, and t1_TextChanged copies edits into that label, so the labels hold
''' what FormClosed reads. GRow is shared: while FillData runs it is the row being built, and
''' afterwards it is the selected row.
''' </summary>
Friend Class AskOffData
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Caption width from the first Load, kept so a later Load resets captions to it instead of to
	''' the width Load widens L1(0) to.
	''' </summary>
	Private L1_width As Single
	''' <summary>
	''' Rows 0 to 13 share one index across L1 (captions), L2 (Frame1 values) and L3 (Frame2
	''' checkboxes); row 0 is a hidden template whose width and position the real rows copy.
	''' </summary>
	Dim L1(13) As Label
	Dim L2(13) As Label
	Dim L3(13) As CheckBox
	Dim V_gap, H_gap As Single
	''' <summary>
	''' Last row index in each frame, used to size the frames and to start Frame2 rows at its own
	''' top.
	''' </summary>
	Dim Last_Frame1_Row As Short
	Dim Last_Frame2_Row As Short
	Dim gRows, GRow As Short
	Dim w As Single
	'FARE ATTENZIONE AGLI ORDINAMENTI (STESSI ORDINAMENTI IN ASKOFFDAT / GOVAR)
	Dim idxDat As Short
	''' <summary>
	''' Row of each field, set by FillData; an optional row not built is set to -1, so code reading
	''' it must check &gt; 0 first.
	''' </summary>
	Dim idxCustomer As Short
	Dim idxAgente As Short
	Dim idxJob As Short
	Dim idxNumOff As Short
	Dim idxScontoInp As Short
	Dim idxStampoIntestaz As Short
	Dim idxStampoDescr As Short
	Dim idxPrintDatiTec As Short
	Dim idxStampoPrez As Short
	Dim idxStampoPrezNet As Short
	Dim idxStampoCondiz As Short
	Dim idxStampoDISE As Short
	Public Sub New()
		MyBase.New()
		InitializeComponent()
		Me.SuspendLayout()
		Dim i As Short
		For i = 0 To 13
			L1(i) = New Label
			Me.Controls.Add(L1(i))
			L1(i).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			L1(i).ForeColor = System.Drawing.SystemColors.ControlText
			L1(i).BackColor = System.Drawing.SystemColors.Control
			L1(i).Size = New System.Drawing.Size(321, 25)
			L1(i).Name = "L1" & i
			L1(i).Tag = i
			AddHandler L1(i).Click, AddressOf LABEL_CLICK
			L2(i) = New Label
			Frame1.Controls.Add(L2(i))
			L2(i).BackColor = System.Drawing.Color.White
			L2(i).BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
			L2(i).Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
			L2(i).ForeColor = System.Drawing.SystemColors.ControlText
			L2(i).Name = "L2" & i
			L2(i).Size = New System.Drawing.Size(281, 25)
			L2(i).Tag = i
			AddHandler L2(i).Click, AddressOf LABEL_CLICK
			L3(i) = New CheckBox
			Frame2.Controls.Add(L3(i))
			L3(i).BackColor = System.Drawing.SystemColors.Control
			L3(i).ForeColor = System.Drawing.SystemColors.ControlText
			L3(i).Name = "L3" & i
			L3(i).Size = New System.Drawing.Size(17, 25)
		Next i
		Me.ResumeLayout()
	End Sub
	Private Sub AskOffData_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		With Parm
			' Return and Escape store different PressedKey values before closing, and FormClosed
			' reads the rows in both cases.
			If KeyCode = Keys.Return Then eventArgs.Handled = True : .PressedKey = 4 : Me.Close() : Exit Sub
			If KeyCode = Keys.Escape Then eventArgs.Handled = True : .PressedKey = 10 : Me.Close() : Exit Sub
			' Navigation covers only text rows, 1 to idxStampoIntestaz - 1, and wraps; e.g. with
			' six text rows idxStampoIntestaz is 7, so Down on row 6 goes to row 1.
			If KeyCode = Keys.Down Or (KeyCode = Keys.Tab And Not eventArgs.Shift) Then
				eventArgs.Handled = True
				If GRow < idxStampoIntestaz - 1 Then
					GRow = GRow + 1
					ShowSel()
				Else
					GRow = 1
					ShowSel()
				End If
				Exit Sub
			End If
			If KeyCode = Keys.Up Or (KeyCode = Keys.Tab And eventArgs.Shift) Then
				eventArgs.Handled = True
				If GRow > 1 Then
					GRow = GRow - 1
					ShowSel()
				Else
					GRow = idxStampoIntestaz - 1
					ShowSel()
				End If
				Exit Sub
			End If
		End With
	End Sub
	''' <summary>
	''' Nonzero while code moves the editor, so TextChanged and label clicks ignore those changes;
	''' starts as -1 so nothing reacts before Load ends.
	''' </summary>
	Dim CLICKSTOP As Short = -1
	''' <summary>
	''' Row highlighted last, so ShowSel can clear it before highlighting the new one.
	''' </summary>
	Dim pRow As Short
	''' <summary>
	''' Puts the t1 editor over the selected text row's label with that field's length limit and
	''' selects its text; for a checkbox row it hides t1 and just clears the old highlight.
	''' </summary>
	Private Sub ShowSel()
		CLICKSTOP = True
		If GRow < idxStampoIntestaz Then
			L1(pRow).BackColor = Me.BackColor
			L1(GRow).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFF0F0)
			t1.SetBounds(L2(GRow).Left, L2(GRow).Top, L2(GRow).Width, L2(GRow).Height)
			If GRow = idxDat Then t1.MaxLength = 11
			If GRow = idxCustomer Then t1.MaxLength = 35
			If GRow = idxAgente Then t1.MaxLength = 35
			If GRow = idxJob Then t1.MaxLength = 35
			If GRow = idxNumOff Then t1.MaxLength = 35
			If GRow = idxScontoInp Then t1.MaxLength = 16
			t1.Text = L2(GRow).Text
			t1.Visible = True
			t1.Select()
			t1.SelectAll()
		Else
			t1.Visible = False
			L1(pRow).BackColor = Me.BackColor
		End If
		CLICKSTOP = 0
		pRow = GRow
	End Sub
	Private Sub AskOffData_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		' Asks for confirmation only if PressedKey still holds the value Load set, meaning no key
		' or button set another one; Yes ends the program, No keeps the form open.
		If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing And Parm.PressedKey = 31111 Then
			If MsgBox("EXIT?", CType(MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle)) = MsgBoxResult.Yes Then
				End
			Else
				e.Cancel = True : Exit Sub
			End If
		End If
	End Sub
	Private Sub AskOffData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.SuspendLayout()
		Dim i As Short
		For i = 1 To 13
			L1(i).Visible = False
		Next i
		' Only the first Load records the template width, because L1(0) is widened later in this
		' method.
		If L1_width = 0 Then L1_width = L1(0).Width
		For i = 0 To 13
			L1(i).Width = L1_width
		Next i
		For i = 0 To 13
			L2(i).Visible = False
		Next i
		For i = 0 To 13
			L3(i).Visible = False
		Next i
		V_gap = 6
		H_gap = 8
		t1.Visible = False
		L3(0).Visible = False
		CLICKSTOP = True
		Me.KeyPreview = True
		' Marks that no key or button has chosen a result yet; FormClosing tests for this value.
		Parm.PressedKey = 31111
		' CancelButton gives Cmd12 DialogResult Cancel, which under Mono closes the form before
		' its click: None leaves back (and Escape) to Cmd12_Click.
		Cmd12.DialogResult = System.Windows.Forms.DialogResult.None
		' The template row sits one row height above the top, so row 1 added below it starts near
		' the top: -25 + 25 + 6 * 2 = 12.
		L1(0).Top = -L1(0).Height
		L2(0).Top = L1(0).Top
		L1(0).Left = H_gap
		L2(0).Left = L1(0).Left + L1(0).Width + H_gap
		'--------------------------------------
		FillData()
		' FillData leaves GRow on the last row it built, which is the row count.
		gRows = GRow
		L2(0).Visible = False
		' Widening happens after FillData has copied the original width to every row; the saved
		' L1_width restores it on the next Load.
		L1(0).Width = L1(0).Width + L2(0).Width + H_gap
		Call SetFormIcon(Me)
		GRow = 1
		pRow = GRow
		SizeOnTexts()
		Me.Top = (Screen.GetWorkingArea(New System.Drawing.Point(100, 100)).Height - Me.Height) / 2
		CLICKSTOP = 0
		ShowSel()
		Cmd11.Select()
		Me.ResumeLayout()
	End Sub
	Private Sub AskOffData_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		' Values are read from the labels, not from t1, because t1_TextChanged has copied each
		' edit to the label of its row.
		InOff.Dat = L2(idxDat).Text
		InOff.Customer = L2(idxCustomer).Text
		InOff.Agente = L2(idxAgente).Text
		InOff.Job = L2(idxJob).Text
		InOff.NumOff = L2(idxNumOff).Text
		If idxScontoInp > 0 Then InOff.ScontoInp = L2(idxScontoInp).Text
		InOff.StampoIntestaz = (L3(idxStampoIntestaz).CheckState <> 0)
		InOff.StampoDescr = (L3(idxStampoDescr).CheckState <> 0)
		InOff.PrintDatiTec = (L3(idxPrintDatiTec).CheckState <> 0)
		If idxStampoPrez > 0 Then
			InOff.StampoPrezGross = (L3(idxStampoPrez).CheckState <> 0)
		Else
			InOff.StampoPrezGross = False
		End If
		If idxStampoPrezNet > 0 Then
			InOff.StampoPrezNet = (L3(idxStampoPrezNet).CheckState <> 0)
		Else
			InOff.StampoPrezNet = False
		End If
		If idxStampoCondiz > 0 Then
			InOff.StampoCondiz = (L3(idxStampoCondiz).CheckState <> 0)
		Else
			InOff.StampoCondiz = False
		End If
		If idxStampoDISE > 0 Then
			InOff.StampoDISE = (L3(idxStampoDISE).CheckState <> 0)
		End If
		'CALCOLO SCONTO
		Dim baseScont As Single = Val(InOff.ScontoInp)
		Dim scont1 As Single
		Dim scont2 As Single
		Dim scont3 As Single
		Dim v As Short
		' Up to three extra "+" terms are read; each one is applied as its own factor, not added
		' to the base.
		v = InStr(InOff.ScontoInp, "+")
		If v > 0 Then
			scont1 = Val(Mid(InOff.ScontoInp, v + 1))
			v = InStr(v + 1, InOff.ScontoInp, "+")
			If v > 0 Then
				scont2 = Val(Mid(InOff.ScontoInp, v + 1))
				v = InStr(v + 1, InOff.ScontoInp, "+")
				If v > 0 Then
					scont3 = Val(Mid(InOff.ScontoInp, v + 1))
				End If
			End If
		End If
		Sconto = (1 - baseScont / 100) * (1 - scont1 / 100) * (1 - scont2 / 100) * (1 - scont3 / 100)
	End Sub
	Private Sub t1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles t1.TextChanged
		' CLICKSTOP keeps ShowSel's own text load from being copied back; On Error covers GRow
		' landing outside the array.
		If CLICKSTOP Then Exit Sub
		On Error Resume Next
		L2(GRow).Text = t1.Text
	End Sub
	Private Sub FillData()
		Last_Frame1_Row = 0
		Last_Frame2_Row = 0
		Dim t As String
		' Each row's caption is the next FramLin result; a row that is left out still makes its
		' FramLin call, with the result dropped.
		FrameParm(17)
		GRow = 0
		L1(GRow).Text = ""
		' Turns Nothing into an empty string so the label text and the Val parsing in FormClosed
		' get a real string.
		If InOff.Dat = vbNullString Then InOff.Dat = ""
		If InOff.Customer = vbNullString Then InOff.Customer = ""
		If InOff.Agente = vbNullString Then InOff.Agente = ""
		If InOff.Job = vbNullString Then InOff.Job = ""
		If InOff.NumOff = vbNullString Then InOff.NumOff = ""
		If InOff.ScontoInp = vbNullString Then InOff.ScontoInp = ""
		LoadLs() : L2(GRow).Text = InOff.Dat : idxDat = GRow
		LoadLs() : L2(GRow).Text = InOff.Customer : idxCustomer = GRow
		LoadLs() : L2(GRow).Text = InOff.Agente : idxAgente = GRow
		LoadLs() : L2(GRow).Text = InOff.Job : idxJob = GRow
		LoadLs() : L2(GRow).Text = InOff.NumOff : idxNumOff = GRow
		t = FramLin()
		If IsUser("MELREMEX QUAVEVEL FAIR") Then
			t = FramLin()
			idxScontoInp = -1
		Else
			LoadLs() : L2(GRow).Text = InOff.ScontoInp : idxScontoInp = GRow
		End If
		Last_Frame1_Row = GRow
		t = FramLin()
		' -True is 1 and -False is 0, so the string becomes the Checked or Unchecked state.
		LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoIntestaz)) : idxStampoIntestaz = GRow
		LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoDescr)) : idxStampoDescr = GRow
		LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.PrintDatiTec)) : idxPrintDatiTec = GRow
		If IsUser("MELREMEX ROVER QUAVEVEL FAIR") Then
			t = FramLin()
			idxStampoPrez = -1
			t = FramLin()
			idxStampoPrezNet = -1
			t = FramLin()
			idxStampoCondiz = -1
		Else
			LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoPrezGross)) : idxStampoPrez = GRow
			LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoPrezNet)) : idxStampoPrezNet = GRow
			LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoCondiz)) : idxStampoCondiz = GRow
		End If
		' Any value other than -1 counts as off, so the negation below only ever gives 1 or 0.
		If InOff.StampoDISE <> -1 Then InOff.StampoDISE = 0
		If IsUser("MELREMEX OEM MTA QUAVEVEL FAIR") Then
			t = FramLin()
			InOff.StampoDISE = 0
			idxStampoDISE = -1
		Else
			LoadLs2() : L3(GRow).CheckState = LTrim(Str(-InOff.StampoDISE)) : idxStampoDISE = GRow
		End If
		Last_Frame2_Row = GRow
	End Sub
	''' <summary>
	''' Adds the next text row under the previous one, with a double gap above row 1, then moves its
	''' caption into Frame1 so positions are frame coordinates.
	''' </summary>
	Private Sub LoadLs()
		GRow = GRow + 1
		L1(GRow).Text = FramLin()
		L1(GRow).Visible = True
		L1(GRow).Width = L1(0).Width
		L1(GRow).Left = L1(0).Left
		Dim rr As Short
		rr = 1
		If GRow = 1 Then rr = 2
		L1(GRow).Top = L1(GRow - 1).Top + L1(GRow - 1).Height + V_gap * rr
		L2(GRow).Visible = True
		L2(GRow).Width = L2(0).Width
		L2(GRow).Left = L1(GRow).Left + L1(GRow).Width + H_gap
		L2(GRow).Top = L1(GRow).Top 
		L1(GRow).Parent = Frame1
	End Sub
	''' <summary>
	''' Adds the next checkbox row; the first row after Frame1's last starts at Frame2's top with a
	''' double gap, like row 1 does in Frame1.
	''' </summary>
	Private Sub LoadLs2()
		GRow = GRow + 1
		L1(GRow).Text = FramLin()
		L1(GRow).Visible = True
		L1(GRow).Width = L1(0).Width
		L1(GRow).Left = L1(0).Left
		If GRow = Last_Frame1_Row + 1 Then
			L1(GRow).Top = V_gap * 2
		Else
			L1(GRow).Top = L1(GRow - 1).Top + L1(GRow - 1).Height + V_gap
		End If
		L1(GRow).Parent = Frame2
		L3(GRow).Visible = True
		L3(GRow).Left = L1(GRow).Left + L1(GRow).Width + H_gap
		L3(GRow).Top = L1(GRow).Top 
	End Sub
	''' <summary>
	''' Tab order runs through the rows first, then Cmd11, Cmd12 and Cmd14. Frames are stacked by
	''' height, the border size is added to the form size, and the buttons line up from the right
	''' edge of Frame3.
	''' </summary>
	Private Sub SizeOnTexts()
		Dim TabIdx As Short
		Dim i As Short
		TabIdx = 0
		For i = 1 To gRows
			If i < idxStampoIntestaz Then
				L2(i).TabIndex = TabIdx
			Else
				L3(i).TabIndex = TabIdx
			End If
			TabIdx = TabIdx + 1
		Next i
		Cmd11.TabIndex = TabIdx
		TabIdx = TabIdx + 1
		Cmd12.TabIndex = TabIdx
		TabIdx = TabIdx + 1
		Cmd14.TabIndex = TabIdx
		TabIdx = TabIdx + 1
		Frame1.Height = L1(Last_Frame1_Row).Top + L1(Last_Frame1_Row).Height + V_gap
		Frame2.Height = L1(Last_Frame2_Row).Top + L1(Last_Frame2_Row).Height + V_gap
		Frame1.Width = L2(1).Left + L2(1).Width + H_gap
		Frame2.Width = Frame1.Width
		Frame3.Width = Frame1.Width
		Frame2.Top = Frame1.Top + Frame1.Height
		Frame3.Top = Frame2.Top + Frame2.Height
		Me.Width = Frame1.Width + (Me.Width - Me.ClientRectangle.Width) + 2 * H_gap
		Me.Height = Frame3.Top + Frame3.Height + (Me.Height - Me.ClientRectangle.Height) + V_gap
		Cmd11.Left = Frame3.Width - H_gap - Cmd11.Width
		Cmd12.Left = Cmd11.Left - Cmd12.Width - H_gap
		Cmd14.Left = Cmd12.Left - Cmd14.Width - H_gap
	End Sub
	Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click
		SetReqNextStep(1, Me)
	End Sub
	Private Sub Cmd12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd12.Click
		SetReqNextStep(2, Me)
	End Sub
	Private Sub Cmd14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd14.Click
		' End stops the program outright, so Close runs first to fire FormClosed and write InOff.
		If MsgBox("EXIT?", CType(MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle)) = MsgBoxResult.Yes Then
			Parm.PressedKey = 4
			Me.Close()
			End
		End If
	End Sub
	Private Sub LABEL_CLICK(ByVal sender As System.Object, ByVal e As System.EventArgs)
		If CLICKSTOP Then Exit Sub
		Dim Index As Integer
		Dim LL As System.Windows.Forms.Label = sender
		' Tag holds the row index; row 0 is the hidden template and is ignored.
		Index = LL.Tag
		If Index < 1 Then Exit Sub
		GRow = Index
		ShowSel()
	End Sub
End Class
