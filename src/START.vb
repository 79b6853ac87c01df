' Presents a start menu of five radio options and turns the checked one into program state when
' the form closes. Loads wires the designer buttons into the Option1 array, sets their texts,
' shows or enables them by user and flags, and sets Parm.PressedKey to 31111. A user close while
' that value stands asks for confirmation and ends the program on Yes; any other close goes
' through FormClose. Setup and language only run a dialog, then restore the previous option and
' cancel the close, so the menu stays up.
Option Strict Off
Option Explicit On
Friend Class START
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Indexed by the option constants below and filled in Loads; a bound of 4 gives slots 0 to 4,
	''' one per option.
	''' </summary>
	Dim Option1(4) As System.Windows.Forms.RadioButton
	Dim PrecSelected As Short
	Private SelectedCmd As Short
	
	Const NumOfOptions As Short = 4
	
	Const Nuovo_progetto As Short = 0
	Const Revisione_progetto_esistente As Short = 1
	Const Revisione_progetto_attuale As Short = 2
	Const Configurazione_iniziale As Short = 3
	Const Lingua As Short = 4
	
	
	Private Sub ST_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Loads()
        Dim Gap As Single = 10
        ' Right-aligns both buttons in Frame2 with a gap of 10: with Frame2 width 400 and button
        ' widths 80, Cmd11 lands at 310 and Cmd14 at 220.
        Cmd11.Left = CInt(Frame2.Width - Cmd11.Width - Gap)
        Cmd14.Left = CInt(Cmd11.Left - Cmd14.Width - Gap)
		ToolStripStatusLabel1.Text = "   Program Version: " & ShownProgramVersion
		ToolStripStatusLabel2.Text = "      DataBase Version: " & DataBaseVersion
	End Sub

	
	
	Private Sub Cmd14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd14.Click
		SelectedCmd = 4
        ' PressedKey 4 stops FormClosing from asking for confirmation, and SelectedCmd 4 makes
        ' FormClose return at once, so the program ends without acting on any option.
        Parm.PressedKey = 4
		Me.Close()
        End
	End Sub
	
	Private Sub SetTexts()
		FrameParm(95)
		Option1(Nuovo_progetto).Text = FramLin
		Option1(Revisione_progetto_esistente).Text = FramLin
		Option1(Revisione_progetto_attuale).Text = FramLin
		Option1(Configurazione_iniziale).Text = FramLin
		Option1(Lingua).Text = FramLin
	End Sub
	
	Private Sub Loads()
		' Must run before SetTexts or any indexed access, since the array starts empty.
		Option1(Nuovo_progetto) = Option00
		Option1(Revisione_progetto_esistente) = Option01
		Option1(Revisione_progetto_attuale) = Option02
		Option1(Configurazione_iniziale) = Option03
		Option1(Lingua) = Option04
		
		SetTexts()
		SetFormIcon(Me)
		
        Parm.PressedKey = 31111
		
		If IsUser("SYTANIX") Then
			Option1(3).Visible = False
		End If
		
		' SelectedOpt lives outside this form, so reopening restores the last choice; PrecSelected
		' keeps it for the options that only run a dialog.
		Option1(SelectedOpt).Checked = True
		PrecSelected = SelectedOpt
		If At_prog_start Then
			Option1(2).Enabled = False
		Else
			Option1(2).Enabled = True
		End If
		If PermittedLingua Then
			Option1(4).Visible = True
		Else
			Option1(4).Visible = False
		End If
		If IsUser("MTA") Then
			Option1(Revisione_progetto_esistente).Enabled = False
		End If
	End Sub
	
	Private Sub ST_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		
		' Confirmation is asked only while PressedKey still holds the 31111 set in Loads or after
		' a dialog option.
		If e.CloseReason = System.Windows.Forms.CloseReason.UserClosing And Parm.PressedKey = 31111 Then
            If MsgBox("EXIT?", MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                End
            Else
                e.Cancel = True
                Exit Sub
            End If
		End If
		
		Dim CANC As Short
		FormClose(Me, CANC, CommonDialog1Open, Cmd11)
		
		If CANC Then
			e.Cancel = True
			Exit Sub
		End If
	End Sub
	
	Private Sub FormClose(ByRef theform As System.Windows.Forms.Form, ByRef CANC As Short, ByRef CommonDialog1Open As System.Windows.Forms.OpenFileDialog, ByRef Cmd11 As System.Windows.Forms.Button)
		Dim m As Short
		Dim Actual_choice As Integer
		
		If SelectedCmd = 4 Then Exit Sub
		
		' Checks all five options; the last checked one found becomes SelectedOpt.
		For m = 0 To NumOfOptions
			If Option1(m).Checked Then SelectedOpt = m
		Next 
		
		If SelectedOpt = Revisione_progetto_esistente Then
			ActualPos = 1
            Parm.PressedKey = 4
			RevisioCalc = -1
			Call ReadCalcData(CommonDialog1Open)
            ' When ReadCalcData leaves 10 in PressedKey, the close is canceled and 31111 restored
            ' so the menu works as before.
            If Parm.PressedKey = 10 Then
                CANC = -1
                Parm.PressedKey = 31111
                Exit Sub
            End If
			FirstTime4T = False
			FirstTime2T = False
		ElseIf SelectedOpt = Nuovo_progetto Then 
			InOff.NumOfPositions = 1
			ActualPos = 1
			RevisioCalc = 0
			inp(ActualPos).NumUnit = 1
			' Starts the first position with 600 Chr(0) characters and an empty position name.
			inp(ActualPos).AccSelected = New String(Chr(0), 600)
			inp(ActualPos).Posiz = ""
		ElseIf SelectedOpt = Revisione_progetto_attuale Then 
			RevisioCalc = 0
		ElseIf SelectedOpt = Configurazione_iniziale Then 
			
			UserData.ShowDialog()
			
			' Setup only runs a dialog; the earlier option is restored, CANC keeps this form open
			' and 31111 makes a later user close ask "EXIT?" again.
			SelectedOpt = PrecSelected
			Option1(SelectedOpt).Checked = True
			CANC = -1
			Parm.PressedKey = 31111
		ElseIf SelectedOpt = Lingua Then 
			' Lang is saved before the dialog so the reload runs only when the language really
			' changes.
			Actual_choice = Lang
			
			What_Lang.ShowDialog()
			
			If Actual_choice <> Lang Then
				My.Settings.TextField = Actual_Texts_Field
				My.Settings.Save()
				' The wait cursor and disabled Cmd11 cover the table reload; afterwards the option
				' texts are reset in the new language.
				theform.Cursor = System.Windows.Forms.Cursors.WaitCursor
				Cmd11.Enabled = False
				ReadAccessoryTable()
				Call TablesRemove()
				CreateLangFile()
				OpenFrames()
				ReadPriceTable()
				theform.Cursor = System.Windows.Forms.Cursors.Default
				Cmd11.Enabled = True
				SetTexts()
				CalcGrid_LandScape = True
			End If
			
			SelectedOpt = PrecSelected
			Option1(SelectedOpt).Checked = True
			CANC = -1
			Parm.PressedKey = 31111
		End If
	End Sub
	
	Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click
		SelectedCmd = 1
		' SelectedCmd 1, unlike 4, lets FormClose act on the checked option when this form next
		' closes.
		SetReqNextStep(1, Me)
	End Sub
End Class
