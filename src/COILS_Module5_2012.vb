' Registers a COM message filter for the calling thread so that calls rejected with retry-later
' are retried, and copies calculated coil results from the shared ARI state into the caller's
' output record. Register should run before the COM calls it covers and Revoke after them.
' OutputConver reads ARI only once it holds results, and it also writes some values back into the
' input record.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

' Instantiate this class to Add a message filter to the current application
' to handle OLE concurrency issues.
Friend Class MessageFilter
	Implements IOleMessageFilter

	#Region "Methods"

	''' <summary>
	''' The new filter replaces the thread's current one, and the returned oldFilter is dropped, so
	''' Revoke leaves no filter rather than restoring the previous one.
	''' </summary>
	Public Shared Sub Register()
		Dim newFilter As IOleMessageFilter = new MessageFilter()
		Dim oldFilter As IOleMessageFilter = Nothing
		CoRegisterMessageFilter(newFilter, oldFilter)
	End Sub


	Public Shared Sub Revoke()
		Dim oldFilter As IOleMessageFilter = Nothing
		CoRegisterMessageFilter(Nothing, oldFilter)
	End Sub

	#End Region

	#Region "IOleMessageFilter Members"

	Private Function HandleInComingCall(ByVal dwCallType As Integer, ByVal hTaskCaller As System.IntPtr, ByVal dwTickCount As Integer, ByVal lpInterfaceInfo As System.IntPtr) As Integer Implements IOleMessageFilter.HandleInComingCall
		Return SERVERCALL_ISHANDLED
	End Function


		Private Function RetryRejectedCall(ByVal hTaskCallee As System.IntPtr, ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) As Integer Implements IOleMessageFilter.RetryRejectedCall
		' COM treats a return from 0 to 99 as retry immediately, so 99 retries at once; -1 cancels
		' the call, and the caller gets an error.
		If (dwRejectType = SERVERCALL_RETRYLATER) Then
			' Retry the thread call immediately if return >=0 & <100.
			Return 99

		End If
		' Too busy; cancel
		Return -1

	End Function


		Private Function MessagePending(ByVal hTaskCallee As System.IntPtr, ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) As Integer Implements IOleMessageFilter.MessagePending
		' Continue waiting
		Return PENDINGMSG_WAITDEFPROCESS


	End Function


	#End Region

	#Region "Win32 Interop"

	Private Const SERVERCALL_ISHANDLED As Integer = 0
	Private Const PENDINGMSG_WAITDEFPROCESS As Integer = 2
	Private Const SERVERCALL_RETRYLATER As Integer = 2

	<DllImport("Ole32.dll")> Private Shared Function CoRegisterMessageFilter(ByVal newFilter As IOleMessageFilter, ByRef oldFilter As IOleMessageFilter) As Integer
	End Function

	#End Region
End Class

Module COILS_OutConv_2012

	Sub OutputConver(ByRef InData As COILS_Module1_2012.CoilInputData, ByRef OutData As COILS_Module1_2012.CoilOutputData)
		' If an assignment fails, it is skipped and that field keeps its earlier value.
		On Error Resume Next
		OutData.ProgramVersion = VB6.Format(My.Application.Info.Version.Revision, "")
		OutData.er = Trim(ARI.ErMesg)
		OutData.IB = ARI.EffectiveFaceHi
		OutData.IA = ARI.IA
		OutData.AF = ARI.AF
		OutData.t2 = ARI.T2Reqrd
		OutData.QW = ARI.QW / 3600.0!
		OutData.VA = ARI.VaEffect
		OutData.VW = ARI.VW
		' A drop of 10 is reported as 98.1; DW receives the same value below.
		OutData.w = ARI.DPWmH2O * 9.81
		OutData.DA = ARI.DPAmmH2O * 9.81
		OutData.NRT = ARI.NrReq
		OutData.NR = ARI.NR
		OutData.NC = ARI.NC
		' 1720 becomes 2.
		OutData.P = ARI.ReqPowerKcalh / 860.0!
		OutData.Price = ARI.Prezzo
		' Both tests must pass, so a Cambio of zero leaves the unconverted price.
		If Val(ARI.Dati.CoeffPrezzo) > 100 Then
			If ARI.Cambio > 0 Then
				OutData.Price = ARI.Prezzo / ARI.Cambio
			End If
		End If
		OutData.currency = ARI.VALUTA1
		OutData.FTA = ARI.CoilFTA
		OutData.FTB = ARI.CoilFTB
		OutData.s = ARI.FrameDepth
		OutData.PESO = ARI.CoilWeight
		OutData.v = ARI.Volint
		OutData.U2 = ARI.UR2R
		OutData.RC = ARI.RC
		OutData.DW = ARI.DPWmH2O * 9.81
		OutData.DT = ARI.DeltaTDrop
		' Function types 2 and below report TU here instead of DeltaTDrop.
		If InData.FunctionType <= 2 Then
			OutData.DT = ARI.TU
		End If
		OutData.Refrig = ARI.RefrigNam
		OutData.ConnDiam = ARI.InletConnection

		OutData.ConnDiamOut = ARI.OutConnection
		' This changes ARI.Superf itself, so later readers of ARI also see the AO value.
		If ARI.Geometria = 10 Then
			ARI.Superf = ARI.AO
		End If
		OutData.Superf = ARI.Superf

		Dim S As String
		S = Trim(ARI.PASSO)

		S = S & Trim(ARI.FunctionString) & " "
		If ARI.HalfRow Then
			S = S & "1/2"
		Else
			S = S & VB6.Format(ARI.NR, "0")
		End If
		' With NR 4, NT 12, IA 20 and PA 2.5, this adds "4R-12T-20A-2.5Pa ".
		S = S & "R-"
		S = S & VB6.Format(ARI.NT, "0") & "T-"
		S = S & VB6.Format(ARI.IA, "0") & "A-"
		S = S & VB6.Format(ARI.PA, "0.0") & "Pa "
		S = S & Trim(TubMat(ARI.TubMat)) & "/" & Trim(ARI.FinMatNam)
		OutData.COILMODEL = S
		' InData is passed ByRef, so these lines change the caller's input record.
		If InData.FunctionType = 2 Then
			InData.KI = ARI.LiqConductiv / 0.86
			InData.CPI = ARI.CalSpecif * 3600 / 860
			InData.VLI = (ARI.VIS)
			InData.gl = ARI.PesoSpecif
		End If
		If InData.FunctionType = 3 Then
			' A QW of 7200 becomes 2 times LiqDensity.
			OutData.QW = ARI.QW / 3600.0! * ARI.LiqDensity
		End If


		OutData.FinSpacing = ARI.PA
		InData.FINTHICK = ARI.YF
		InData.TUBETHICK = ARI.TubThick

		If ARI.IsQwFromInput Then InData.TU = ARI.TU


	End Sub


End Module
