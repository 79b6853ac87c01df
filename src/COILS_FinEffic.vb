' Computes ARI.RF by looking up a value in a fixed two-way table, indexed by ARI.RR over rows ZZ
' and by a parameter X, built from ARI.w, ARI.f, ARI.KF and ARI.YF, over columns TabX. FinEffic
' fills the table on first use through SetFixedValues. It then picks three rows and three columns,
' runs three quadratic fits along the rows and one along the columns through ARIInterpola, and
' does the last fit on logarithms for the upper columns. All working values live in module fields
' and the shared Intpl structure, which ARIInterpola reads and overwrites, so P1 to P3, tx1 to TX3
' and T must be set before each call.
Imports VB = Microsoft.VisualBasic
Imports PELNEDOR.COILS_Module1_2012
Imports PELNEDOR.COILS_AriDataTyp_2012

Module COILS_FinEffic


    ''' <summary>
    ''' Three sample points (tx, P), the argument T, the quadratic coefficients and the result P; X
    ''' keeps the column lookup value between steps.
    ''' </summary>
    Private Structure InterpolData
        Dim P1 As Single
        Dim P2 As Single
        Dim P3 As Single
        Dim a1 As Single
        Dim B1 As Single
        Dim C1 As Single
        Dim tx1 As Single
        Dim TX2 As Single
        Dim TX3 As Single
        Dim P As Single
        Dim T As Single
        Dim X As Single
    End Structure

    Private Intpl As InterpolData

    ''' <summary>
    ''' NZ doubles as the initialised flag: it is 0 until SetFixedValues sets it to 5.
    ''' </summary>
    Private NZ, NX, NX1 As Short
    Private TabX(15) As Single, TabP(5, 15) As Single, TabF(3) As Single
    Private EFFN, ETA, EFF, z As Single
    Private YJ, JX, ix, IZ, I, trov As Short
    Private ZZ(5) As Single

    Sub FinEffic()

        ' With NF zero, RF is zero and no lookup is done.
        If (ARI.NF = 0) Then
            ARI.RF = 0.0#
            'CORRECT THIS FOR DRY COILS
            Exit Sub
        End If

        If NZ <> 5 Then Call SetFixedValues()

        Intpl.X = ARI.w * System.Math.Sqrt(2.0! * ARI.f / (ARI.KF * 1000.0! * ARI.YF))
        z = ARI.RR
        trov = 0
        For I = 1 To NZ - 1
            If z >= ZZ(I + 1) Then
                trov = -1
                Exit For
            End If
        Next
        ' trov is -1 (True) only when a row was found; otherwise RF is set to 10000.
        If Not trov Then
            ARI.RF = 10000.0#
            Exit Sub
        End If
        ' Clamped so that I+2 stays within NZ; z = 1.2 finds I = 4 and uses rows 3 to 5.
        If I > NZ - 2 Then I = NZ - 2
        IZ = I
        Intpl.tx1 = ZZ(I)
        Intpl.TX2 = ZZ(I + 1)
        Intpl.TX3 = ZZ(I + 2)
        trov = 0

        For I = 1 To NX
            If Intpl.X <= TabX(I + 1) Then
                trov = -1
                Exit For
            End If
        Next

        If I > NX - 2 Then I = NX - 2
        ' Keeps linear fits within columns 1 to 9; log fits start at column 9.
        If I = NX1 - 1 Then I = NX1 - 2

        ix = I

        For JX = 1 To 3
            YJ = ix + JX - 1
            ' T is reset on every pass because ARIInterpola shifts it by TX2.
            Intpl.T = z
            Intpl.P1 = TabP(IZ, YJ)
            Intpl.P2 = TabP(IZ + 1, YJ)
            Intpl.P3 = TabP(IZ + 2, YJ)

            ARIInterpola()
            TabF(JX) = Intpl.P
        Next JX

        Intpl.P1 = TabF(1)
        Intpl.P2 = TabF(2)
        Intpl.P3 = TabF(3)
        Intpl.tx1 = TabX(ix)
        Intpl.TX2 = TabX(ix + 1)
        Intpl.TX3 = TabX(ix + 2)
        Intpl.T = Intpl.X

        ' From column 9 (X 1.6) up, both the values and X are fitted as logarithms; all values
        ' there are positive, so the logs are defined.
        If ix >= NX1 Then
            Intpl.P1 = System.Math.Log(Intpl.P1)
            Intpl.P2 = System.Math.Log(Intpl.P2)
            Intpl.P3 = System.Math.Log(Intpl.P3)
            Intpl.tx1 = System.Math.Log(Intpl.tx1)
            Intpl.TX2 = System.Math.Log(Intpl.TX2)
            Intpl.TX3 = System.Math.Log(Intpl.TX3)
            Intpl.T = System.Math.Log(Intpl.T)
        End If

        ARIInterpola()
        If ix >= NX1 Then Intpl.P = System.Math.Exp(Intpl.P)
        ' Table entries are scaled by 1000, so column 1 (X = 0) gives 1.
        EFFN = Intpl.P / 1000I

        EFF = EFFN
        ' For example EFF 0.8, ASUP 90, AP 10 and AO 100 give ETA 0.82 and RF 0.18/(0.82·f).
        ETA = (EFF * ARI.ASUP + ARI.AP) / ARI.AO
        ARI.RF = (1.0! - ETA) / (ETA * ARI.f)
    End Sub

    ''' <summary>
    ''' Fits a quadratic through three points and evaluates it at T, centred on TX2: a1 is P2, C1 is
    ''' the second divided difference and B1 is the slope at TX2. The points (0,0), (1,1), (2,4) at
    ''' T 1.5 give C1 1, B1 2 and P 2.25. The tx values must be distinct.
    ''' </summary>
    Private Sub ARIInterpola()
        Intpl.T = Intpl.T - Intpl.TX2
        Intpl.a1 = Intpl.P2
        Intpl.C1 = (((Intpl.P1 - Intpl.P2) / (Intpl.tx1 - Intpl.TX2)) - ((Intpl.P3 - Intpl.P2) / (Intpl.TX3 - Intpl.TX2))) / (Intpl.tx1 - Intpl.TX3)
        Intpl.B1 = (Intpl.P3 - Intpl.P2) / (Intpl.TX3 - Intpl.TX2) - Intpl.C1 * (Intpl.TX3 - Intpl.TX2)
        Intpl.P = (Intpl.a1 + Intpl.B1 * Intpl.T + Intpl.C1 * Intpl.T * Intpl.T)
    End Sub

    Private Sub SetFixedValues()

        NZ = 5

        ' Rows must stay in descending order for the row search.
        ZZ(1) = 4.0#
        ZZ(2) = 3.0#
        ZZ(3) = 2.0#
        ZZ(4) = 1.4
        ZZ(5) = 1.0#

        NX = 13
        NX1 = 9

        'NOTE: TABP IS IN D/S

        TabX(1) = 0.0#
        ' Ascending, with wider steps after 1.6, where the log fit takes over.
        TabX(2) = 0.2
        TabX(3) = 0.4
        TabX(4) = 0.6
        TabX(5) = 0.8
        TabX(6) = 1.0#
        TabX(7) = 1.2
        TabX(8) = 1.4
        TabX(9) = 1.6
        TabX(10) = 2.0#
        TabX(11) = 3.0#
        TabX(12) = 4.0#
        TabX(13) = 6.0#

        ' TabP(row, column); each row falls as the column index grows, and within each column the
        ' values rise from row 1 to row 5.
        TabP(1, 1) = 1000.0#
        TabP(2, 1) = 1000.0#
        TabP(3, 1) = 1000.0#
        TabP(4, 1) = 1000.0#
        TabP(5, 1) = 1000.0#
        TabP(1, 2) = 963.0#
        TabP(2, 2) = 970.0#
        TabP(3, 2) = 974.0#
        TabP(4, 2) = 977.0#
        TabP(5, 2) = 980.0#
        TabP(1, 3) = 892.0#
        TabP(2, 3) = 915.0#
        TabP(3, 3) = 923.0#
        TabP(4, 3) = 933.0#
        TabP(5, 3) = 940.0#
        TabP(1, 4) = 801.0#
        TabP(2, 4) = 831.0#
        TabP(3, 4) = 855.0#
        TabP(4, 4) = 873.0#
        TabP(5, 4) = 892.0#
        TabP(1, 5) = 696.0#
        TabP(2, 5) = 734.0#
        TabP(3, 5) = 769.0#
        TabP(4, 5) = 802.0#
        TabP(5, 5) = 827.0#
        TabP(1, 6) = 608.0#
        TabP(2, 6) = 652.0#
        TabP(3, 6) = 686.0#
        TabP(4, 6) = 723.0#
        TabP(5, 6) = 757.0#
        TabP(1, 7) = 527.0#
        TabP(2, 7) = 569.0#
        TabP(3, 7) = 613.0#
        TabP(4, 7) = 654.0#
        TabP(5, 7) = 694.0#
        TabP(1, 8) = 458.0#
        TabP(2, 8) = 500.0#
        TabP(3, 8) = 546.0#
        TabP(4, 8) = 590.0#
        TabP(5, 8) = 632.0#
        TabP(1, 9) = 400.0#
        TabP(2, 9) = 443.0#
        TabP(3, 9) = 492.0#
        TabP(4, 9) = 540.0#
        TabP(5, 9) = 574.0#
        TabP(1, 10) = 306.0#
        TabP(2, 10) = 347.0#
        TabP(3, 10) = 391.0#
        TabP(4, 10) = 445.0#
        TabP(5, 10) = 480.0#
        TabP(1, 11) = 186.0#
        TabP(2, 11) = 218.0#
        TabP(3, 11) = 258.0#
        TabP(4, 11) = 298.0#
        TabP(5, 11) = 333.0#
        TabP(1, 12) = 129.0#
        TabP(2, 12) = 155.0#
        TabP(3, 12) = 189.0#
        TabP(4, 12) = 222.0#
        TabP(5, 12) = 253.0#
        TabP(1, 13) = 78.0#
        TabP(2, 13) = 93.0#
        TabP(3, 13) = 122.0#
        TabP(4, 13) = 149.0#
        TabP(5, 13) = 169.0#

    End Sub

End Module
