''' <summary>
''' Loads the price list: first it assigns per-customer execution codes and spare-part code
''' fragments to the shared Exec array. Then, unless the user is TRANE, FLAKT or MTA, it reads the
''' "LISTINO" worksheet row by row into Exec prices, warehouse codes and the CVP supplement tables.
''' Rows are never looked up by key; each OneLin call consumes the next row, so the fixed sequence
''' of calls in ReadPriceTable is the sheet layout. SerIdx, ExecIdx, modelIdx, Coil, Sizes and
''' Coil1-Coil4 are shared state that ReadPriceTable sets and OneGrup, OneLin and CopyPrecGrup read.
''' </summary>
Module WTAB_LISTINO1

    Private FanTyp As Short
    Private SizeIdx As Short
    Private CoilIdx As Short
    Private SerIdx As Short
    Private XLS_tb As DataTable
    ''' <summary>
    ''' Row of the worksheet that StringFromField and ValFromField read; only OneLin and the
    ''' supplement loop advance it, so it must stay in step with the call sequence.
    ''' </summary>
    Private XLS_RowPos As Short

    Private XLS_FieldName As String
    Private Coil As Short
    ''' <summary>
    ''' Coil1-Coil2 and Coil3-Coil4 are the two coil ranges that OneGrup and CopyPrecGrup walk, each
    ''' over models 1 to Sizes.
    ''' </summary>
    Private Coil1 As Short
    Private Coil2 As Short
    Private Coil3 As Short
    Private Coil4 As Short

    Private Sizes As Short
    ''' <summary>
    ''' ReadPriceTable always sets this True; when False, OneLin would still advance the row without
    ''' storing anything.
    ''' </summary>
    Private TakeData As Boolean
    Private ExecIdx As Short
    Private modelIdx As Short
    ''' <summary>
    ''' Price column of the supplement rows, chosen per user; CopyPrecGrup also uses it as its slot
    ''' counter, so it holds its final value only once the last copy has run.
    ''' </summary>
    Private UserIdx As Short
    Private J As Short
    Private k As Short
    Private i As Short
    Private v As Single

    Public Sub ReadPriceTable()

        TakeData = True
        Exec(1).STDCode = "MV"
        Exec(2).STDCode = "MO"
        Exec(3).STDCode = "IV"
        Exec(4).STDCode = "IO"
        Exec(5).STDCode = "MVB"
        Exec(6).STDCode = "MVBG"

        ' OEM leaves Code untouched, while any user not listed gets Code equal to STDCode for
        ' executions 1 to 6.
        If IsUser("OEM") Then

        ElseIf IsUser("MTA") Then
            Exec(1).Code = "M"
            Exec(2).Code = "M"
            Exec(3).Code = "E"
            Exec(4).Code = "C"
            Exec(1).Code2 = " V"
            Exec(2).Code2 = " H"
            Exec(3).Code2 = ""
            Exec(4).Code2 = ""
            ' For MTA the fourth standard code becomes MVB instead of IO, while executions 5 and 6
            ' keep the defaults set above.
            Exec(1).STDCode = "MV"
            Exec(2).STDCode = "MO"
            Exec(3).STDCode = "IV"
            Exec(4).STDCode = "MVB"
        ElseIf IsUser("GARRINIX") Then
            Exec(1).Code = "B"
            Exec(2).Code = "B"
            Exec(3).Code = "C"
            Exec(4).Code = "C"
            Exec(5).Code = "F"

        ElseIf IsUser("LENNOX") Then
            Exec(1).Code = "V"
            Exec(2).Code = "H"
            Exec(3).Code = "N"
            Exec(4).Code = "N"
            Exec(5).Code = "B"

        ElseIf IsUser("FLAKT") Then
            Exec(1).Code = "F"
            Exec(2).Code = "F"
            Exec(3).Code = "T"
            Exec(4).Code = "A"
            Exec(5).Code = "A"
            Exec(6).Code = "M"

            ' FLAKT maps two executions to MV, so the remaining standard codes shift by one
            ' position.
            Exec(1).STDCode = "MV"
            Exec(2).STDCode = "MV"
            Exec(3).STDCode = "MO"
            Exec(4).STDCode = "IV"
            Exec(5).STDCode = "IO"
            Exec(6).STDCode = "MVB"

        ElseIf IsUser("FAIR") Then
            Exec(1).Code = "Allège"
            Exec(2).Code = "Plafond"
            Exec(3).Code = "NC"
            Exec(4).Code = "NC"
            Exec(5).Code = "Sol"
            Exec(6).Code = "...."

        ElseIf IsUser("YORK") Then
            Exec(1).Code = "VC"
            Exec(2).Code = "HC"
            Exec(3).Code = "CD"
            Exec(4).Code = "CD"
            Exec(5).Code = ".."
            Exec(6).Code = "...."
        Else
            For ExecIdx = 1 To 6
                Exec(ExecIdx).Code = Exec(ExecIdx).STDCode
            Next
        End If

        Exec(1).SKCode = ""   'i.e. MBV-3W-3000L-1-N
        Exec(2).SKCode = "E"

        Exec(3).SKCode = ""
        Exec(4).SKCode = "E"

        Exec(1).SK_ECMCode = ""   'i.e. MBV-3W-3000L-1-T-N
        Exec(2).SK_ECMCode = ""

        'these codes are added in the 8th char for ECM 
        Exec(1).SKCode0 = ""
        Exec(2).SKCode0 = ""
        Exec(3).SKCode0 = "MB"
        Exec(4).SKCode0 = "MB"

        Exec(1).SK_ECMCode0 = ""
        Exec(2).SK_ECMCode0 = "MB"
        '----------------------------------
        Exec(1).SKCode0JALRAREL = "Y"
        Exec(2).SKCode0JALRAREL = "Y"
        Exec(3).SKCode0JALRAREL = "Y-MP"
        Exec(4).SKCode0JALRAREL = "Y-MP"

        Exec(1).SK_ECMCode0JALRAREL = "Y"
        Exec(2).SK_ECMCode0JALRAREL = "Y-MP"

        Exec(1).SKCode0VTERRA = "" 'H, V
        Exec(2).SKCode0VTERRA = "" 'HE,VE
        Exec(3).SKCode0VTERRA = "MB"
        Exec(4).SKCode0VTERRA = "MB"

        Exec(1).SK_ECMCode0VTERRA = ""
        Exec(2).SK_ECMCode0VTERRA = "MB"

        Exec(1).SKCode0FAIR = "Deco SR"
        Exec(2).SKCode0FAIR = "Deco SR-E"
        Exec(3).SKCode0FAIR = "Deco IR"
        Exec(4).SKCode0FAIR = "Deco IR-E"

        Exec(1).SK_ECMCode0FAIR = "Deco SR"
        Exec(2).SK_ECMCode0FAIR = "Deco IR"

        ' MTA overrides the spare-part fragments assigned just above for executions 1 and 2.
        If IsUser("MTA") Then
            Exec(1).SKCode = ""
            Exec(2).SKCode = "T"

            Exec(1).SKCode0 = ""
            Exec(2).SKCode0 = "IR"

            Exec(1).SK_ECMCode = ""
            Exec(2).SK_ECMCode = "T"

            Exec(1).SK_ECMCode0 = ""
            Exec(2).SK_ECMCode0 = "IR"
        End If

        ' These users stop here with only codes assigned; no worksheet is read.
        If IsUser("TRANE") Then Exit Sub

        If IsUser("FLAKT") Then Exit Sub
        If IsUser("MTA") Then Exit Sub

        XLS_tb = XLS_CreateTable("LISTINO", "", "")  'Create the table of the "LISTINO" worksheet

        ' Row 0 is skipped, so the first data row read is row 1.
        XLS_RowPos = 0
        XLS_RowPos = XLS_RowPos + 1

        ' With coils 1,2,3,5 and 9 sizes, each OneGrup consumes 9×2 + 9×3 = 45 rows: coils 1-2 for
        ' every model, then coils 3-5 for every model.
        Sizes = 9
        SerIdx = 1
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 1 : OneGrup()     '1x2-3
        ExecIdx = 2 : OneGrup()
        ExecIdx = 3 : OneGrup()
        ' Execution 4 takes execution 3's prices for the same coils and models and reads no rows,
        ' so the next group in the sheet belongs to execution 5.
        ExecIdx = 4 : CopyPrecGrup() '1x5
        ExecIdx = 5 : OneGrup()

        ' Single-coil ranges: each OneGrup now reads one coil-1 row per model, then one coil-3 row
        ' per model.
        Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3
        SerIdx = 2
        Sizes = NumModel(SerIdx)
        ExecIdx = 1 : OneGrup()     '1x2-3
        ExecIdx = 2 : OneGrup()
        ' Execution 5 copies execution 2 by explicit source rather than from the previous index 4.
        ExecIdx = 5 : CopyPrecGrup(2)
        ExecIdx = 3 : OneGrup()
        ExecIdx = 4 : CopyPrecGrup()

        'HP raffreddato - Caldaie Murali e a terra
        Sizes = 4
        SerIdx = 3
        ExecIdx = 1
        Coil = 1
        For modelIdx = 1 To Sizes
            OneLin()
        Next

        'HP raffreddato - Caldaie ad appendere
        Sizes = 4
        SerIdx = 4
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 4 : OneGrup()
        SerIdx = 5
        Sizes = 6
        ' Only executions 1 and 3 are read here, because of Step 2. Models start at 0, so with
        ' Sizes 6 each pass reads 7 coil-1 rows, then 14 rows alternating coils 2 and 3 per model.
        For ExecIdx = 1 To 3 Step 2
            Coil = 1
            For modelIdx = 0 To Sizes
                OneLin()
            Next
            For modelIdx = 0 To Sizes
                For Coil = 2 To 3
                    OneLin()
                Next
            Next
        Next

        'Fan-Coil a Pavimento
        SerIdx = 12
        ExecIdx = 4
        ' Coil order 1,2,3,5,4,6 must match the row order in the sheet.
        For modelIdx = 1 To 5
            Coil = 1 : OneLin()
            Coil = 2 : OneLin()
            Coil = 3 : OneLin()
            Coil = 5 : OneLin()
            Coil = 4 : OneLin()
            Coil = 6 : OneLin()
        Next

        'HP raffreddato - VMC
        SerIdx = 5
        Sizes = 6
        For ExecIdx = 2 To 4 Step 2
            Coil = 1
            For modelIdx = 0 To Sizes
                OneLin()
            Next
        Next

        'p.costante RP
        SerIdx = 13
        Sizes = 5
        ExecIdx = 1
        Coil = 1
        For modelIdx = 1 To Sizes : OneLin() : Next
        Coil = 2
        For modelIdx = 1 To Sizes : OneLin() : Next

        ExecIdx = 2
        Coil = 1
        For modelIdx = 1 To Sizes : OneLin() : Next
        Coil = 2
        For modelIdx = 1 To Sizes : OneLin() : Next


        'HP raffreddato - VMC - Aria-Acqua
        SerIdx = 6
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 4 : OneGrup()


        'HP raffreddato - VMC (TERRA)
        SerIdx = 11
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 4 : OneGrup()

        Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3
        SerIdx = 8
        Sizes = NumModel(SerIdx)
        ExecIdx = 1 : OneGrup()     '1x2-3
        ExecIdx = 2 : OneGrup()
        ExecIdx = 5 : CopyPrecGrup(2)
        ExecIdx = 3 : OneGrup()
        ExecIdx = 4 : CopyPrecGrup()


        SerIdx = 10 ' list prices - fancoil canalizzabili metallo fuori standard
        ' Coil is taken from ExecSearch and ExecIdx from CoilSearch, starting at position 1.
        ' Models 2, 4, 6, 7 and 9 each read 5 coils × 4 executions = 20 rows, 100 rows in all.
        ' Coils come in order 1,3,4,2,5 and executions in order 3,2,1,5.
        Dim CoilSearch() As Integer = {0, 3, 2, 1, 5}
        Dim ExecSearch() As Integer = {0, 1, 3, 4, 2, 5}
        Dim CoilPos As Short
        Dim ExecPos As Short
        For modelIdx = 2 To 9
            If modelIdx = 3 Or modelIdx = 5 Or modelIdx = 8 Then Continue For
            For CoilPos = 1 To 5
                Coil = ExecSearch(CoilPos)
                For ExecPos = 1 To 4
                    ExecIdx = CoilSearch(ExecPos)
                    OneLin()
                Next
            Next
        Next


        'String Boxes
        ExecIdx = 4
        ' SerIdx is still 10 here, so execution 4 of series 10 copies execution 3 over coils 1-2
        ' and 3-5 for NumModel(10) models without reading rows.
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        CopyPrecGrup(3)
        'MTK/MTW PIVO 40
        ExecIdx = 4
        SerIdx = 9
        For modelIdx = 1 To 3
            For Coil = 1 To 5
                OneLin()
            Next
        Next

        SerIdx = 12
        ExecIdx = 4
        For modelIdx = 6 To 7
            Coil = 1 : OneLin()
            Coil = 2 : OneLin()
            Coil = 3 : OneLin()
            Coil = 5 : OneLin()
        Next

        ' Skips one row between the product lines and the supplement block.
        XLS_RowPos = XLS_RowPos + 1
        '----------------------------------------------
        '   DEFINE THE EXECUTION INDEXS ARRAY
        '----------------------------------------------
        CVP_indexof_ElectricHeater = 0
        CVP_indexof_RemoteControl = 1
        CVP_indexof_MBelectronicBoard = 2
        CVP_indexof_TwoWayValve = 3
        CVP_indexof_ThreeWayValve = 4

        ' Each code is a distinct bit flag, so any combination of options ORs into a unique index
        ' from 0 to 31.
        CVP_codeof_ElectricHeater = 1
        CVP_codeof_RemoteControl = 2
        CVP_codeof_MBelectronicBoard = 4
        CVP_codeof_TwoWayValve = 8
        CVP_codeof_ThreeWayValve = 16


        ' YORK gets no electric heater index, and its other options move down one position.
        If IsUser("YORK") Then
            CVP_indexof_ElectricHeater = -1

            CVP_indexof_RemoteControl = 0
            CVP_indexof_MBelectronicBoard = 1
            CVP_indexof_TwoWayValve = 2
            CVP_indexof_ThreeWayValve = 3
        End If

        If IsUser("YORK") Then
            UserIdx = 4
        ElseIf IsUser("ROCA") Then
            UserIdx = 3
        ElseIf IsUser("FAIR") Then
            UserIdx = 2
        Else
            UserIdx = 1
        End If

        '----------------------------------------------
        '   ASSIGN PRICES AND CODES OF SUPPLEMENTS 
        '----------------------------------------------

        For i = 1 To 18
            'IW22+IW22-T 
            For SizeIdx = 1 To 4
                ' 18 groups of 4 sizes are read, 72 rows in all. The option set is parsed from the
                ' name in column 0: for example "IW22-T-2V" gives 2 Or 8 = 10, so its price and
                ' code go to slot (SizeIdx, 10). InStr returns a nonzero position when a match is
                ' found, which counts as True.
                XLS_FieldName = StringFromField(0)
                J = 0
                If InStr(XLS_FieldName, "-T") Then J = J Or CVP_codeof_RemoteControl
                If InStr(XLS_FieldName, "-MB") Then J = J Or CVP_codeof_MBelectronicBoard
                If InStr(XLS_FieldName, "-E") Then
                    J = J Or CVP_codeof_ElectricHeater
                    ' The jump to NextRow still advances the row, so skipping a row keeps the
                    ' following rows aligned.
                    If IsUser("YORK") Then GoTo NextRow   ' NO ELECTRIC HEATER FOR THIS USER
                End If
                If InStr(XLS_FieldName, "-2V") Then J = J Or CVP_codeof_TwoWayValve
                If InStr(XLS_FieldName, "-3V") Then J = J Or CVP_codeof_ThreeWayValve
                ' Price comes from the user's column (1 to 4) and the warehouse code from column
                ' 8.
                CVP_Price(SizeIdx, J) = ValFromField(UserIdx)
                CVP_CodiceMagaz(SizeIdx, J) = StringFromField(8)
