' Loads the program's text and lookup tables from the Excel workbook SAB.dat through Jet OLEDB
' into one shared DataSet, then serves report texts line by line. XLSOpenFile must run first
' because it creates the connection, command, adapter and DataSet that XLS_CreateTable reuses for
' every sheet, and it loads the TXTINDEX sheet. CreateLangFile then loads the text column for the
' current language, plus an optional fallback column. FrameParm moves the shared TextsActualPos
' cursor to the start of a text group, and each FramLin call returns one line and advances that
' cursor; OpenFrames uses this sequence to fill the executive-name arrays.
Imports System.Data.OleDb
Module TABELLE

    Private SpeedIdx As Short
#If Not AcuAir Then
    Private FanTyp, SizeIdx, CoilIdx, CoilTypeIdx, SerIdx As Short
#End If


#Region "Parametri per apertura file Access"
    Public XLS_Connection As OleDbConnection
    Public XLS_Command As OleDbCommand
    Public XLS_DataAdapter As OleDbDataAdapter
    Public XLS_DataSet As DataSet
    Public XLS_connstring As String


    ''' <summary>
    ''' TEXTSINDEX is filled from the TXTINDEX sheet; its column 2 holds the 1-based starting row of
    ''' each text group, which FrameParm reads.
    ''' </summary>
    Dim TEXTSINDEX As System.Data.DataTable
    Dim TEXTS As System.Data.DataTable
    Dim TEXTS_ALT As System.Data.DataTable
    ''' <summary>
    ''' XLS_tb is the table StringFromField reads, and RowPos is the row cursor it uses, so callers
    ''' set both before calling it.
    ''' </summary>
    Dim XLS_tb As System.Data.DataTable

    Dim RowPos As Short


#End Region


#Region "Parametri per lettura testi lingua"
    Private Fld(36) As String
    Dim TmpText As String
    Dim Coil, Coil1, Coil2, Coil3, Coil4, Sizes, FLDShift As Short
    Dim TakeData As Boolean
    Dim ExecIdx, modelIdx, CodAcc, UserIdx As Short
#End Region

    Dim J, k, i As Short

#If Not AcuAir Then
    Dim v As Single
