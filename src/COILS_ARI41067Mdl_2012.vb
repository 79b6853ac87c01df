' Runs one coil-rating calculation on the shared ARI state. AriCalc copies the request into
' working fields, sets constants and converts units. It then computes geometry and entering-air
' data and picks a calculation routine by spray mode, fluid code and entering-air condition. The
' other routines are narrowing searches: each steps a temperature upward from a lower bound in
' passes of ten steps, cutting the step by ten per pass, until a psychrometric value passes a
' target. They all overwrite ARI.X and ARI.EnthJ as scratch, so anything read from those fields
' depends on which search ran last.
Imports Microsoft.VisualBasic.Compatibility

Partial Module COILS_ARI41067Mdl_2012
    Public FreonsSTART(), FreonsLAST() As Short
    Public FreoNames() As String
    Public FreoLongNames() As String
    Public FreoMinTSAT(), FreoMaxTSAT() As Single
    Public NumOfFreons As Short
    Private FreonsFileNum As Short
    Private FreonsFileSurr As Short
    Public FreonsUNITS() As Short
    Public STARTSURR() As Short


    Public IsDensity() As Short
    Public NumTsurrisc() As Short
    Public NumTsaturaz() As Short
    Private ShiftEntha(), ShiftEntro() As Single
    Private ExtraPrz As ExtraPrzVals
    Public ParaStart(200) As Integer
    Private AlettaAl15 As Single
    Private AlettaAl20 As Single
    Private AlettaAl25 As Single
    Private AlettaAluver15 As Single
    Private AlettaAlMg As Single
    Private AlettaCu12 As Single
    Private AlettaCu20 As Single
    Private StagnAlette As Single
    Private StagnaTubi As Single
    Private MoltiplMaggCost As Single
    Private MoltiplPass16 As Single
    Private MoltiplPass20 As Single
    Private MoltiplPass25 As Single
    Private MoltiplPass30 As Single
    Private MoltiplPass40 As Single
    Private MoltipBase As Single
    Private DopCircFix As Single
    Private DopCircVar As Single
    Private PesoAlettAl015x60x30 As Single
    Private PesoAlettAluver015x60x30 As Single
    Private PesoAlettCu012x60x30 As Single
    Private SfridAlette As Single
    Private SfridTubiCu As Single
    Private Tubo58x04Cu As Single
    Private Tubo58x05Cu As Single
    Private Tubo58x07Cu As Single
    Private Tubo58x10Cu As Single
    Private PMultiplier As Single
    Public PriceInizialDone As Short
    Public PrecClie As String
    Public PriceInizialAccettata As Short
    Public ClienAccettato As Short
    Private FluidStart, NumOfFluids, IsFluidOpen As Short

    Public Sub AriCalc()
        Dim a As Single

        TranferData()
        prelim()
        Converter()
        ' A PressedKey of 10 after conversion or entering-air setup ends the run before any
        ' routine is chosen.
        If ARI.PressedKey = 10 Then Exit Sub
        AriGeomCalc()
        AirInDatCalc()
        If ARI.PressedKey = 10 Then Exit Sub
        If ARI.CATALOGO Then
            ARI.Program = "410-6"
            CATALOGO4106()
            ' Setting PressedKey to 10 after the catalogue run tells the caller the run is
            ' finished.
            ARI.PressedKey = 10
            Exit Sub
        End If
        If ARI.IsSprayCoil Then
            ' Fluid codes of 5 and above, or the special code, take the 410-9/410-8 routines; all
            ' others take 410-6/410-5.
            If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                ARI.Program = "410-9"
                calc4109()
            Else
                ARI.Program = "410-6"
                calc4106()
                ' WW is multiplied by 1000 only after calc4106; the other routines leave it
                ' unscaled.
                ARI.WW *= 1000
            End If
        Else
            ' The 410-6/410-9 routines are tried first only when entering air is warmer than inlet
            ' water TW1 and below 300, and either x1 is positive or DecP of J1 is negative.
            If ARI.t1 > ARI.TW1 And ARI.t1 < 300 And (ARI.x1 > 0 Or DecP(ARI.Dati.J1) < 0) Then
                If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                    ARI.Program = "410-9"
                    calc4109()
                    ' If ACD exceeds 98% of AC, the calculation is rerun with the fallback
                    ' routine. For example, ACD 99 and AC 100 give 99, so calc4108 runs after
                    ' calc4109.
                    a = ARI.ACD / ARI.AC * 100
                    If a > 98 Then
                        ARI.Program = "410-8"
                        calc4108()
                    End If
                Else
                    ARI.Program = "410-6"
                    calc4106()
                    ARI.WW *= 1000
                    a = ARI.ACD / ARI.AC * 100
                    If a > 98 Then
                        ARI.Program = "410-5"
                        calc4105()
                    End If
                End If
            Else
                If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                    ARI.Program = "410-8"
                    calc4108()
                Else
                    ARI.Program = "410-5"
                    calc4105()
                End If
            End If
        End If
    End Sub

    Private Sub prelim()
        ARI.StandardCalc = -1
        ARI.Program = "410-6"
        ARI.WhatCp = 1
        ARI.OutImperial = 0
        ARI.f3 = 3600
        ARI.F4 = 4.1868
        ARI.PI = 3.1416
        ARI.SPIR = 0
    End Sub

    Private Sub TranferData()
        ARI.KCAL = ARI.ReqPowerKcalh
        ' For steam, the outlet temperature is the dew-point saturation temperature minus
        ' DeltaTDrop. A drop of zero or less becomes 0.1, so a dew point of 100 gives 99.9.
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then
            If ARI.DeltaTDrop > 0 Then
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - ARI.DeltaTDrop
            Else
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - 0.1
            End If
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtDewPoint
        Else
            ' For other fluids, DeltaTDrop is applied as given, even when it is zero or negative.
            ARI.TempCondOut = ARI.FluidSaturTempAtBoilingPoint - ARI.DeltaTDrop
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtInlet + ARI.DeltaTDrop
        End If
        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn
        ARI.t2 = ARI.T2Reqrd
    End Sub

    Public Sub EnteringDewPoint()
        Dim i, j As Short
        Dim Pvap As Single
        Dim INCR As Single

        ARI.X = ARIAbsUmidity(ARI.t1, ARI.T1wb, ARI.Pbatter)
        ' Partial vapour pressure is derived from the humidity ratio; the dew point is where
        ' saturation pressure reaches it.
        Pvap = ARI.Pbatter * ARI.X / (AirConst.MolarWeightRatio + ARI.X)
        ' The search floor drops to -40 below 0 and to -60 below -30, so colder air still has a
        ' dew point above the start.
        ARI.T21 = -20
        If ARI.t1 < 0 Then ARI.T21 = -40
        If ARI.t1 < -30 Then ARI.T21 = -60
        ' Four passes of ten steps over the range up to the wet bulb. For example, -20 to 20 uses
        ' steps of 4, 0.4, 0.04 and 0.004. Setting j to 99 ends a pass after backing off one step.
        INCR = ARI.T1wb - ARI.T21
        For i = 1 To 4
            INCR /= 10
            For j = 1 To 10
                ARI.T21 += INCR
                If ARISatVaporPress(ARI.T21) > Pvap Then ARI.T21 -= INCR : j = 99
            Next j
        Next i

        ' A dew point below the inlet water temperature means no condensation: the whole surface
        ' AO counts as dry, and H21 is left unchanged.
        If ARI.T21 < ARI.TW1 Then
            ARI.AC = ARI.AO
            ARI.ACD = ARI.AO
            ARI.ACW = 0
            Exit Sub
        End If

        ARI.X = ARIAbsUmidity(ARI.T21, ARI.T21, ARI.Pbatter)
        ARI.EnthJ = AirEnthal(ARI.T21, ARI.X)
        ' Enthalpy from AirEnthal is multiplied by F4 (4.1868) into the units of the other
        ' enthalpy fields.
        ARI.H21 = ARI.EnthJ * ARI.F4
    End Sub

    Public Sub FindSurfTemp()
        Dim i, j As Short
        Dim TTMax, TTmin, TT, INCR, HTT As Single

        TTMax = ARI.T21
        TTmin = ARI.TWm
        ' For spray coils the bounds are swapped, so the search runs from the dew point up to the
        ' mean water temperature.
        If ARI.IsSprayCoil Then
            TTmin = ARI.T21
            TTMax = ARI.TWm
        End If

        INCR = TTMax - TTmin
        ARI.TSM = TTmin
        For i = 1 To 4
            INCR /= 10
            For j = 1 To 10
                ARI.TSM += INCR
                ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
                HTT = ARI.EnthJ * ARI.F4
                TT = ARI.TWm + ARI.CAppr * (ARI.HM - HTT)
                If TT < ARI.TSM Then Exit For
            Next j
            ' Stepping back one increment restarts the next, finer pass from the last point where
            ' TT was not yet below TSM.
            ARI.TSM -= INCR
        Next i
    End Sub

    Public Sub SurfTempAtInlet()
        Dim i, j As Short
        Dim TT, INCR As Single
        Dim TTMax, TTmin As Single

        TTMax = ARI.t1
        TTmin = ARI.TW2
        If ARI.IsSprayCoil Then
            TTmin = ARI.T21
            TTMax = ARI.TW1
            ' For spray coils, a water outlet temperature below the dew point lowers the search
            ' floor to it.
            If ARI.TW2 < TTmin Then TTmin = ARI.TW2
        End If

        INCR = TTMax - TTmin
        ARI.TS1 = TTmin
        For i = 1 To 4
            INCR /= 10
            For j = 1 To 10
                ARI.TS1 += INCR
                ARI.X = ARIAbsUmidity(ARI.TS1, ARI.TS1, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS1, ARI.X)
                ARI.HS1 = ARI.EnthJ * ARI.F4
                TT = ARI.TW2 + ARI.C * (ARI.h1 - ARI.HS1)
                ' After a back-off, HS1 and X still hold the values from the trial point one
                ' increment above the returned TS1.
                If TT < ARI.TS1 Then ARI.TS1 -= INCR : j = 99
            Next j
        Next i
    End Sub

    Public Sub SurfTemAtOutlet()
        Dim i, j As Short
        Dim TT, INCR As Single
        Dim TTMax, TTmin As Single

        TTMax = ARI.t1
        TTmin = ARI.TW1
        If ARI.IsSprayCoil Then
            TTmin = ARI.T21
            TTMax = ARI.TW1
        End If

        INCR = TTMax - TTmin
        ARI.TS2 = TTmin
        For i = 1 To 4
            INCR /= 10
            For j = 1 To 10
                ARI.TS2 += INCR
                ARI.X = ARIAbsUmidity(ARI.TS2, ARI.TS2, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS2, ARI.X)
                ARI.HS2 = ARI.EnthJ * ARI.F4
                ' The crossing condition matches the inlet search, but uses inlet water TW1 and
                ' leaving enthalpy H2.
                TT = ARI.TW1 + ARI.C * (ARI.H2 - ARI.HS2)
                If TT < ARI.TS2 Then Exit For
            Next j
            ARI.TS2 -= INCR
        Next i
    End Sub

    Public Sub EffectSurfTemp()
        Dim i, j As Short
        Dim HES, INCR As Single
        Dim TTMax, TTmin As Single

        TTMax = ARI.t1
        TTmin = ARI.TW1
        If ARI.IsSprayCoil Then
            TTmin = ARI.T21
            TTMax = ARI.TW1
        End If
        INCR = TTMax - TTmin
        ARI.TES = TTmin
        For i = 1 To 4
            INCR /= 10
            For j = 1 To 10
                ARI.TES += INCR
                ARI.X = ARIAbsUmidity(ARI.TES, ARI.TES, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TES, ARI.X)
                HES = ARI.EnthJ * ARI.F4
                ' ARI.HES is the target enthalpy; the local HES holds the saturated enthalpy at
                ' the trial temperature.
                If HES > ARI.HES Then Exit For
            Next j
            ARI.TES -= INCR
        Next i
    End Sub

    Public Sub LeavingCondit()
        Dim i, j As Short
        Dim Dbu, HH2, HU2 As Single

        HH2 = ARI.H2 / ARI.F4
        ' H2 is divided by F4 for SaturTemp, and the leaving dry bulb is raised to at least that
        ' saturation temperature.
        HU2 = SaturTemp(HH2, ARI.PRESS)
        If ARI.t2 < HU2 Then ARI.t2 = HU2
        HU2 = ARI.t2
        HH2 = ARI.TW1
        If ARI.IsSprayCoil Then
            HH2 = ARI.T21
            HU2 = ARI.t2
        End If

        ' Five passes rather than four give a finer final step: one hundred-thousandth of the span
        ' between the water (or dew-point) temperature and t2.
        Dbu = HU2 - HH2
        ARI.T2wb = HH2
        For i = 1 To 5
            Dbu /= 10
            For j = 1 To 10
                ARI.T2wb += Dbu
                ARI.X = ARIAbsUmidity(ARI.t2, ARI.T2wb, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.t2, ARI.X)
                If ARI.EnthJ * ARI.F4 > ARI.H2 Then Exit For
            Next j
            ARI.T2wb -= Dbu
        Next i
        ' x2 is the humidity ratio times 1000, the same scale as x1.
        ARI.x2 = ARI.X * 1000
        If ARI.IsSprayCoil Then GoTo 113
        ' Outside spray mode, air cannot leave wetter than it entered, so x2 is capped at x1 and X
        ' is reset to match.
        If ARI.x2 > ARI.x1 Then
            ARI.x2 = ARI.x1
            ARI.X = ARI.x2 / 1000
        End If
113:
        ARI.UR2 = ARIRelHum(ARI.t2, ARI.X, ARI.Pbatter)
        ' Humidity above 100% or a wet bulb above the dry bulb is treated as saturation: RH
        ' becomes 100 and t2 is set to the wet bulb.
        If ARI.UR2 > 100 Or ARI.T2wb > ARI.t2 Then ARI.UR2 = 100 : ARI.t2 = ARI.T2wb
    End Sub

    Public Sub calc4105()
        ' CROSS_FACTOR is reset to 1 on each call, so calc4105_DO never sees a value left by an
        ' earlier run.
        ARI.CROSS_FACTOR = 1
        calc4105_DO()
    End Sub

End Module
