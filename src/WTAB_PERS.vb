Module WTAB_PERS
    ''' <summary>
    ''' Zero-based row cursor into XLS_tb. StringFromField and ValFromField never move it; the loops
    ''' and PersPermitted do.
    ''' </summary>
    Dim RowPos As Short
    Private XLS_tb As DataTable

    Public Sub ReadPersonalizes()

        XLS_tb = XLS_CreateTable("Generale", "", "")

        'Legge i fattori x cambiare valuta
        RowPos = 0
        ' Rows 0 to 7 hold eight currency entries, with the name in column 1 and the factor in
        ' column 2; the loop leaves RowPos at 8.
        i = 0
        Do
            PriceFactorVals(i) = ValFromField(2)
            CurrencyNames(i) = StringFromField(1)
            RowPos = RowPos + 1
            i = i + 1
        Loop While i <= 7

        'versione database
        RowPos = RowPos + 6
        ' The version sits six rows below the last currency row, at row 14, column 1.
        DataBaseVersion = StringFromField(1)

        'crea il file dei linguaggi
        CreateLangFile()
        'cerca l'inizio effettivo del file delle personalizzazioni
        RowPos = 0
        t = ""
        Do While RowPos <= XLS_tb.Rows.Count() - 1
            t = Left(StringFromField(0), 2)
            If t = "/*" Then Exit Do
            RowPos = RowPos + 1
        Loop
        ' Without the marker, the permission flags stay unset and RowPos is left at the row count.
        If t <> "/*" Then DoMsgBox("Xls.r file error", 30000) : Exit Sub
        ' Skips the marker row and the row after it, so RowPos lands on the first permission row.
        RowPos = RowPos + 2

        st = ""
        ' Each check overwrites k, so the last matching user wins. If none matches, k keeps its
        ' earlier value, which is 0 on the first call because module fields start at zero. Only
        ' one case also sets the model-name suffix st to a space.
        If IsUser("GARREREL") Then k = 0
        If IsUser("ROVER") Then k = 1
        If IsUser("JALRAREL") Then k = 2
        If IsUser("ROCA") Then k = 3
        If IsUser("OEM") Then k = 4
        If IsUser("QUAVEVEL") Then k = 5
        If IsUser("FAIR") Then k = 6 : st = " "
        If IsUser("MELREMEX") Then k = 7
        If IsUser("SYTANIX") Then k = 8
        If IsUser("GARRINIX") Then k = 9
        If IsUser("MTA") Then k = 10
        If IsUser("WELNOTIA") Then k = 11

        ' User columns start at 3, so k=5 reads column 8 here and in ReadModels.
        k = k + 3
        'here it starts the abilitazioni personalizzate (yES OR NO) field index starts from 3
        For i = 1 To 14
            PermittedFantypes(i) = PersPermitted(k)
        Next
        PermittedLingua = PersPermitted(k)
        PermittedSfondo = PersPermitted(k)
        PermittedFiltro = PersPermitted(k)

    End Sub

    ''' <summary>
    ''' True only when column k of the current row trims and upper-cases to "Y"; an empty or null
    ''' cell gives False. RowPos always moves to the next row.
    ''' </summary>
    Private Function PersPermitted(ByRef k As Short) As Boolean
        Dim t As String
        PersPermitted = False
        t = UCase(Trim(StringFromField(k)))
        If t = "Y" Then PersPermitted = True
        RowPos = RowPos + 1
    End Function

    ''' <summary>
    ''' Returns 0 for a null cell. Otherwise the cell is converted to Double implicitly, so
    ''' non-numeric text raises an exception, as does a RowPos past the last row.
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

    ''' <summary>
    ''' Returns an empty string for a null cell, otherwise the cell converted to text. A RowPos past
    ''' the last row raises an exception.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Dim dr As DataRow
        Dim rows As DataRowCollection
        StringFromField = ""
        rows = XLS_tb.Rows

        dr = rows(RowPos)

        If Not dr.IsNull(FieldIndex) Then
            StringFromField = dr(FieldIndex)
        End If
    End Function

