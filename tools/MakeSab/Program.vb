' Writes SAB.dat, the program's data workbook (Excel 97-2003, BIFF8), from a folder of .tsv files:
' one sheet per file, named as the file without its extension, the file's first line as the
' header row. Usage: MakeSab <folder of .tsv> <output SAB.dat>
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports NPOI.HSSF.UserModel

Module Program

    Function Main(args As String()) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: MakeSab <folder of .tsv> <output SAB.dat>")
            Return 2
        End If

        Dim book As New HSSFWorkbook()
        For Each file In Directory.GetFiles(args(0), "*.tsv").OrderBy(Function(f) f, StringComparer.Ordinal)
            Dim name = Path.GetFileNameWithoutExtension(file)
            ' TEXTS holds text lines only, so a line such as "4" stays a string there.
            Dim allText = (name = "TEXTS")
            Dim sheet = book.CreateSheet(name)
            Dim lines = System.IO.File.ReadAllLines(file, Encoding.UTF8)
            For r = 0 To lines.Length - 1
                Dim cells = lines(r).Split(ControlChars.Tab)
                Dim row = sheet.CreateRow(r)
                For c = 0 To cells.Length - 1
                    Dim s = cells(c)
                    If s = "" Then Continue For
                    Dim v As Double
                    If Not allText AndAlso Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                        row.CreateCell(c).SetCellValue(v)
                    Else
                        row.CreateCell(c).SetCellValue(s)
                    End If
                Next
            Next
        Next

        Using out As New FileStream(args(1), FileMode.Create, FileAccess.Write)
            book.Write(out)
        End Using
        Return 0
    End Function

End Module
