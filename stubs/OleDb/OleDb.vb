' Stands in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0, "Excel 8.0"), which Mono lacks:
' its New OleDbConnection() throws NotImplementedException. Compiled into the program, these types
' take precedence over System.Data's, so TABELLE.vb uses them unchanged. Open reads the Excel
' 97-2003 workbook named by the connection string's Data Source with ExcelDataReader. Fill answers
' the two statements TABELLE.XLS_CreateTable sends, "Select * from [T]" and "Select [F] from [T]",
' as Jet does: with HDR=YES the first row names the columns (an empty name becomes F<n>), a sheet
' T or T$ is the table, Fill into an existing DataTable of that name appends its rows, and an
' unknown table or column throws. Each cell keeps its type (Double, String or DBNull) in columns of
' type Object, which is what the readers' conversions expect from Jet's IMEX=1.
Imports System.Data.Common
Imports System.IO
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String = ""

        ' Each sheet by name, any case: its rows as read, the header row first when Header is set.
        Friend Sheets As Dictionary(Of String, List(Of Object()))
        Friend Header As Boolean

        Public Sub Open()
            Dim cs As New DbConnectionStringBuilder()
            cs.ConnectionString = ConnectionString
            Dim file As String = cs("Data Source")
            ' A Windows path ("folder\SAB.dat") is tried with "/" where it is not found as given.
            If Not IO.File.Exists(file) Then file = file.Replace("\"c, "/"c)
            Dim props As String = ""
            If cs.ContainsKey("Extended Properties") Then props = cs("Extended Properties")
            Header = Not Regex.IsMatch(props, "HDR\s*=\s*NO", RegexOptions.IgnoreCase)

            Sheets = New Dictionary(Of String, List(Of Object()))(StringComparer.OrdinalIgnoreCase)
            Using stream As FileStream = IO.File.OpenRead(file)
                Using reader As IExcelDataReader = ExcelReaderFactory.CreateBinaryReader(stream)
                    Do
                        Dim rows As New List(Of Object())
                        While reader.Read()
                            Dim cells(reader.FieldCount - 1) As Object
                            For i As Integer = 0 To reader.FieldCount - 1
                                cells(i) = If(reader.GetValue(i), DBNull.Value)
                            Next
                            rows.Add(cells)
                        End While
                        Sheets(reader.Name) = rows
                    Loop While reader.NextResult()
                End Using
            End Using
        End Sub

        Public Sub Close()
            Sheets = Nothing
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Dim sql As String = SelectCommand.CommandText
            Dim m As Match = Regex.Match(sql, "^\s*select\s+(\*|\[([^\]]+)\])\s+from\s+\[([^\]]+)\]\s*$", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New InvalidOperationException("Statement not supported: " & sql)

            Dim conn As OleDbConnection = SelectCommand.Connection
            Dim sheetName As String = m.Groups(3).Value
            Dim rows As List(Of Object()) = Nothing
            If Not conn.Sheets.TryGetValue(sheetName, rows) AndAlso Not conn.Sheets.TryGetValue(sheetName.TrimEnd("$"c), rows) Then
                Throw New InvalidOperationException("The Microsoft Jet database engine could not find the object '" & sheetName & "'.")
            End If

            ' The sheet's column names, from its header row or F1, F2, ...
            Dim width As Integer = 0
            For Each r As Object() In rows
                width = Math.Max(width, r.Length)
            Next
            Dim names As New List(Of String)
            For i As Integer = 0 To width - 1
                Dim name As String = ""
                If conn.Header AndAlso rows.Count > 0 AndAlso i < rows(0).Length AndAlso Not IsDBNull(rows(0)(i)) Then name = CStr(rows(0)(i))
                If name = "" OrElse names.Contains(name, StringComparer.OrdinalIgnoreCase) Then name = "F" & (i + 1)
                names.Add(name)
            Next

            ' The selected columns, as sheet column indexes.
            Dim picked As New List(Of Integer)
            If m.Groups(2).Success Then
                Dim i As Integer = names.FindIndex(Function(n) String.Equals(n, m.Groups(2).Value, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New InvalidOperationException("No value given for one or more required parameters.")
                picked.Add(i)
            Else
                For i As Integer = 0 To width - 1
                    picked.Add(i)
                Next
            End If

            Dim table As DataTable = dataSet.Tables(srcTable)
            If table Is Nothing Then table = dataSet.Tables.Add(srcTable)
            For Each i As Integer In picked
                If Not table.Columns.Contains(names(i)) Then table.Columns.Add(names(i), GetType(Object))
            Next

            Dim added As Integer = 0
            For r As Integer = If(conn.Header, 1, 0) To rows.Count - 1
                Dim row As DataRow = table.NewRow()
                For Each i As Integer In picked
                    If i < rows(r).Length Then row(names(i)) = rows(r)(i)
                Next
                table.Rows.Add(row)
                added += 1
            Next
            Return added
        End Function
    End Class

End Namespace
