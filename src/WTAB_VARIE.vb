''' <summary>
''' Fills default inputs and per-size dimension tables from four sheets. Each sheet is loaded in
''' turn into XLS_tb and read by column through the shared row cursor RowPos. ReadTable first calls
''' ReadDefaults, which reads column 0 of consecutive DTecDEFAULTS rows into inp(ActualPos) and two
''' other variables, so ActualPos must already be set. The length and depth sheets hold one row per
''' size 1 to 9 with a check column, and the height sheet holds a single row; fixed column ranges
''' spread the values over the FC entries. A wrong check value shows a message, calls
''' ExitProgImmediate and stops reading.
''' </summary>
Module WTAB_VARIE
    Dim FanTyp As Short
    Dim SizeIdx As Short
    Dim CoilIdx As Short
    Dim CoilTypeIdx As Short

    Private XLS_tb As DataTable
    ''' <summary>
    ''' Zero-based row that ValFromField reads; each sheet load resets it to 0.
    ''' </summary>
    Dim RowPos As Short

    Public Sub ReadTable()
        Dim i2 As Short

        ReadDefaults()

        XLS_tb = XLS_CreateTable("DTecLUNGHEZZE", "", "")

        RowPos = 0
        SizeIdx = 1
        Do While SizeIdx <= 9
            ' Column 16 must hold its row's size, from 1 on row 0 up to 9 on row 8, so a missing
            ' or extra row is caught at once.
            If ValFromField(16) <> SizeIdx Then DoMsgBox("errore DTecLUNGHEZZE", 30000) : ExitProgImmediate() : Exit Sub

            For i2 = 1 To 6
                ' Columns 0 to 5 go to slots 1 to 6 of both FC(1) and FC(10); columns 6 to 9 then
                ' go to slots 1 to 4 of FC(2).
                FC(1).SZ(SizeIdx).LungOfMob(i2) = ValFromField(i2 - 1)
                FC(10).SZ(SizeIdx).LungOfMob(i2) = ValFromField(i2 - 1)
            Next

            For i2 = 1 To 4
                FC(2).SZ(SizeIdx).LungOfMob(i2) = ValFromField(i2 + 5)
            Next

            FC(3).SZ(SizeIdx).LungOfMob(1) = ValFromField(10)  'the 5-3 four rows tube in the 2R model has the length of 2R
            FC(4).SZ(SizeIdx).LungOfMob(4) = ValFromField(11)
            FC(9).SZ(SizeIdx).LungOfMob(4) = ValFromField(11)
            FC(5).SZ(SizeIdx).LungOfMob(1) = ValFromField(12)

            For i2 = 2 To 4
                ' Copies column 12 into all four slots of FC(5).
                FC(5).SZ(SizeIdx).LungOfMob(i2) = FC(5).SZ(SizeIdx).LungOfMob(1)
            Next

            '08/02/2012 Adess una piccola battaglietta commerciale. Row For the External coil of EVs is No more added
            If SizeIdx <= 3 Then
                ' Column 15 is read only for sizes 1 to 3; for sizes 4 to 9, slot 4 of FC(6) and
                ' FC(11) is left untouched.
                FC(6).SZ(SizeIdx).LungOfMob(4) = ValFromField(15)
                FC(11).SZ(SizeIdx).LungOfMob(4) = ValFromField(15)
            End If

            RowPos = RowPos + 1
            SizeIdx = SizeIdx + 1
        Loop
        'set copy idx 0 equal to 1 for compatibility
        SizeIdx = 0
        For i2 = 1 To 4
            ' Size 0 of FC(5) mirrors size 1 in slots 1 to 4.
            FC(5).SZ(SizeIdx).LungOfMob(i2) = FC(5).SZ(1).LungOfMob(i2)
        Next


        XLS_tb = XLS_CreateTable("DTecPROFONDIT", "", "")


        RowPos = 0 'row
        SizeIdx = 1 'column
        Do While SizeIdx <= 9
            ' Same layout as the length sheet, except the check is in column 15 and the value for
            ' FC(6) and FC(11) is in column 14.
            If ValFromField(15) <> SizeIdx Then DoMsgBox("errore DTecPROFONDIT", 30000) : ExitProgImmediate() : Exit Sub

            For i2 = 1 To 6
                FC(1).SZ(SizeIdx).ProfOfMob(i2) = ValFromField(i2 - 1)
                FC(10).SZ(SizeIdx).ProfOfMob(i2) = ValFromField(i2 - 1)
            Next
            For i2 = 1 To 4
                FC(2).SZ(SizeIdx).ProfOfMob(i2) = ValFromField(i2 + 5)
            Next
            
            FC(3).SZ(SizeIdx).ProfOfMob(1) = ValFromField(10) 'the 5-3 four rows tube in the 2R model has the length of 2R
            FC(4).SZ(SizeIdx).ProfOfMob(4) = ValFromField(11)
            FC(9).SZ(SizeIdx).ProfOfMob(4) = ValFromField(11)
            FC(5).SZ(SizeIdx).ProfOfMob(1) = ValFromField(12)

            For i2 = 2 To 4
                FC(5).SZ(SizeIdx).ProfOfMob(i2) = FC(5).SZ(SizeIdx).ProfOfMob(1)
            Next

            '08/02/2012 Adess una piccola battaglietta commerciale. Row For the External coil of EVs is No more added
            If SizeIdx <= 3 Then
                FC(6).SZ(SizeIdx).ProfOfMob(4) = ValFromField(14)
                FC(11).SZ(SizeIdx).ProfOfMob(4) = ValFromField(14)
            End If

            RowPos = RowPos + 1
            SizeIdx = SizeIdx + 1
        Loop
        'set copy idx 0 equal to 1 for compatibility
        SizeIdx = 0
        For i2 = 1 To 4
            FC(5).SZ(SizeIdx).ProfOfMob(i2) = FC(5).SZ(1).ProfOfMob(i2)
        Next

        XLS_tb = XLS_CreateTable("DTecALTEZZ", "", "")

        RowPos = 0 'row
        ' A single row, row 0, serves every size. Here column 12 goes to FC(6) and FC(11) rather
        ' than FC(5).
        For i2 = 1 To 6
            FC(1).AltOfMob(i2) = ValFromField(i2 - 1)
            FC(10).AltOfMob(i2) = ValFromField(i2 - 1)
        Next

        For i2 = 1 To 4
            FC(2).AltOfMob(i2) = ValFromField(i2 + 5)
        Next
        FC(3).AltOfMob(1) = ValFromField(10) 'the 5-3 four rows tube in the 2R model has the length of 2R
        FC(4).AltOfMob(4) = ValFromField(11)
        FC(9).AltOfMob(4) = ValFromField(11)

        '08/02/2012 Adess una piccola battaglietta commerciale. Row For the External coil of EVs is No more added
        FC(6).AltOfMob(4) = ValFromField(12)
        FC(11).AltOfMob(4) = ValFromField(12)
    End Sub
    ''' <summary>
    ''' Each value sits in column 0 of its own row, in a fixed order running up to row 24, so the
    ''' sheet needs at least 25 rows.
    ''' </summary>
    Private Sub ReadDefaults() 'Sheet DTecDEFAULTS
        '
        '   Prepare data
        '

        XLS_tb = XLS_CreateTable("DTecDEFAULTS", "", "")

        RowPos = 0

        inp(ActualPos).Risc.PS = ValFromField(0)
        ' The derived value is the read value divided by 0.86; for example, 8.6 gives 10. The next
        ' two pairs follow the same rule.
        inp(ActualPos).Risc.PSI = inp(ActualPos).Risc.PS / 0.86
        RowPos = RowPos + 1
        inp(ActualPos).Raff.PR = ValFromField(0)
        inp(ActualPos).Raff.PRI = inp(ActualPos).Raff.PR / 0.86
        RowPos = RowPos + 1
        inp(ActualPos).Raff.PS = ValFromField(0)
        inp(ActualPos).Raff.PSI = inp(ActualPos).Raff.PS / 0.86
        RowPos = RowPos + 1
        inp(ActualPos).Esecuz = ValFromField(0) 'added 23-5-2001
        RowPos = RowPos + 1
        inp(ActualPos).FanType = ValFromField(0) 'added 30-5-2001
        ' This increment plus the one below step past row 5 without reading it, so NumOfCoils
        ' comes from row 6.
        RowPos = RowPos + 1
        '
        RowPos = RowPos + 1
        inp(ActualPos).NumOfCoils = ValFromField(0)
        RowPos = RowPos + 1
        inp(ActualPos).QualiFun = ValFromField(0)
        RowPos = RowPos + 1
        inp(ActualPos).ResaMax = ValFromField(0)
        RowPos = RowPos + 1
        inp(ActualPos).speed = ValFromField(0)
        RowPos = RowPos + 1
        inp(ActualPos).WaterDat = ValFromField(0)
        '
        inp(ActualPos).GlycolConcIdx = 0
        inp(ActualPos).ExtPressIdx = 0
        RowPos = RowPos + 1

        inp(ActualPos).AirDat = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.CssReq = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.QvDivQ = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.Qi = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.Ev = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.Cx = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.n = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.SmokP = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.SigH = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).NumUnit = ValFromField(0)
        RowPos = RowPos + 1

        inp(ActualPos).IAQ.FR = ValFromField(0)

        RowPos = RowPos + 1
        ' Rows 22 and 23 fill DeltaAltCrystal and FattCap2R, which sit outside inp.
        DeltaAltCrystal = ValFromField(0)

        RowPos = RowPos + 1
        FattCap2R = ValFromField(0)

        RowPos = RowPos + 1
        inp(ActualPos).IAQ.TipAmb = ValFromField(0)

    End Sub
 
    ''' <summary>
    ''' A separate copy bound to this module's XLS_tb and RowPos. It returns 0 for a null cell;
    ''' otherwise it converts implicitly to Double, which raises an exception on non-numeric text or
    ''' a row past the end.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Dim dr As DataRow
        Dim rows As DataRowCollection
        ValFromField = 0
        rows = XLS_tb.Rows

        dr = rows(RowPos)

        If Not dr.IsNull(FieldIndex) Then
            ValFromField = dr(FieldIndex)
        End If
    End Function

End Module