NextRow:
                XLS_RowPos = XLS_RowPos + 1
            Next
        Next

    End Sub
    ''' <summary>
    ''' Reads one row per coil and model into the current ExecIdx and SerIdx: coils Coil1..Coil2 for
    ''' every model 1..Sizes, then Coil3..Coil4 for every model again.
    ''' </summary>
    Private Sub OneGrup()

        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2           '1-2
                OneLin()
            Next
        Next
        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                OneLin()
            Next
        Next

    End Sub

    ''' <summary>
    ''' Stores one row into Exec(ExecIdx) at (Coil, modelIdx, SerIdx). Columns 1, 2, 3 and 4 go to
    ''' price slots 0 to 3, column 7 to slot 6 and column 8 to the warehouse code. The row advances
    ''' even when TakeData is False, so positions stay aligned.
    ''' </summary>
    Private Sub OneLin()

        If TakeData = True Then
            Dim PriceIdx As Integer
            Dim FieldIdx As Integer

            FieldIdx = 1
            PriceIdx = 0
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = ValFromField(FieldIdx)

            FieldIdx = 3
            PriceIdx = 2
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = ValFromField(FieldIdx)

            FieldIdx = 2
            PriceIdx = 1
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = ValFromField(FieldIdx)

            FieldIdx = 4
            PriceIdx = 3
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = ValFromField(FieldIdx)

            FieldIdx = 7
            PriceIdx = 6
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = ValFromField(FieldIdx)

            FieldIdx = 8
            Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = StringFromField(FieldIdx)

        End If
        XLS_RowPos = XLS_RowPos + 1

    End Sub

    ''' <summary>
    ''' Copies price slots 0 to 4 from ExecIdx-1, or from fromExecIdx when it is positive, into the
    ''' current execution. It covers the same coil and model ranges as OneGrup; slot 6 and warehouse
    ''' codes are not copied, and no row is read.
    ''' </summary>
    Private Sub CopyPrecGrup(Optional ByVal fromExecIdx As Short = 0)
        Dim ExecIdx_From As Short
        ExecIdx_From = ExecIdx - 1      'Copy from the previous execution
        If fromExecIdx > 0 Then ExecIdx_From = fromExecIdx

        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2
                For UserIdx = 0 To 4
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(ExecIdx_From).Price(Coil, modelIdx, SerIdx, UserIdx)
                Next
            Next
        Next
        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                For UserIdx = 0 To 4
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(ExecIdx_From).Price(Coil, modelIdx, SerIdx, UserIdx)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the given column of the current row as text, or an empty string when the cell is
    ''' DBNull; the Rows indexer throws if XLS_RowPos is past the last row.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Dim r As DataRow
        StringFromField = ""
        r = XLS_tb.Rows(XLS_RowPos)
        If r.IsNull(FieldIndex) Then Exit Function
        StringFromField = r(FieldIndex)

    End Function

    ''' <summary>
    ''' Works like StringFromField but returns 0 for DBNull and converts the cell to Double
    ''' implicitly.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Dim r As DataRow
        ValFromField = 0
        r = XLS_tb.Rows(XLS_RowPos)
        If r.IsNull(FieldIndex) Then Exit Function
        ValFromField = r(FieldIndex)

    End Function

End Module
