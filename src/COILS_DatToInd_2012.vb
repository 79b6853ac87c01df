' Copies the text fields of ARI.Dati into the numeric CoilInputData used by the coil calculation,
' after switching ARI to metric units and calling GetTubFinCodes. Option flags packed into single
' characters are decoded with a bitwise And against character codes from ARI.COpt. Numeric text is
' parsed with Utils.DecP, and single-digit codes are read by subtracting 48 from their character
' code. Missing air density and air flow get defaults, and the fluid code chooses FunctionType,
' which fields feed TE and TU, and how FluidNum is renumbered. OutData is not touched here.
Imports VB = Microsoft.VisualBasic
Imports PELNEDOR.COILS_Module1_2012
Imports PELNEDOR.COILS_AriDataTyp_2012
Module COILS_DatToInd_2012


    Public Sub DatiToIndata(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)

        Dim A As Short

        Dim B As Short
        Dim TempNo As Short

        ARI.UNITS = 1 'METRIC UNITS FOR NEW CALCULATION PROGRAM
        'ALL THE SIZE INPUT IN THE DATABASE IS IN mm (EXCEPT QWI and QAI)

        GetTubFinCodes()

        ' Base values are set before the flag tests so that a flag only has to raise them; without
        ' this reset, a value left by an earlier call would survive when its flag is clear.
        InData.ARI410 = 0
        InData.HeaderSizeIdx = 0
        InData.CollMat = 1
        InData.Flang = 1
        InData.CFlang = 1
        InData.FrameMat = 0
        InData.Quality = 0
        ' Asc takes the code of the first character, whose bits act as flags; for example A = 5
        ' and a flag code 4 gives 5 And 4 = 4, which is nonzero, so that If is taken.
        A = Asc(ARI.Dati.ConstrOpt)
        B = Asc(ARI.Dati.ConstrOpt1)

        ' ElseIf gives ARIWithFactors precedence: when both bits are set, ARI410 ends as 1.
        If (B And Asc(ARI.COpt.ARIWithFactors)) Then
            InData.ARI410 = 1
        ElseIf (B And Asc(ARI.COpt.ARIWithoutFactors)) Then
            InData.ARI410 = 2
        End If
        If (A And Asc(ARI.COpt.CollSizeByVel)) Then InData.HeaderSizeIdx = 1
        If (A And Asc(ARI.COpt.CollMatCu)) Then InData.CollMat = 2
        If (A And Asc(ARI.COpt.WithFlanges)) Then InData.Flang = 2
        ' Tested after WithFlanges, so the Victaulic bit in B overrides the flange choice made
        ' from A.
        If (B And Asc(ARI.COpt.Victaulic)) Then InData.Flang = 3
        If (A And Asc(ARI.COpt.WithCFlanges)) Then InData.CFlang = 2

        ' Frame materials are tested in a fixed order and the first set bit wins.
        If (A And Asc(ARI.COpt.Frame304)) Then
            InData.FrameMat = 1
        ElseIf (A And Asc(ARI.COpt.Frame316)) Then
            InData.FrameMat = 2
        ElseIf (A And Asc(ARI.COpt.FrameAlu)) Then
            InData.FrameMat = 3
        ElseIf (A And Asc(ARI.COpt.FrameCopper)) Then
            InData.FrameMat = 4
        End If

        If (B And Asc(ARI.COpt.QualityStep1)) Then
            InData.Quality = 1
        ElseIf (B And Asc(ARI.COpt.QualityStep2)) Then
            InData.Quality = 2
        End If


        A = Asc(ARI.Dati.ConstrOpt1) And &H70

        InData.Val1 = 0
        ' Val1 is built as decimal digits: hundreds from one option and tens from the other, so
        ' both set gives 110.
        If ARI.Dati.OPTIONS And ARI.COpt.HHbacinella316 Then
            InData.Val1 = InData.Val1 + 100
        End If
        If ARI.Dati.OPTIONS And ARI.COpt.HHEliminatorFrameFor Then
            InData.Val1 = InData.Val1 + 10
        End If

        ' Subtracting 48 turns a digit character into its value, for example "3" (code 51) gives
        ' 3.
        InData.FixedCOILGEOM = Asc(ARI.Dati.Geometria) - 48

        InData.TubeMaterial = CInt(Utils.DecP(ARI.Dati.MatTubi))
        InData.TUBETHICK = Utils.DecP(ARI.Dati.SpessTub)
        InData.FinMaterial = CInt(Utils.DecP(ARI.Dati.MatAlet))
        InData.FINTHICK = Utils.DecP(ARI.Dati.SpessAle)

        ' PA has special forms: "-1" gives -2, a leading F or f gives 0, an exact ".001" gives -1,
        ' and anything else is the parsed number.
        If Trim(ARI.Dati.PA) = "-1" Then
            InData.FixedFINSPACING = -2
        ElseIf UCase(Left(ARI.Dati.PA, 1)) = "F" Then
            InData.FixedFINSPACING = 0.0#
        Else
            InData.FixedFINSPACING = Utils.DecP(ARI.Dati.PA)
            ' Compared as raw text, so "0.001" or ".001 " with a space keeps the parsed value.
            If ARI.Dati.PA = ".001" Then InData.FixedFINSPACING = -1
        End If

        ' CInt rounds the parsed value to the nearest integer, with halves going to the even
        ' neighbour.
        InData.IA = CInt(Utils.DecP(ARI.Dati.a))
        InData.IBI = CInt(Utils.DecP(ARI.Dati.b))
        InData.PRI = Utils.DecP(ARI.Dati.KCALH)
        InData.QAI = Utils.DecP(ARI.Dati.m3h)
        InData.AirDens = Utils.DecP(ARI.Dati.KGM3)
        InData.VAI = Utils.DecP(ARI.Dati.VA)
        InData.t1 = Utils.DecP(ARI.Dati.t1)
        InData.t2i = Utils.DecP(ARI.Dati.t2)
        InData.QWI = Utils.DecP(ARI.Dati.litrih)

        InData.TE = Utils.DecP(ARI.Dati.TE)
        InData.TU = Utils.DecP(ARI.Dati.TU)
        InData.NCI = CInt(Utils.DecP(ARI.Dati.NCI))
        InData.NcGas = CInt(Utils.DecP(ARI.Dati.NcGas))
        InData.ConnDiam = 0
        InData.NRI = CInt(Utils.DecP(ARI.Dati.NR))
        InData.FC = Utils.DecP(ARI.Dati.FC)
        InData.DWI = Utils.DecP(ARI.Dati.DpwMax)
        InData.CHANGE = 0
        InData.PriceFactorP40 = Utils.DecP(ARI.Dati.CoeffPrezzo)

        InData.FluidNum = Asc(ARI.Dati.FluidoInt) - 48

        InData.GLYCOLTEMP = Utils.DecP(ARI.Dati.TMED)
        InData.GLYCOLCONC = Utils.DecP(ARI.Dati.Perc)
        InData.KI = Utils.DecP(ARI.Dati.conducib)
        InData.CPI = Utils.DecP(ARI.Dati.calSpec)
        InData.VLI = Utils.DecP(ARI.Dati.viscos)
        InData.gl = Utils.DecP(ARI.Dati.PesoSpec)

        InData.UR = Utils.DecP(ARI.Dati.UR1)
        InData.WB = Utils.DecP(ARI.Dati.TBU1)
        InData.U2I = Utils.DecP(ARI.Dati.UR2)
        If ARI.Dati.OverallFinned = "O" Then
            InData.Overall = 1
        Else
            InData.Overall = 0
        End If
        InData.PosizVap = CInt(Utils.DecP(ARI.Dati.PosizVap))

        InData.TOLER = Utils.DecP(ARI.Dati.TOLER)

        InData.OWNER = "GARLAVIA"

        ' A zero density counts as not given; the default must be set before the next line divides
        ' by it. For example kgh 2450 with 1.225 gives QAI 2000.
        If InData.AirDens = 0.0# Then InData.AirDens = 1.225
        If InData.QAI = 0.0# Then InData.QAI = Utils.DecP(ARI.Dati.kgh) / InData.AirDens

        ' The mapping is 1 to type 1, 2 to type 5, 3 and 4 to types 3 and 4 (TE and TU re-read
        ' from trtv and TliqTsurr), and any other code to type 2.
        If InData.FluidNum = 1 Then
            InData.FunctionType = 1
        ElseIf InData.FluidNum = 2 Then
            'NEW BRINE
            InData.FunctionType = 5
        ElseIf InData.FluidNum = 3 Then
            InData.FunctionType = 3
            InData.TE = Utils.DecP(ARI.Dati.trtv)
            InData.TU = Utils.DecP(ARI.Dati.TliqTsurr)
        ElseIf InData.FluidNum = 4 Then
            InData.FunctionType = 4
            InData.TE = Utils.DecP(ARI.Dati.trtv)
            InData.TU = Utils.DecP(ARI.Dati.TliqTsurr)

            ' For type 4, FluidNum is replaced by the refrigerant number field.
            InData.FluidNum = CInt(Utils.DecP(ARI.Dati.numRefrig))

            ' Code 15 means the refrigerant comes from the NewRefr character; it is translated
            ' from FreoCod to FreoCodOld numbering, and codes not listed pass through unchanged.
            If InData.FluidNum = 15 Then
                'The refrigerant number is in the new table
                ARI.NewRefNum = Asc(ARI.Dati.NewRefr)

                TempNo = ARI.NewRefNum
                Select Case TempNo
                    Case ARI.FreoCod.R12
                        TempNo = ARI.FreoCodOld.R12

                    Case ARI.FreoCod.R22
                        TempNo = ARI.FreoCodOld.R22

                    Case ARI.FreoCod.R502
                        TempNo = ARI.FreoCodOld.R502

                    Case ARI.FreoCod.R134a
                        TempNo = ARI.FreoCodOld.R134a

                    Case ARI.FreoCod.Ammonia
                        TempNo = ARI.FreoCodOld.NH3

                    Case ARI.FreoCod.R407C
                        TempNo = ARI.FreoCodOld.R407C

                    Case ARI.FreoCod.R404A
                        TempNo = ARI.FreoCodOld.R404A

                    Case ARI.FreoCod.R124
                        TempNo = ARI.FreoCodOld.R124

                    Case ARI.FreoCod.R507
                        TempNo = ARI.FreoCodOld.R507

                    Case ARI.FreoCod.R410A
                        TempNo = ARI.FreoCodOld.R410A

                        'NEW BRINE
                    Case ARI.FreoCod.Steam
                        TempNo = ARI.FreoCodOld.R718

                        'NEW REFRIG
                    Case ARI.FreoCod.R402A
                        TempNo = ARI.FreoCodOld.R402A
                    Case ARI.FreoCod.R227
                        TempNo = ARI.FreoCodOld.R227
                    Case ARI.FreoCod.R23
                        TempNo = ARI.FreoCodOld.R23
                End Select

                InData.FluidNum = TempNo
            End If

            ' Val2 is set only in this branch, from bit 1 of OPTIONS.
            InData.Val2 = 0
            If ARI.Dati.OPTIONS And 1 Then
                InData.Val2 = 1
            End If
        Else
            ' Remaining codes are shifted down by 5, so 8 becomes 3; 5 also becomes 1 by the same
            ' rule.
            InData.FunctionType = 2
            If InData.FluidNum = 5 Then
                InData.FluidNum = 1
            Else
                InData.FluidNum = InData.FluidNum - 5
            End If
        End If

        ' For a twin coil, a J1 such as "=1500" replaces PRI with -1500.
        If ARI.TwinCoil Then
            If Left(ARI.Dati.J1, 1) = "=" Then
                InData.PRI = -Utils.DecP(Mid(ARI.Dati.J1, 2))
            End If
        End If
    End Sub
End Module