#End If

    ''' <summary>
    ''' Returns column FieldIndex of XLS_tb at row RowPos as text, or "" when the cell is DBNull.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Dim tDataRow As System.Data.DataRow
        Dim tDataRowsCollection As DataRowCollection
        StringFromField = ""
        tDataRowsCollection = XLS_tb.Rows
        tDataRow = tDataRowsCollection(RowPos)
        If Not tDataRow.IsNull(FieldIndex) Then
            StringFromField = tDataRow(FieldIndex)


        End If
    End Function

    ''' <summary>
    ''' Needs XLSOpenFile to have run first. With no rows, k is -1 and the loop is skipped, and
    ''' XCEL_LANG_NUM keeps its earlier value. If several rows match the configured language, the
    ''' last match wins.
    ''' </summary>
    Public Sub ReadExcelLanguages()
        XLS_tb = XLS_CreateTable("EXCEL_NAMES")
        Dim k As Integer
        k = XLS_tb.Rows.Count - 1
        ReDim XCEL_LANGS(0 To k)
        ReDim XCEL_LocalRound(0 To k)
        ReDim XCEL_LocalSum(0 To k)
        ' RowPos is the module-level cursor, so the loop also positions StringFromField.
        For RowPos = 0 To k
            XCEL_LANGS(RowPos) = StringFromField(0)

            If XCEL_LANGS(RowPos) = My_Settings_ExcelLanguage() Then
                XCEL_LANG_NUM = RowPos

            End If
            XCEL_LocalRound(RowPos) = StringFromField(1)
            XCEL_LocalSum(RowPos) = StringFromField(2)
        Next


    End Sub

    '-------------------------------------------------------------------------------
    'APERTURA DEL FILE DATI EXCEL ( SAB.dat )
    '-------------------------------------------------------------------------------
    Public Sub XLSOpenFile()
        Dim pt As String

        pt = "SAB"
        ' For example, "C:\App" and "C:\App\" both give "C:\App\SAB.dat", and an empty ModulePath
        ' gives a bare "SAB.dat" resolved against the current directory.
        If ModulePath = "" Then
            pt = pt & ".dat"
        ElseIf Mid(ModulePath, Len(ModulePath), 1) = "\" Then
            pt = ModulePath & pt & ".dat"
        Else
            pt = ModulePath & "\" & pt & ".dat"
        End If

        Database_is_found = True
        If Dir(pt, FileAttribute.Normal) = "" Then
            Database_is_found = False
            ERROR_MESSAGE = "File <" & pt & "> NOT FOUND"
            'MANCA IL PERCORSO DEL DB CON I NOMI DELLE VENTOLE
            If Not (ISDLL And IsUser("QUAVEVEL")) Then MsgBox(ERROR_MESSAGE, vbOKOnly)
        Else


            '-------  apertura Database_is_found -------
            XLS_connstring = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & pt & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
            ' HDR=YES makes Jet use each sheet's first row as column names, and IMEX=1 reads
            ' mixed-type columns as text.
            Try
                XLS_Command = New OleDbCommand()
                ' Create the Connection
                XLS_Connection = New OleDbConnection()
                ' Create the DataAdapter
                XLS_DataAdapter = New OleDbDataAdapter()

                XLS_Connection.ConnectionString = XLS_connstring
                XLS_Connection.Open()

                XLS_DataSet = New DataSet()
                'Apre la tabella che indica dove vanno presi i testi nella lingua
                TEXTSINDEX = XLS_CreateTable("TXTINDEX")

                ' RowPos is reset so later StringFromField reads start at the first row.
                RowPos = 0
            Catch ex As Exception
                Database_is_found = False
                ERROR_MESSAGE = ex.Message & vbCr & ex.Source
                If Not (ISDLL And IsUser("QUAVEVEL")) Then MessageBox.Show(ERROR_MESSAGE)

                ExitProgImmediate()
            End Try

        End If
    End Sub


#Region "Creazione tabelle per Access XLS_"
    Public Sub CreateLangFile()

        Try
            ' DataAdapter.Fill adds rows to a table that already exists, so the old text tables
            ' are removed before reloading; Remove throws when the table is absent, and that error
            ' is ignored.
            XLS_DataSet.Tables.Remove("TEXTS")
        Catch
        End Try
        ' Only the column named "F" plus the field number is selected (for example 3 gives [F3]),
        ' so TEXTS holds one column and FramLin reads index 0.
        TEXTS = XLS_CreateTable("TEXTS", "F" & Actual_Texts_Field)
        RowPos = 0
        If ALT_Texts_Field > 0 Then
            Try
                XLS_DataSet.Tables.Remove("TEXTS2")
            Catch ex As Exception

            End Try
            ' The fallback column also comes from the TEXTS sheet but is stored as TEXTS2 so that
            ' both tables can exist in the DataSet at once.
            TEXTS_ALT = XLS_CreateTable("TEXTS", "F" & ALT_Texts_Field, "TEXTS2")
            RowPos = 0
        End If


    End Sub

    Public Function XLS_CreateTable(ByVal SourceName As String, Optional ByVal FieldNam As String = "", Optional ByVal TableName As String = "") As System.Data.DataTable
        ' The command and adapter are shared module objects, so the lock keeps one caller's
        ' CommandText from being replaced while another caller is filling.
        SyncLock objMonitor
            If TableName = "" Then TableName = SourceName
            If FieldNam = "" Then
                XLS_Command.CommandText = "Select * from [" & SourceName & "]"
            Else
                XLS_Command.CommandText = "Select [" & FieldNam & "] from [" & SourceName & "]"
            End If
            XLS_Command.Connection = XLS_Connection
            XLS_DataAdapter.SelectCommand = XLS_Command
            XLS_DataAdapter.Fill(XLS_DataSet, TableName)
            XLS_CreateTable = XLS_DataSet.Tables(TableName)

        End SyncLock
    End Function


#End Region


    '-------------------------------------------------------------------------------
    'APRE LE PAGINE REPORT
    '-------------------------------------------------------------------------------

    Public Sub OpenFrames()
        Dim BufAppo As String
        Dim k As Short
        Dim i As Short

        IsLangItalian = False
        ' NUM_CUST selects the entries of PriceFactorVals and CurrencyNames; it stays 0 unless one
        ' of the user and language checks below matches, and the last matching check wins.
        k = Actual_Texts_Field
        If k = 2 Then IsLangItalian = True 'italiano
        If k = 20 Then IsLangItalian = True 'NO
        If k = 12 Then IsLangItalian = True 'ITALY

        Dim NUM_CUST As Short = 0
        If IsUser("GARREREL") AndAlso k = 4 Then NUM_CUST = 5
        If IsUser("JALRAREL") AndAlso k = 12 Then NUM_CUST = 3
        If IsUser("JALRAREL") AndAlso k = 13 Then NUM_CUST = 4
        If IsUser("JALRAREL") AndAlso k = 14 Then NUM_CUST = 7
        If IsUser("FAIR") Then NUM_CUST = 1


        FattPrezzo = PriceFactorVals(NUM_CUST)
        Valuta = CurrencyNames(NUM_CUST)

        FrameParm(37)

        ' Read the first 6 lines

        For k = 1 To 6
            BufAppo = FramLin()
            ' InStr returns 0 when there is no "=", so i becomes 1 and is then forced to 6. For
            ' "Exec=Fan", i is 6 and the result is "Fan".
            i = InStr(BufAppo, "=") + 1
            If i <= 1 Then i = 6
            ExecNam(k) = RTrim(Mid(BufAppo, i))
        Next k

        ' In group 1, one unused line comes first, then four names, one more unused line and two
        ' names, all read in file order.
        FrameParm(1)
        ' Use the first 4 lines from present text
        BufAppo = FramLin() ' Not Used 
        For k = 1 To 4
            ExecNamSK(k) = FramLin()
        Next k


        BufAppo = FramLin() ' Not Used 
        For k = 1 To 2
            ExecNamSK_ECM(k) = FramLin()
        Next k



    End Sub

    ''' <summary>
    ''' Example: if TXTINDEX row FramCode holds 40 and the next row holds 55, TextsActualPos becomes
    ''' 39 (zero-based) and StartOfNextTextGrup becomes 53. When Break_On_All_Errors is off, any
    ''' error exits silently and leaves the values set before the error.
    ''' </summary>
    Public Sub FrameParm(ByRef FramCode As Short)
        Dim tDataRow As System.Data.DataRow
        Dim tDataRowsCollection As DataRowCollection

        ActualFramNum = FramCode
        If Not (Break_On_All_Errors) Then
            On Error GoTo FrameParm_handler
        End If

        'Imposta il puntatore al testo per la lingua attuale
        tDataRowsCollection = TEXTSINDEX.Rows
        tDataRow = tDataRowsCollection(FramCode)
        If Not tDataRow.IsNull(2) Then
            TextsActualPos = tDataRow(2) - 1
        End If


        'imposta anche la grandezza del gruppo
        tDataRow = tDataRowsCollection(FramCode + 1)
        If Not tDataRow.IsNull(2) Then
            StartOfNextTextGrup = tDataRow(2) - 2
        End If

        Exit Sub