#Region "COILS MODELS"
    ''' <summary>
    ''' Shared with ReadPersonalizes: k is the user column, st the suffix for model names, and t and
    ''' i are scratch values.
    ''' </summary>
    Dim t As String
    Dim st As String
    Dim k As Short
    Dim i As Short
    Public Sub ReadModels()

        Dim CoilsNum, col, fdx, i2 As Short

        ' Reads 14 rows, one model name per FC entry, each with st appended.
        For i = 1 To 14
            t = Trim(StringFromField(k))
            FC(i).Model = t & st
            RowPos = RowPos + 1
        Next

        RowPos = RowPos + 1 'Skip line "COMMENTS"  DRYEXP
        RowPos = RowPos + 1 'Skip line 1 2R 3R 4R

        ' Four blocks of seven rows. The name from column k goes to FC(2), while FC(3) gets a name
        ' built from the row index; for example, i2=3 gives "3", "30" or "-03-2" depending on the
        ' user.
        For fdx = 1 To 4
            For i2 = 1 To 7
                t = Trim(StringFromField(k))
                FC(2).SZ(i2).Nam(fdx) = t

                t = Format(i2, "0")
                If IsUser("ROCA") Then t = t & "0"
                If IsUser("GARRINIX") Then t = "-0" & t & "-2"
                FC(3).SZ(i2).Nam(fdx) = t
                'Validazione
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                ' The empty branch turns this check off for one user only.
                If IsUser("MELREMEX") Then
                ElseIf CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CRT", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        RowPos = RowPos + 1  'Skip line "DRYEXPFL-4/D DRYEXPFLS-4/D"  RIGHEKF 2r E 3R

        ' Three blocks of seven rows indexed 0 to 6. Block 1 fills slot 1, block 2 fills slots 2
        ' and 3, and block 3 fills slots 4 and 5; col=0 means there is no second slot.
        For i = 1 To 3

            If i = 1 Then
                fdx = 1
                col = 0
            End If
            If i = 2 Then
                fdx = 2
                col = 3
            End If
            If i = 3 Then
                fdx = 4
                col = 5
            End If

            For i2 = 0 To 6

                t = Trim(StringFromField(k))
                FC(5).SZ(i2).Nam(fdx) = t
                If col > 0 Then FC(5).SZ(i2).Nam(col) = t

                CoilsNum = -1
                ' Expected values here run 0 to 6, so an empty column 2 passes on the first row of
                ' each block.
                CoilsNum = Val(StringFromField(2))
                If CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS SK", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        ' Two blocks of five rows: the first fills slot 1, the second slots 2 and 3.
        For i = 1 To 2

            If i = 1 Then
                fdx = 1
                col = 0
            End If
            If i = 2 Then
                fdx = 2
                col = 3
            End If

            For i2 = 1 To 5
                t = Trim(StringFromField(k))
                FC(13).SZ(i2).Nam(fdx) = t
                If col > 0 Then FC(13).SZ(i2).Nam(col) = t

                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS SK-ECM", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        RowPos = RowPos + 1 'Skip line "TWINDRY" 

        ' Steps over thirty rows, six blocks of five, without reading them.
        For fdx = 1 To 6
            For i2 = 1 To 5
                RowPos = RowPos + 1
            Next
        Next

        RowPos = RowPos + 1 'Skip line "CR"   RAMO PRINCIPALE

        ' Five blocks of nine rows.
        For fdx = 1 To 5
            For i2 = 1 To 9
                t = Trim(StringFromField(k))
                FC(1).SZ(i2).Nam(fdx) = t
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If IsUser("MELREMEX") Then
                ElseIf CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CRC", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        ' Five blocks of four rows, with each name stored in both FC(4) and FC(9).
        For fdx = 1 To 5
            For i2 = 1 To 4
                t = Trim(StringFromField(k))
                FC(4).SZ(i2).Nam(fdx) = t
                FC(9).SZ(i2).Nam(fdx) = t
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If IsUser("MELREMEX") Then
                ElseIf CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CRS", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        ' Block length comes from NumModel(6), so the sheet must hold exactly that many rows per
        ' block. Names go to both FC(6) and FC(11).
        For fdx = 1 To 5
            For i2 = 1 To NumModel(6)
                t = Trim(StringFromField(k))
                FC(6).SZ(i2).Nam(fdx) = t
                FC(11).SZ(i2).Nam(fdx) = t
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If IsUser("MELREMEX") Then
                ElseIf CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CCN", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        For fdx = 1 To 4
            For i2 = 1 To 7
                t = Trim(StringFromField(k))
                FC(8).SZ(i2).Nam(fdx) = t
                t = Format(i2, "0")
                If IsUser("ROCA") Then t = t & "0"
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If IsUser("MELREMEX") Then
                ElseIf CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CRT-ECM", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        ' Five blocks of nine rows; this check applies to every user.
        For fdx = 1 To 5
            For i2 = 1 To 9
                t = Trim(StringFromField(k))
                FC(10).SZ(i2).Nam(fdx) = t
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS CRC-ECM", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        RowPos = RowPos + 1 'Skip line "MTO" RIGHEM SINGOLO
        ' Six blocks, each sized by NumModel(12).
        For fdx = 1 To 6
            For i2 = 1 To NumModel(12)
                t = Trim(StringFromField(k))
                FC(12).SZ(i2).Nam(fdx) = t
                CoilsNum = -1
                CoilsNum = Val(StringFromField(2))
                If CoilsNum <> i2 Then
                    DoMsgBox("ERR.COILS MTO", 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next

        ' A single block sized by NumModel(7) that fills only slot 1; RowPos ends on the row after
        ' it.
        fdx = 1
        For i2 = 1 To NumModel(7)
            t = Trim(StringFromField(k))
            FC(7).SZ(i2).Nam(fdx) = t
            CoilsNum = -1
            CoilsNum = Val(StringFromField(2))
            If CoilsNum <> i2 Then
                DoMsgBox("ERR.COILS CVP", 30000)
            End If
            RowPos = RowPos + 1
        Next

    End Sub

#End Region

End Module
