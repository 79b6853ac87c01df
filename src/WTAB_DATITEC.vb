' Loads coil construction data, per-speed airflow, sound, motor power, noise and throw figures,
' external-pressure factors, certification values and pressure curves from DataTables returned by
' TABELLE.XLS_CreateTable. The results go into the program's shared arrays and the FC(...)
' structures. Read_DATITEC is the only public entry point: it points the module field XLS_tb at
' one table after another and calls the private readers in a fixed sequence. Each reader walks its
' table with the shared row cursor RowPos, mostly by relative steps from where the previous reader
' stopped, so the call sequence and the skip counts together encode the sheet layout. Rows come
' into the Fld buffer through GetTxtLin5XLS, or are read cell by cell with ValFromField; the
' per-row helpers take FanTyp, SizeIdx, CoilIdx and SpeedIdx from module fields that the caller
' sets first.
Option Strict Off
Option Explicit On

Module WTAB_DATITEC

    ''' <summary>
    ''' Row buffer filled by GetTxtLin5XLS. Entries 1 to 40 hold the text of one row, shifted by
    ''' FLDShift, and entry 0 is never written by that routine. Readers index it with 1-based field
    ''' numbers that must match the column layout of the block being read.
    ''' </summary>
    Dim Fld(0 To 40) As String
    ''' <summary>
    ''' The speed, fan type, size, coil and coil-pair indices are shared by every reader. Callers
    ''' set them and the per-row helpers read them instead of taking parameters, so a helper writes
    ''' to whatever entry these point at when it is called.
    ''' </summary>
    Dim SpeedIdx As Short
    Dim FanTyp As Short
    Dim SizeIdx As Short
    Dim CoilIdx As Short
    Dim CoilTypeIdx As Short
    ''' <summary>
    ''' Slot used by the CVP and MT67 helpers for AirFlow, AirFlowReal and dBa. It is kept apart
    ''' from CoilIdx so the slot can differ from the batter coil index; for example, Read_MT67_data
    ''' stores coils 2 and 3 under slot 3.
    ''' </summary>
    Dim Coil_Idx_For_Airflow As Short
    ''' <summary>
    ''' The table currently being read. Read_DATITEC replaces it before the CRS_ECM, CERTIF_VALS,
    ''' MT_6_7 and CRSO readers, and ValFromField, StringFromField and GetTxtLin5XLS all read from
    ''' whatever it holds at that moment.
    ''' </summary>
    Dim XLS_tb As DataTable
    ''' <summary>
    ''' Shared row cursor into XLS_tb. GetTxtLin5XLS advances it by one after each row, and readers
    ''' add extra steps to jump over gap rows. ValFromField reads at it without moving it.
    ''' </summary>
    Dim RowPos As Short
    ''' <summary>
    ''' Filled from the CRS rows (FanTyp 4) by READ_BATTERIE_CRS_CCN_2_tubi and
    ''' READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo, indexed by size and coil. Read_CRS_ECM_data later
    ''' puts these values into CoeffFreddo of fan type 9.
    ''' </summary>
    Dim CoeffFreddo_CRS_ECM(0 To 4, 0 To 6) As Single

    ''' <summary>
    ''' Module-wide counters and the multiplier v read by DoOne. ReadCRTdata, Read_CRT_ECM_data and
    ''' Read_CRS_ECM_data loop with this i, while the subs that declare their own i shadow it.
    ''' </summary>
    Dim J As Short
    Dim k As Short
    Dim i As Short
    Dim v As Single
    ''' <summary>
    ''' Column offset for GetTxtLin5XLS: with 1, Fld(n) is column n; with 2, Fld(n) is column n+1.
    ''' It stays in force until the next assignment, including across reader calls, so each block
    ''' sets it before its first row.
    ''' </summary>
    Dim FLDShift As Short

    'Public Cross Air Flow Curves and Watts

    Public CRSO_m3h(,,) As Single
    ''' <summary>
    ''' Curve arrays filled by Read_CRSO_CURVES, indexed (column, speed 0..4, size
    ''' 0..NumModel(4)-1). CRSO_m3h holds the first row of each curve group, and Pascal and Watt
    ''' hold the two rows under it.
    ''' </summary>
    Public CRSO_Pascal(,,) As Single
    Public CRSO_Watt(,,) As Single
    ''' <summary>
    ''' Index of the last valid column of each CRSO curve, per (speed, size). It is -1 when the
    ''' first cell of the flow row is zero.
    ''' </summary>
    Public CRSO_max_col(,) As Integer

    ''' <summary>
    ''' Same scheme as the CRSO arrays, filled by Read_MTO_CURVES with 23 columns and NumModel(12)
    ''' sizes.
    ''' </summary>
    Public MT_m3h(,,) As Single
    Public MT_Pascal(,,) As Single
    Public MT_Watt(,,) As Single
    Public MT_max_col(,) As Integer


    ''' <summary>
    ''' Must run before anything reads the arrays it fills. The DATITEC readers from ReadSKDATA to
    ''' Read_CVP_data share one table and continue from each other's RowPos, so inserting, removing
    ''' or reordering any of them shifts every later block. ReadCRSdata must also run before
    ''' Read_CRS_ECM_data, which copies the batter entries of fan type 4 and the CoeffFreddo_CRS_ECM
    ''' values that ReadCRSdata fills.
    ''' </summary>
    Sub Read_DATITEC()

        XLS_tb = TABELLE.XLS_CreateTable("DATITEC", "", "")

        ReadSKDATA()
        ReadCRCdata()
        ReadCRSdata()
        ReadCCNdata()
        ReadCRRdata()

        ReadCRTdata()


        Read_CRT_ECM_data()

        ReadCRC_ECM_data()
        Read_MT67_data()
        Read_CVP_data()

        ' Switching tables does not reset RowPos. Read_CRS_ECM_data, Read_MTO_CURVES and
        ' Read_CRSO_CURVES each set it to 0 themselves, and Read_CERTIF drives it with its own
        ' loop.
        XLS_tb = TABELLE.XLS_CreateTable("CRS_ECM", "", "")

        Read_CRS_ECM_data()


        XLS_tb = TABELLE.XLS_CreateTable("CERTIF_VALS", "", "")

        Read_CERTIF()

        XLS_tb = TABELLE.XLS_CreateTable("MT_6_7", "", "")

        Read_MTO_CURVES()

        XLS_tb = TABELLE.XLS_CreateTable("CRSO", "", "")

        Read_CRSO_CURVES()

    End Sub

    ''' <summary>
    ''' Reads every row of the CERTIF_VALS table, using RowPos itself as the loop variable so
    ''' ValFromField reads the current row. Columns 3 to 8 give the six indexes into CERTIF_VALS and
    ''' columns 0 to 2 give the stored values. An empty cell reads as 0.
    ''' </summary>
    Private Sub Read_CERTIF()

        Dim FireTemp, Fan, Family, Size, Speed, Coil As Short
        Dim C As CERTIF_Data
        Dim ErrDs As Exception

        Try
            For RowPos = 0 To XLS_tb.Rows.Count - 1
                Family = CShort(ValFromField(3))
                ' A negative family value skips the whole row. A blank family cell reads as 0, so
                ' that row is stored under family 0.
                If Family >= 0 Then
                    ' CShort rounds the Double to the nearest integer, with halves going to the
                    ' even value (2.5 gives 2), and throws outside the Short range; the Catch
                    ' below reports that.
                    FireTemp = CShort(ValFromField(4))
                    Fan = CShort(ValFromField(5))
                    Size = CShort(ValFromField(6))
                    Speed = CShort(ValFromField(7))
                    Coil = CShort(ValFromField(8))

                    C.kPa = ValFromField(0)
                    C.kWTot = ValFromField(1)
                    ' With fan index 0 the column 2 value is not read, and kWSens takes the kWTot
                    ' value.
                    If Fan = 0 Then
                        C.kWSens = C.kWTot
                    Else
                        C.kWSens = ValFromField(2)
                    End If
                    ' C is reused across rows, but all three of its fields are assigned before
                    ' each store, so no value carries over from the previous row.
                    CERTIF_VALS(Family, FireTemp, Fan, Size, Speed, Coil) = C
                End If
            Next
        Catch ErrDs
            ' A failure in any row ends the loop there. Rows already stored stay, the remaining
            ' rows are not read, and the exception text goes to DoMsgBox.
            DoMsgBox(ErrDs.ToString, 30000)
        End Try

    End Sub

    ''' <summary>
    ''' Reads FanTyp 5 (sizes 0 to 6) and FanTyp 13 (sizes 1 to 5), starting at the absolute row 12;
    ''' every later DATITEC reader continues from the RowPos this sub leaves. The blocks come in
    ''' this order: single-coil rows, paired-coil rows, per-speed dBa and motor power, noise, and
    ''' throw distance for each fan type, and finally one row of voltages.
    ''' </summary>
    Private Sub ReadSKDATA()
        FLDShift = 1
        RowPos = 12

        FanTyp = 5
        CoilIdx = 1
        ' Coil 1 is the only coil read by the 2_tubi helper here, so its class is set once for the
        ' whole size loop.
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        ' FanTyp 5 uses size 0, so its loops start at 0; the FanTyp 13 loops run 1 to 5.
        For SizeIdx = 0 To 6
            READ_BATTERIE_SK_2_tubi()
        Next

        '***LOOP FOR 4 TUBE 1 ROW COIL
        RowPos = RowPos + 1
        FanTyp = 13
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To 5
            READ_BATTERIE_SK_2_tubi()
        Next
        '***
        FanTyp = 5
        ' Seven rows separate the FanTyp 13 single-coil block from the paired-coil block. Every
        ' later read is relative, so this count must match the sheet exactly.
        RowPos = RowPos + 7
        FLDShift = 2

        ' Coils 2 to 5 are the two pairs stored by READ_BATTERIE_SK_4_tubi. At coil 4 the class
        ' set here (2) differs from the FanTyp 13 class (1).
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTyp, 4) = 2
        CoilClassInXLS(FanTyp, 5) = 3

        For SizeIdx = 0 To 6
            ' Step 2 gives CoilTypeIdx 2 and then 4, so each size consumes two rows: the first
            ' fills coils 2 and 3, the second coils 4 and 5.
            For CoilTypeIdx = 2 To 4 Step 2
                READ_BATTERIE_SK_4_tubi()
            Next
        Next

        FanTyp = 13
        RowPos = RowPos + 1

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTyp, 4) = 1
        CoilClassInXLS(FanTyp, 5) = 3

        '***LOOP FOR 4 TUBE 1 ROW COIL
        For SizeIdx = 1 To 5
            For CoilTypeIdx = 2 To 4 Step 2
                READ_BATTERIE_SK_4_tubi()
            Next
        Next
        '***
        FanTyp = 5

        ' For each size, one row gives the dBa of speeds 1 to 3, copied to coils 1 to 3, and the
        ' motor power. The columns run from the highest speed down.
        RowPos = RowPos + 5
        For SizeIdx = 0 To 6
            'Max and min speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                For CoilIdx = 1 To 3
                    ' Speed 1 takes Fld(4) and speed 3 takes Fld(2). The same value goes to dBa of
                    ' coils 1, 2 and 3; coils 4 and 5 get no dBa in this sub.
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next
                ' Motor power uses the next three cells in the same reverse order: speed 1 from
                ' Fld(7), speed 3 from Fld(5).
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            'middle speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                ' Noise rating takes Fld(4) down to Fld(2) and noise criteria Fld(7) down to
                ' Fld(5), with speed 1 first.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        ' Each per-speed block follows the previous one after a one-row gap, so the sheet must
        ' keep exactly one row between them.
        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            'middle speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        ' Same three per-speed blocks for FanTyp 13, sizes 1 to 5, after a two-row gap.
        FanTyp = 13
        RowPos = RowPos + 2

        For SizeIdx = 1 To 5

            'Max and min speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To 5
            'middle speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To 5
            'middle speed
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        ' Last SK row: voltages for the three speeds, again with speed 1 in Fld(4) and speed 3 in
        ' Fld(2).
        GetTxtLin5XLS()
        For SpeedIdx = 1 To 3
            SK_ECM_3SPEEDS_VOLTS(SpeedIdx) = DecP(Fld(5 - SpeedIdx))
        Next


    End Sub
    ''' <summary>
    ''' Reads one row into batter(FanTyp, SizeIdx, CoilIdx) and the three-speed airflows, using the
    ''' indices the caller set. With FLDShift 1, Fld(n) is column n, so the coil fields sit in
    ''' columns 2 to 12.
    ''' </summary>
    Private Sub READ_BATTERIE_SK_2_tubi()
        GetTxtLin5XLS()

        ' CShort on the DecP result rounds to the nearest integer, with halves going to even, and
        ' throws when the value is outside the Short range.
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))

        ' AirFlow comes from Fld(15..17) and AirFlowReal from Fld(18..20), with speed 1 first in
        ' each group.
        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(17 + SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Reads one row and splits it into two coils. CoilTypeIdx takes the CoeffFreddo data from
    ''' Fld(1..6), and CoilTypeIdx + 1 takes the CoeffCaldo data from Fld(7..12). Both coils share
    ''' Tubes (Fld(15)), PassoAlette (Fld(13)), Geometria (Fld(16)) and the airflows. CoilIdx is
    ''' left at CoilTypeIdx + 1 on return.
    ''' </summary>
    Private Sub READ_BATTERIE_SK_4_tubi()
        GetTxtLin5XLS()

        ' CoilIdx is overwritten here, so a caller must not rely on its own CoilIdx value
        ' surviving this call.
        CoilIdx = CoilTypeIdx

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(15)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(3)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(16)))

        For SpeedIdx = 1 To 3
            ' Airflows come from Fld(19..21) and Fld(22..24). Both coils of the pair receive the
            ' same values.
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(21 + SpeedIdx))
        Next

        CoilIdx = CoilTypeIdx + 1

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(15)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(8)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(9)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(10)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(12))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(16)))

        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(21 + SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Reads FanTyp 1, sizes 1 to 9. Coils 1 and 4 come from one row each, and coils 2/3 and 5/6
    ''' from shared rows. Then follow dBa and motor power, fixed external pressures, pressure ratios
    ''' and the three standard speeds. A wrong size number in the standard-speed block stops the
    ''' program.
    ''' </summary>
    Private Sub ReadCRCdata()

        Dim i As Short

        FLDShift = 1

        ' This step is relative to the row where ReadSKDATA stopped.
        RowPos = RowPos + 5

        FanTyp = 1
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To 9
            ' One row feeds both coils. The _Freddo and _Caldo helpers do not fetch rows
            ' themselves; they take their fields from the Fld buffer loaded here.
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        FLDShift = 1
        RowPos = RowPos + 6

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        FLDShift = 1
        RowPos = RowPos + 3

        ' There are nine rows for coil 1 and then nine for coil 2. MotorW has no coil index, so
        ' the coil 2 rows overwrite what the coil 1 rows stored.
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                'Max and min speed
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    ' Six speeds in reverse order: dBa for speed 1 is in Fld(7) and for speed 6 in
                    ' Fld(2); MotorW for speed 1 is in Fld(13) and for speed 6 in Fld(8).
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 - SpeedIdx))
                Next
            Next
        Next


        ' Coils 3 to 6 have no dBa rows of their own and take coil 1's values.
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next


        ' These external pressures are fixed, not read from the sheet: 10, 20, 30, 40, 50.
        For i = 1 To 5
            FC(1).ExtPress(i) = i * 10
        Next

        FLDShift = 2

        RowPos = RowPos + 5

        ' Each size has six rows, one per speed, followed by three skipped rows, so one size
        ' occupies nine rows.
        For SizeIdx = 1 To 9
            'Max and min speed
            For SpeedIdx = 1 To 6

                GetTxtLin5XLS()
                For i = 0 To 5
                    ' Each cell is divided by Fld(1), so index 0 is 1 whenever Fld(1) is non-zero.
                    ' For example, cells 400, 360 and 300 give 1, 0.9 and 0.75.
                    FattPressEst_CRC_OnMaxM3h(i, SpeedIdx, SizeIdx) = DecP(Fld(i + 1)) / DecP(Fld(1))
                Next
            Next
            RowPos = RowPos + 3
        Next

        FLDShift = 2

        For SizeIdx = 1 To 9

            ' Fld(1) must equal the size number. A row count that went wrong earlier shows up here
            ' as a mismatch.
            GetTxtLin5XLS()

            ' When IsUser returns True for the given name, the size check is skipped and the rows
            ' are taken as they come.
            If IsUser("MELREMEX") Then
            ElseIf Val(Fld(1)) <> SizeIdx Then
                DoMsgBox("errore CRC standard speeds", 30000)
                ' The Return keeps any further rows from being read if control ever comes back
                ' from ExitProgImmediate.
                ExitProgImmediate()
                Return
            End If

            ' Standard speeds are taken in reverse: speed 1 from Fld(4), speed 3 from Fld(2).
            For SpeedIdx = 1 To 3
                CRC_standard_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))
            Next

        Next


    End Sub

    ''' <summary>
    ''' Same coil layout as the SK single-coil helper in Fld(2..12), but with six speeds.
    ''' AirFlowReal comes from Fld(15..20) and AirFlow from Fld(21..26), the opposite order to the
    ''' SK helper.
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_2_tubi()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(20 + SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Expects the caller to have loaded the row with GetTxtLin5XLS. It reads the CoeffFreddo half
    ''' of that row into coil CoilIdx.
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_4_tubi_Freddo()

        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(3)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(8)))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(18)))

        ' The airflows are taken from the same cells as in the _Caldo helper, so both coils of a
        ' row get identical airflows.
        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(20 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(26 + SpeedIdx))
        Next


    End Sub

    ''' <summary>
    ''' Caldo half of the same row: Fld(9..16), with Geometria shared with the _Freddo half at
    ''' Fld(18).
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_4_tubi_Caldo()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(16)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(10)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(11)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(12)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(18)))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(20 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(26 + SpeedIdx))
        Next


    End Sub

    ''' <summary>
    ''' Stores coil fields only; the CRR and CRT readers load airflows from separate blocks
    ''' afterwards.
    ''' </summary>
    Private Sub READ_BATTERIE_CRR_CRT_2_tubi()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))

    End Sub

    '****reads Crt (ecm or not ecm and crr)
    Private Sub ReadCRTdata()
        Dim FinalSzIdx As Short

        ' Reads FanTyp 2 with sizes up to NumModel(2). It takes one coil-1 row per size and paired
        ' coil 2/3 rows, then dBa, motor power and two airflow blocks per coil. It also sets fixed
        ' standard speeds and external pressures, and reads pressure factors.
        FanTyp = 2
        FinalSzIdx = NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next

        '* 0	Blank Coil					0	1	1	1
        '* 1	Direct Expansion			2	21	11	12
        '* 2	Chilled Water				2	14	14	22
        'Coil Raggruppati

        RowPos = RowPos + 4

        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        ' With FLDShift 2 set just above, the shared CRS/CCN/CRT helpers read their fields one
        ' column further right than with FLDShift 1.
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next

        RowPos = RowPos + 3
        CoilIdx = 1

        FLDShift = 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()

            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next

        Next

        ' Coil 1 and then coil 2 each have an AirFlowReal block and an AirFlow block, each block
        ' one row after the previous. Speed s is in Fld(s + 1), so speed 1 reads Fld(2).
        For CoilIdx = 1 To 2
            RowPos = RowPos + 1
            For SizeIdx = 1 To FinalSzIdx
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next
            Next
            RowPos = RowPos + 1
            For SizeIdx = 1 To FinalSzIdx
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next
            Next

        Next

        For CoilIdx = 2 To 3
            For SizeIdx = 1 To FinalSzIdx
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next
        ' Coil 3 has no airflow rows and takes coil 2's values.
        CoilIdx = 3
        For SizeIdx = 1 To FinalSzIdx
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next
        Next

        ' The standard speeds are fixed here: 5, 3 and 2 for entries 1 to 3.
        CRT_standard_speed(1) = 5
        CRT_standard_speed(2) = 3
        CRT_standard_speed(3) = 2

        FLDShift = 2
        For i = 1 To 3
            FC(2).ExtPress(i) = i * 5
        Next

        RowPos = RowPos + 4
        ' The rows run from speed 6 down to 1. Unlike the CRC factors, these cells are stored as
        ' read, not divided by the first cell.
        For SpeedIdx = 6 To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))

            Next
        Next


    End Sub

    ''' <summary>
    ''' Same layout as ReadCRTdata, for FanTyp 8. It uses three speeds and adds an
    ''' AirFlowRealHeating block between the AirFlowReal and AirFlow blocks of each coil.
    ''' </summary>
    Private Sub Read_CRT_ECM_data()

        FanTyp = 8

        Dim FinalSzIdx As Short = NumModel(FanTyp)
        Dim FinalSpIdx As Short

        FLDShift = 1
        RowPos = RowPos + 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next

        RowPos = RowPos + 4

        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next

        RowPos = RowPos + 3
        CoilIdx = 1
        FLDShift = 1

        FinalSpIdx = 3
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To FinalSpIdx
                ' With FinalSpIdx 3, speed 1 reads Fld(4) and speed 3 reads Fld(2).
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(2 + FinalSpIdx - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To FinalSpIdx
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(2 + FinalSpIdx - SpeedIdx))
            Next
        Next

        For CoilIdx = 1 To 2

            RowPos = RowPos + 1

            For SizeIdx = 1 To FinalSzIdx
                GetTxtLin5XLS()
                For SpeedIdx = 1 To FinalSpIdx
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next
            Next

            RowPos = RowPos + 1

            For SizeIdx = 1 To FinalSzIdx
                GetTxtLin5XLS()
                For SpeedIdx = 1 To FinalSpIdx
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next
            Next

            RowPos = RowPos + 1
            For SizeIdx = 1 To FinalSzIdx
                GetTxtLin5XLS()
                For SpeedIdx = 1 To FinalSpIdx
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next
            Next
        Next

        For CoilIdx = 2 To 3
            For SizeIdx = 1 To FinalSzIdx
                For SpeedIdx = 1 To FinalSpIdx
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next
        ' Coil 3 copies all three airflow kinds from coil 2, including AirFlowRealHeating.
        CoilIdx = 3
        For SizeIdx = 1 To FinalSzIdx
            For SpeedIdx = 1 To FinalSpIdx
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next
        Next

        FLDShift = 2
        For i = 1 To 3
            FC(8).ExtPress(i) = i * 5
        Next

        ' Three factor rows follow, speed 3 first, each storing Fld(1..3) as read.
        RowPos = RowPos + 4
        For SpeedIdx = FinalSpIdx To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_ECM_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads the CRS_ECM table from row 0 into the CRS_ECM arrays, then builds fan type 9 coil data
    ''' from fan type 4, so ReadCRSdata must have run first. The standard speeds are fixed numbers
    ''' computed or assigned here, not read from the sheet.
    ''' </summary>
    Private Sub Read_CRS_ECM_data()

        Dim FinalSpIdx As Short
        Dim FinalSzIdx As Short
        Dim SpIdx As Short
        Dim SpeedVuoti As Single
        Dim i2 As Integer

        FinalSzIdx = 3
        CRS_ECM_FullNumOfSpeeds = 19
        CRS_ECM_MaxNumOfSpeeds = 5

        ' Each value is (10 - SpeedVuoti) * 2 + 1: 1 gives 19, 3 gives 15, 5 gives 11, 7.5 gives 6
        ' and 10 gives 1.
        SpeedVuoti = 1
        CRS_ECM_standard_speed5(5) = (10 - SpeedVuoti) * 2 + 1
        SpeedVuoti = 3
        CRS_ECM_standard_speed5(4) = (10 - SpeedVuoti) * 2 + 1
        SpeedVuoti = 5
        CRS_ECM_standard_speed5(3) = (10 - SpeedVuoti) * 2 + 1
        SpeedVuoti = 7.5
        CRS_ECM_standard_speed5(2) = (10 - SpeedVuoti) * 2 + 1
        SpeedVuoti = 10
        CRS_ECM_standard_speed5(1) = (10 - SpeedVuoti) * 2 + 1

        CRS_ECM_standard_speed3(1, 3) = 11
        CRS_ECM_standard_speed3(2, 3) = 13
        CRS_ECM_standard_speed3(3, 3) = 12
        CRS_ECM_standard_speed3(1, 2) = 7
        CRS_ECM_standard_speed3(2, 2) = 9
        CRS_ECM_standard_speed3(3, 2) = 8
        CRS_ECM_standard_speed3(1, 1) = 3
        CRS_ECM_standard_speed3(2, 1) = 5
        CRS_ECM_standard_speed3(3, 1) = 4

        ' Arrays get indexes 0 to 19, but rows are stored from index 1, so index 0 keeps its
        ' default. ReDim without Preserve discards any earlier content.
        i2 = CRS_ECM_FullNumOfSpeeds
        ReDim CRS_ECM_VOLT(0 To i2)
        ReDim CRS_ECM_n3(0 To i2, 0 To FinalSzIdx, 0 To 3)
        ReDim CRS_ECM_n2(0 To i2, 0 To FinalSzIdx, 0 To 3)
        ReDim CRS_ECM_n(0 To i2, 0 To FinalSzIdx, 0 To 3)
        ReDim CRS_ECM_C(0 To i2, 0 To FinalSzIdx, 0 To 3)
        ReDim CRS_ECM_Pa(0 To i2, 0 To FinalSzIdx, 0 To 3)
        ReDim CRS_ECM_AirFlow(0 To i2)
        ReDim CRS_ECM_Motor_W(0 To i2)
        ReDim CRS_ECM_dBA(0 To i2)

        RowPos = 0
        ' There are nine blocks: the outer loop runs FinalSpIdx 1 to 3 and the inner SizeIdx 1 to
        ' 3. Each block has 19 data rows plus one skipped row, 180 rows in all. Block (FinalSpIdx
        ' 2, SizeIdx 3) therefore starts at row (1 * 3 + 2) * 20 = 100.
        For FinalSpIdx = 1 To 3
            For SizeIdx = 1 To FinalSzIdx
                i2 = 1
                For SpIdx = 1 To CRS_ECM_FullNumOfSpeeds
                    ' CRS_ECM_VOLT has no block index, so each block overwrites it and the values
                    ' of the last block remain.
                    CRS_ECM_VOLT(i2) = ValFromField(0)
                    ' For sizes 1 and 2 with FinalSpIdx 1 or 2, the rows carry three value
                    ' columns. The other blocks carry five, starting with n3 and ending with Pa,
                    ' so n3 and Pa of those first four blocks stay zero.
                    If SizeIdx <= 2 And FinalSpIdx <= 2 Then
                        CRS_ECM_n2(i2, SizeIdx, FinalSpIdx) = ValFromField(1)
                        CRS_ECM_n(i2, SizeIdx, FinalSpIdx) = ValFromField(2)
                        CRS_ECM_C(i2, SizeIdx, FinalSpIdx) = ValFromField(3)
                    Else
                        CRS_ECM_n3(i2, SizeIdx, FinalSpIdx) = ValFromField(1)
                        CRS_ECM_n2(i2, SizeIdx, FinalSpIdx) = ValFromField(2)
                        CRS_ECM_n(i2, SizeIdx, FinalSpIdx) = ValFromField(3)
                        CRS_ECM_C(i2, SizeIdx, FinalSpIdx) = ValFromField(4)
                        CRS_ECM_Pa(i2, SizeIdx, FinalSpIdx) = ValFromField(5)
                    End If
                    RowPos = RowPos + 1
                    i2 = i2 + 1
                Next
                RowPos = RowPos + 1
            Next
        Next

        '**** CONVERT CRS_ECM into CRS    ****
        '**********************************
        FanTyp = 4
        ' Copies coils 1 to 6 of fan type 4 into fan type 9, for sizes 1 to 3 only. CoeffFreddo is
        ' replaced with the value ReadCRSdata kept in CoeffFreddo_CRS_ECM.
        Dim FanType2 As Integer = 9
        For CoilIdx = 1 To 6

            For SizeIdx = 1 To FinalSzIdx
                CoilClassInXLS(FanType2, CoilIdx) = CoilClassInXLS(FanTyp, CoilIdx)

                batter(FanType2, SizeIdx, CoilIdx).Tubes = batter(FanTyp, SizeIdx, CoilIdx).Tubes
                batter(FanType2, SizeIdx, CoilIdx).Rows = batter(FanTyp, SizeIdx, CoilIdx).Rows
                batter(FanType2, SizeIdx, CoilIdx).FinLen = batter(FanTyp, SizeIdx, CoilIdx).FinLen
                batter(FanType2, SizeIdx, CoilIdx).Circuits = batter(FanTyp, SizeIdx, CoilIdx).Circuits
                batter(FanType2, SizeIdx, CoilIdx).TubiSaltati = batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati

                batter(FanType2, SizeIdx, CoilIdx).CoeffFreddo = CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx)
                batter(FanType2, SizeIdx, CoilIdx).LungEquivFreddo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo
                batter(FanType2, SizeIdx, CoilIdx).CoeffCaldo = batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo
                batter(FanType2, SizeIdx, CoilIdx).LungEquivCaldo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo
                batter(FanType2, SizeIdx, CoilIdx).PassoAlette = batter(FanTyp, SizeIdx, CoilIdx).PassoAlette
                batter(FanType2, SizeIdx, CoilIdx).Geometria = batter(FanTyp, SizeIdx, CoilIdx).Geometria
            Next
        Next

        ' Sets external pressures 5, 10, up to 80 for fan type 9.
        For i = 1 To 16
            FC(FanType2).ExtPress(i) = i * 5
        Next


    End Sub
    ''' <summary>
    ''' Reads FanTyp 10, sizes 1 to 9, with the same coil helpers as ReadCRCdata. Here the coil 1
    ''' and coil 4 blocks follow each other with no gap, and the coil 2/3 and coil 5/6 blocks also
    ''' run back to back.
    ''' </summary>
    Private Sub ReadCRC_ECM_data()

        Dim i As Short

        FLDShift = 1

        RowPos = RowPos + 6

        FanTyp = 10
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next


        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        FLDShift = 1

        RowPos = RowPos + 3

        ' Five speeds per row. MotorW is again overwritten by the coil 2 rows.
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                'Max and min speed
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 - SpeedIdx))
                Next
            Next
        Next


        ' Coils 3 to 6 take coil 1's dBa.
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next

        ' Sets external pressures 5, 10, up to 50.
        For i = 1 To 10
            FC(10).ExtPress(i) = i * 5
        Next
        FLDShift = 2

        RowPos = RowPos + 5

        Dim SizeIdxToSpeedIdx() As Short
        Dim SpeedIdx1 As Short
        ' Maps the row number SpeedIdx1 (1 to 8) to a speed. Rows 1, 3, 5, 6 and 8 give speeds 1,
        ' 2, 3, 4 and 5, and rows 2, 4 and 7 give 0.
        SizeIdxToSpeedIdx = {0, 1, 0, 2, 0, 3, 4, 0, 5}

        For SizeIdx = 1 To 9
            ' Sizes 1, 3, 5 and 8 have no rows in this block and consume none. Each other size has
            ' eight rows, followed by three skipped rows except after size 9.
            If SizeIdx = 1 Or SizeIdx = 3 Or SizeIdx = 5 Or SizeIdx = 8 Then
            Else
                'Max and min speed
                For SpeedIdx1 = 1 To 8
                    ' All rows mapped to 0 write speed slot 0, so that slot ends with the values
                    ' of row 7.
                    SpeedIdx = SizeIdxToSpeedIdx(SpeedIdx1)
                    GetTxtLin5XLS()
                    For i = 0 To 10
                        ' Each row gives eleven ratios, each cell divided by Fld(1).
                        FattPressEst_CRC_ECM_OnMaxM3h(i, SpeedIdx, SizeIdx) = DecP(Fld(i + 1)) / DecP(Fld(1))
                    Next
                Next
                If SizeIdx <> 9 Then
                    RowPos = RowPos + 3
                End If
            End If
        Next

        ' The standard speeds are fixed: 5, 3 and 1.
        CRC_ECM_standard_speed(1) = 5
        CRC_ECM_standard_speed(2) = 3
        CRC_ECM_standard_speed(3) = 1

    End Sub

    ''' <summary>
    ''' Coil fields are read as in the other single-coil helpers, plus PassoAlette2 from Fld(14).
    ''' Per-speed values go under Coil_Idx_For_Airflow, not CoilIdx. For speed s: AirFlowReal is
    ''' Fld(14 + s), dBa Fld(27 - s), MotorW Fld(33 - s) and AirFlow Fld(39 - s). Speed 1 therefore
    ''' reads Fld(15), Fld(26), Fld(32) and Fld(38).
    ''' </summary>
    Private Sub READ_BATTERIE_CVP()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(39 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(27 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(33 - SpeedIdx))

        Next

    End Sub

    ''' <summary>
    ''' Handles five speeds. AirFlowReal and AirFlow both come from Fld(15..19), and dBa runs from
    ''' Fld(24) for speed 1 down to Fld(20) for speed 5.
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_2_tubi()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(25 - SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Reads the Freddo half of a row the caller already loaded. For speed s, both airflows are
    ''' Fld(18 + s) and dBa is Fld(29 - s).
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_4_tubi_Freddo()

        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(3)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(8)))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(17)))

        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Caldo half of the same row, Fld(9..16), with Geometria at Fld(17) and the same per-speed
    ''' cells as the _Freddo helper.
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_4_tubi_Caldo()

        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(10)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(11)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(12)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(16)))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(17)))

        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next

    End Sub

    ''' <summary>
    ''' Single-coil row for the CRS (FanTyp 4) and CCN (FanTyp 6) readers, with fields that depend
    ''' on FanTyp.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_2_tubi()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(4)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(5)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(6)))
        ' For FanTyp 4, Fld(7) is kept in CoeffFreddo_CRS_ECM for Read_CRS_ECM_data, and batter
        ' takes Fld(14) instead.
        If FanTyp = 4 Then
            CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx) = DecP(Fld(7))
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(14))
        Else
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        End If
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(12)))
        If FanTyp = 6 Then
            batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))
        End If

        ' Only FanTyp 6 stores standard and special speeds here: three each, from Fld(15..17) and
        ' Fld(18..20), per size and coil.
        If FanTyp = 6 Then
            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(14 + SpeedIdx))
            Next
            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(17 + SpeedIdx))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Freddo half of a pre-loaded row for the CRS, CCN and CRT readers. For FanTyp 4, Fld(5) goes
    ''' to CoeffFreddo_CRS_ECM and batter takes Fld(17).
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()

        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(2)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(3)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(4)))
        If FanTyp = 4 Then
            CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx) = DecP(Fld(5))
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(17))
        Else
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        End If
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(8)))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(18)))

        ' For FanTyp 6, both halves store the same Fld(21..26) cells, each under its own coil
        ' index.
        If FanTyp = 6 Then
            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(20 + SpeedIdx))
            Next
            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Caldo half of the row: Fld(9..16), with Geometria at Fld(18).
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = CShort(DecP(Fld(16)))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = CShort(DecP(Fld(10)))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = CShort(DecP(Fld(11)))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = CShort(DecP(Fld(12)))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = CShort(DecP(Fld(18)))

        If FanTyp = 6 Then
            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(20 + SpeedIdx))
            Next
            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reads the CRSO table from row 0, one curve per size (NumModel(4) sizes) and speed (5
    ''' speeds). Each speed has five rows: flows, pressures, watts and two unread rows. Each size
    ''' ends with two more unread rows, so size s, speed p starts at row 27 * s + 5 * p; size 1,
    ''' speed 2 starts at row 37.
    ''' </summary>
    Private Sub Read_CRSO_CURVES()

        '*** Reads curve for Traditional Air unit

        Dim r1, r2, m, nc As Integer
        Dim TmpF As Single
        Dim FinalSzIdx, FinalSpIdx As Integer

        FinalSpIdx = 5
        FinalSzIdx = NumModel(4)
        ' Curves may use every column of the table; nc is the last column index.
        nc = XLS_tb.Columns.Count - 1
        RowPos = 0

        ReDim CRSO_m3h(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim CRSO_Pascal(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim CRSO_Watt(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim CRSO_max_col(0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)


        For SizeIdx = 0 To FinalSzIdx - 1

            For SpeedIdx = 0 To FinalSpIdx - 1
                ' m starts at nc, so a row without any zero keeps all of its columns.
                m = nc

                For r1 = 0 To nc
                    TmpF = ValFromField(r1)
                    ' The first zero, or empty cell (which reads as 0), ends the curve. Cells 100,
                    ' 200, 300, 0 give m = 2. A zero in the first cell gives m = -1, and the
                    ' Pascal and Watt loops below then do nothing.
                    If TmpF = 0 Then
                        m = r1 - 1
                        Exit For
                    Else
                        CRSO_m3h(r1, SpeedIdx, SizeIdx) = TmpF
                    End If
                Next
                CRSO_max_col(SpeedIdx, SizeIdx) = m

                ' The Pascal and Watt rows are read only up to m, so their length follows the flow
                ' row.
                RowPos = RowPos + 1
                For r2 = 0 To m
                    CRSO_Pascal(r2, SpeedIdx, SizeIdx) = ValFromField(r2)
                Next

                RowPos = RowPos + 1
                For r2 = 0 To m
                    CRSO_Watt(r2, SpeedIdx, SizeIdx) = ValFromField(r2)
                Next

                RowPos = RowPos + 3 'tre linee x riga

            Next

            RowPos = RowPos + 2

        Next

    End Sub

    ''' <summary>
    ''' Same layout as Read_CRSO_CURVES, for the MT_6_7 table and NumModel(12) sizes.
    ''' </summary>
    Private Sub Read_MTO_CURVES()

        '*** Reads curve for Traditional Air unit

        Dim r1, r2, m, nc As Integer
        Dim TmpF As Single
        Dim FinalSzIdx, FinalSpIdx As Integer

        FinalSpIdx = 5
        FinalSzIdx = NumModel(12)

        ' The column count is fixed at 23 (indexes 0 to 22) rather than following the table. A
        ' flow row without a zero is therefore read through column 22, and the table must have
        ' that many columns.
        nc = 22

        RowPos = 0

        ReDim MT_m3h(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim MT_Pascal(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim MT_Watt(0 To nc, 0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)
        ReDim MT_max_col(0 To FinalSpIdx - 1, 0 To FinalSzIdx - 1)


        For SizeIdx = 0 To FinalSzIdx - 1

            For SpeedIdx = 0 To FinalSpIdx - 1
                m = nc

                For r1 = 0 To nc
                    TmpF = ValFromField(r1)
                    If TmpF = 0 Then
                        m = r1 - 1
                        Exit For
                    Else
                        MT_m3h(r1, SpeedIdx, SizeIdx) = TmpF
                    End If
                Next
                MT_max_col(SpeedIdx, SizeIdx) = m

                RowPos = RowPos + 1
                For r2 = 0 To m
                    MT_Pascal(r2, SpeedIdx, SizeIdx) = ValFromField(r2)
                Next

                RowPos = RowPos + 1
                For r2 = 0 To m
                    MT_Watt(r2, SpeedIdx, SizeIdx) = ValFromField(r2)
                Next

                RowPos = RowPos + 3 'tre linee x riga

            Next

            RowPos = RowPos + 2

        Next

    End Sub

    ''' <summary>
    ''' Reads FanTyp 7: one coil-1 row per size with all per-speed values, then the standard-speed
    ''' rows. Unlike ReadCRCdata, a size-number mismatch here stops the program for every user.
    ''' </summary>
    Private Sub Read_CVP_data()

        Dim FinalSzIdx As Short

        FanTyp = 7
        FinalSzIdx = NumModel(FanTyp)

        FLDShift = 1

        RowPos = RowPos + 4
        CoilIdx = 1
        Coil_Idx_For_Airflow = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil

        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CVP()
        Next

        '****
        FLDShift = 2
        RowPos = RowPos + 3
        For SizeIdx = 1 To FinalSzIdx

            GetTxtLin5XLS()

            If Val(Fld(1)) <> SizeIdx Then
                DoMsgBox("errore CVP standard speeds", 30000)
                ExitProgImmediate()
                Return
            End If

            ' Speed 1 takes Fld(4) and speed 3 takes Fld(2).
            For SpeedIdx = 1 To 3
                CVP_standard_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))
            Next

        Next

    End Sub

    ''' <summary>
    ''' Reads FanTyp 12. Two single-coil blocks (coils 1 and 4, airflow slots 1 and 2) run back to
    ''' back, then four paired blocks are stored under airflow slots 3 to 6. Coils 2, 3, 5 and 6 are
    ''' each written by two blocks, and batter keeps the later write. Coil 3 ends with the slot-5
    ''' rows and coil 6 with the slot-6 rows. Coils 2 and 5 end with the slot-4 and slot-6 rows for
    ''' sizes up to 5.
    ''' </summary>
    Private Sub Read_MT67_data()

        Dim FinalSzIdx As Short

        FanTyp = 12
        FinalSzIdx = NumModel(FanTyp)

        FLDShift = 1

        RowPos = RowPos + 4
        CoilIdx = 1
        Coil_Idx_For_Airflow = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil
        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_MT67_2_tubi()
        Next
        CoilIdx = 4
        Coil_Idx_For_Airflow = 2
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_MT67_2_tubi()
        Next
        '******

        Coil_Idx_For_Airflow = 3
        ' The paired blocks follow the single-coil rows after a four-row gap and then run back to
        ' back with no further gaps.
        RowPos = RowPos + 4
        FLDShift = 2

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 2
            CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil
            READ_BATTERIE_MT67_4_tubi_Freddo()
            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next

        Coil_Idx_For_Airflow = 4
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            ' Sizes above 5 still consume their row but store nothing from it.
            If SizeIdx <= 5 Then
                CoilIdx = 2
                CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil
                READ_BATTERIE_MT67_4_tubi_Freddo()
                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If
        Next

        Coil_Idx_For_Airflow = 5
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 5
            CoilClassInXLS(FanTyp, CoilIdx) = 2
            READ_BATTERIE_MT67_4_tubi_Freddo()
            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next

        Coil_Idx_For_Airflow = 6
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            If SizeIdx <= 5 Then
                CoilIdx = 5
                CoilClassInXLS(FanTyp, CoilIdx) = 2
                READ_BATTERIE_MT67_4_tubi_Freddo()
                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If
        Next

    End Sub
    ''' <summary>
    ''' Reads FanTyp 6 and mirrors it into index 11 (SccfvSzIdx). Coil rows are copied entry by
    ''' entry. The per-speed rows hold the FanTyp 6 values in Fld(1..6) and the index 11 values in
    ''' Fld(10..15), and the latter are stored one speed slot lower (0 to 5).
    ''' </summary>
    Private Sub ReadCCNdata()

        Dim SccfvSzIdx As Short = 11
        Dim FinalSzIdx As Short
        Dim FanType2, FanType3 As Integer
        Dim len As Short

        FanTyp = 6

        FinalSzIdx = NumModel(FanTyp)

        FLDShift = 1

        RowPos = RowPos + 4
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil
        CoilClassInXLS(SccfvSzIdx, CoilIdx) = 1 'Blank Coil
        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRS_CCN_2_tubi()
            ' Each coil read for FanTyp 6 is assigned to the same size and coil under index 11.
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)
        Next
        FLDShift = 1

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        CoilClassInXLS(SccfvSzIdx, CoilIdx) = 2
        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRS_CCN_2_tubi()
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)
        Next
        RowPos = RowPos + 4

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(SccfvSzIdx, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(SccfvSzIdx, 3) = 3

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)
        Next
        ' CoilClassInXLS for coils 5 and 6 is set for FanTyp 6 only.
        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
            batter(SccfvSzIdx, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)
        Next

        FLDShift = 2

        ' A single row holds the voltages in Fld(10..15): slot 5 gets Fld(10) and slot 0 gets
        ' Fld(15).
        GetTxtLin5XLS()
        len = 1
        For SpeedIdx = 6 To 1 Step -1
            CCN_ECM_5SPEEDS_VOLTS(SpeedIdx - 1) = DecP(Fld(len + 9))
            len = len + 1
        Next


        RowPos = RowPos + 2
        CoilIdx = 1

        ' Columns run from speed 6 down. FanTyp 6 speed 6 takes Fld(1) and speed 1 takes Fld(6);
        ' index 11 slot 5 takes Fld(10) and slot 0 takes Fld(15).
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).dBa(CoilIdx) = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx

            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).MotorW = DecP(Fld(len + 9))
                len = len + 1
            Next

        Next

        RowPos = RowPos + 1

        ' The two airflow blocks run forward instead: speed 1 takes Fld(1), and under index 11
        ' slot 0 takes Fld(10).
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlowReal(CoilIdx) = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlow(CoilIdx) = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseRating = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseCriteria = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        ' In the sheet, the heating throw-distance block comes before the cooling one.
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceHeating = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            len = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(len))
                FC(SccfvSzIdx).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceCooling = DecP(Fld(len + 9))
                len = len + 1
            Next
        Next

        '*** reads the coil 2 datas DAL COIL 1
        For FanType3 = 1 To 2
            ' Pass 1 works on FanTyp 6 and pass 2 on index 11.
            If FanType3 = 1 Then
                FanType2 = FanTyp
            End If
            If FanType3 = 2 Then
                FanType2 = SccfvSzIdx
            End If

            For CoilIdx = 2 To 6

                For SizeIdx = 1 To FinalSzIdx
                    ' Coils 2 to 6 take coil 1's dBa and airflows for speeds 1 to 6. Slot 0 of
                    ' index 11 is not copied and stays only in coil 1.
                    For SpeedIdx = 1 To 6
                        FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                        FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                        FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanType2).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                    Next
                Next

            Next
        Next
        ' The standard speeds are fixed: 5, 3 and 1.
        CCN_ECM_standard_speed(1) = 5
        CCN_ECM_standard_speed(2) = 3
        CCN_ECM_standard_speed(3) = 1

    End Sub

    ''' <summary>
    ''' Reads FanTyp 3, coil 1 only. The coil rows come first, then four per-size blocks of three
    ''' speeds (dBa, MotorW, AirFlowReal, AirFlow), each after a one-row skip.
    ''' </summary>
    Private Sub ReadCRRdata()

        FLDShift = 1

        RowPos = RowPos + 4
        FanTyp = 3

        Dim FinalSzIdx As Short = NumModel(FanTyp)

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil
        'Onde non avere troppi highlights (coil A highlight e poi coil B)
        '* 0	Blank Coil					0	1	1	1
        '* 1	Direct Expansion			2	21	11	12 (troppi highlights)
        '* 2	Chilled Water				2	14	14	22 (troppi highlights)

        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next

        RowPos = RowPos + 3
        CoilIdx = 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            ' dBa and MotorW read speed 1 from Fld(4); the airflow blocks below read speed 1 from
            ' Fld(2).
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1

        CoilIdx = 1
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next
        Next

        RowPos = RowPos + 1
        CoilIdx = 1
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next
        Next


    End Sub

    ''' <summary>
    ''' Reads FanTyp 4 with a fixed four sizes. It takes the coil rows, five-speed dBa, motor power
    ''' and airflow blocks, external pressures from the sheet and pressure ratios. Its batter
    ''' entries and CoeffFreddo_CRS_ECM values feed Read_CRS_ECM_data later.
    ''' </summary>
    Private Sub ReadCRSdata()

        Dim i As Short
        Dim FinalSzIdx As Short = 4

        Dim sp1, sp2, sp3, sp4 As Short
        FLDShift = 1

        RowPos = RowPos + 4
        FanTyp = 4

        '* 0	Blank Coil					0	1	1	1
        '* 1	Direct Expansion			2	21	11	12 (troppi highlights)
        '* 2	Chilled Water				2	14	14	22 (troppi highlights)

        'ridotto highlight su due linee

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1 'Blank Coil

        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next
        FLDShift = 1

        ' A single row separates the coil-1 block from the coil-4 block.
        RowPos = RowPos + 1

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2 'direct ex
        For SizeIdx = 1 To FinalSzIdx
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next

        RowPos = RowPos + 4

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next
        RowPos = RowPos + 1
        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next

        FLDShift = 2
        RowPos = RowPos + 3

        CoilIdx = 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            sp1 = 1
            ' Reverse order: speed 5 takes Fld(1) and speed 1 takes Fld(5). With FLDShift 2 these
            ' are columns 2 to 6.
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(sp1))
                sp1 = sp1 + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            sp2 = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(sp2))
                sp2 = sp2 + 1
            Next
        Next

        RowPos = RowPos + 1

        ' The airflows run forward, with speed 1 from Fld(1).
        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            sp3 = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(sp3))
                sp3 = sp3 + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To FinalSzIdx
            GetTxtLin5XLS()
            sp4 = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(sp4))
                sp4 = sp4 + 1
            Next
        Next
        ' Coils 2 to 6 have no per-speed rows and take coil 1's values.
        For CoilIdx = 2 To 6
            For SizeIdx = 1 To FinalSzIdx
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                Next
            Next
        Next

        ' One row holds eight external pressures in Fld(2..9).
        RowPos = RowPos + 3
        GetTxtLin5XLS()
        For i = 1 To 8
            FC(FanTyp).ExtPress(i) = DecP(Fld(i + 1))
        Next

        ' Each size has five rows, one per speed, with no gap between sizes. Each row gives nine
        ' ratios, each cell divided by Fld(1).
        For SizeIdx = 1 To FinalSzIdx
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()
                For i = 0 To 8
                    FattPressEst_CRS_OnMaxM3h(i, SpeedIdx, SizeIdx) = DecP(Fld(i + 1)) / DecP(Fld(1))
                Next
            Next
        Next


        For SpeedIdx = 1 To 3
            ' The standard speeds are fixed at 4, 3 and 2 for entries 1 to 3.
            CRS_standard_speed(SpeedIdx) = 5 - SpeedIdx
        Next

    End Sub


    ''' <summary>
    ''' Copies up to 40 cells of row RowPos into Fld(1..40) as text, starting at column FLDShift,
    ''' then advances RowPos. With a 30-column table and FLDShift 2, Fld(1..28) get columns 2 to 29
    ''' and Fld(29..40) are empty strings. Indexes past the table's end therefore give empty text
    ''' here instead of an exception.
    ''' </summary>
    Private Sub GetTxtLin5XLS()

        Dim MaxCol, CellIdx, ndx As Short
        MaxCol = 40
        For CellIdx = 1 To MaxCol
            ' Clearing each cell first means no text from the previous row survives in Fld.
            Fld(CellIdx) = ""
            ndx = CellIdx - 1 + FLDShift
            If ndx <= XLS_tb.Columns.Count - 1 Then
                Fld(CellIdx) = StringFromField(ndx)
            Else
                Fld(CellIdx) = ""
            End If
        Next
        ' Because this routine advances the cursor, readers only add the gaps between blocks, not
        ' one step per row.
        RowPos = RowPos + 1
    End Sub

    ''' <summary>
    ''' For sizes 1 to 5, speeds 1 to 3 and entries 1 to 11, sets layer k of
    ''' FattPressEstM3OnMaxM3hMT to layer J times v. J, k and v are module fields and must be set
    ''' before the call.
    ''' </summary>
    Private Sub DoOne()

        For SizeIdx = 1 To 5

            For SpeedIdx = 1 To 3

                For i = 1 To 11
                    FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, k) = FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, J) * v
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads column FieldIndex of row RowPos without moving the cursor, and a null cell gives 0.
    ''' Other values go through an implicit conversion to Double under Option Strict Off, which
    ''' throws for text that is not numeric.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Dim rw As DataRow
        Dim rc As DataRowCollection
        Dim v As Double
        rc = XLS_tb.Rows
        v = 0
        rw = rc(RowPos)
        If Not rw.IsNull(FieldIndex) Then
            v = rw(FieldIndex)
        End If
        Return v
    End Function

    ''' <summary>
    ''' Text counterpart used by GetTxtLin5XLS. A null cell gives an empty string, and any other
    ''' value is converted to String implicitly.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Dim rw As DataRow
        Dim rc As DataRowCollection
        Dim v As String
        rc = XLS_tb.Rows
        v = ""
        rw = rc(RowPos)
        If Not rw.IsNull(FieldIndex) Then
            v = rw(FieldIndex)
        End If
        Return v
    End Function

End Module