FrameParm_handler:
        Exit Sub

    End Sub

    'Restituisce le linee di testo del report

    Public Function FramLin() As String
        Dim Indice As Short
        Dim tDataRow As System.Data.DataRow
        Dim tDataRowsCollection As DataRowCollection

        Indice = 0
        tDataRowsCollection = TEXTS.Rows

        If TextsActualPos >= tDataRowsCollection.Count Then
            FramLin = "eof"
            Exit Function
        End If


        tDataRow = tDataRowsCollection(TextsActualPos)


        If tDataRow.IsNull(Indice) Then
            FramLin = ""
            If ALT_Texts_Field > 0 Then
                tDataRowsCollection = TEXTS_ALT.Rows
                tDataRow = tDataRowsCollection(TextsActualPos)
                If tDataRow.IsNull(Indice) Then
                    FramLin = ""
                Else
                    FramLin = CType(tDataRow.Item(Indice), String)
                End If
            End If
        Else
            FramLin = CType(tDataRow.Item(Indice), String)

        End If

        TextsActualPos = TextsActualPos + 1

    End Function

    ''' <summary>
    ''' The coil type is first converted to the table's coil index, and that index is used for both
    ''' the standard and the special speed lookups.
    ''' </summary>
    Public Function CCN_STD_SPEED(ByVal SpeedIdx As Short, ByVal mdIdx As Short, ByVal CoilType As Short) As Short
        Dim CoilTyp As Short
        CoilTyp = GiveXLS_COIL_IDX(6, 2, CoilType)
        CCN_STD_SPEED = CCN_standard_speed(SpeedIdx, mdIdx, CoilTyp)
        ' For MELREMEX with the flag set, the special speed replaces the standard one.
        If IsUser("MELREMEX") AndAlso Melremex_CCN_With_Special_Speed Then
            CCN_STD_SPEED = CCN_special_speed(SpeedIdx, mdIdx, CoilTyp)
        End If

    End Function
End Module
