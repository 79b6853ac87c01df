' Stands in for Microsoft.VisualBasic.FileSystem where PDF_DOC.vb calls it by that name (the only
' file that does). Mono's VB runtime writes a file opened for Output or Append as UTF-8 (its
' VB6OutputFile.OpenFile sets New UTF8Encoding(False)), where .NET Framework writes the ANSI code
' page, one byte per character: PDF_DOC's compressed page streams, held one character per byte
' (Chr(0..255)), came out corrupted. Print and PrintLine first set such a file's writer to code page
' 1252, the ANSI code page of the PDF's WinAnsiEncoding, which gives back each byte Chr and Asc map
' (under Mono as on Windows), so that Seek and LOF count the bytes written; every member then hands
' on to the VB runtime. Compiled into the program so that the runtime's file numbers are the
' program's own.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports VB = Microsoft.VisualBasic

Friend Class FileSystem

    Private Shared ReadOnly Ansi As Encoding = Encoding.GetEncoding(1252)

    Private Shared Sub WriteAnsi(ByVal FileNumber As Integer)
        Dim mode As OpenMode = VB.FileSystem.FileAttr(FileNumber)
        If mode <> OpenMode.Output And mode <> OpenMode.Append Then Exit Sub
        Dim file As Object = GetType(VB.FileSystem).GetMethod("GetStream", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(Assembly), GetType(Integer)}, Nothing).Invoke(Nothing, {Assembly.GetExecutingAssembly(), FileNumber})
        Dim t As Type = file.GetType().BaseType
        Dim fEncoding As FieldInfo = t.GetField("m_Encoding", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fEncoding.GetValue(file) Is Ansi Then Exit Sub
        Dim fWriter As FieldInfo = t.GetField("m_sw", BindingFlags.NonPublic Or BindingFlags.Instance)
        CType(fWriter.GetValue(file), StreamWriter).Flush()
        Dim stream As FileStream = t.GetField("m_file", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(file)
        fEncoding.SetValue(file, Ansi)
        fWriter.SetValue(file, New StreamWriter(stream, Ansi) With {.AutoFlush = True, .NewLine = vbCrLf})
    End Sub

    Public Shared Sub PrintLine(ByVal FileNumber As Integer, ByVal ParamArray Output() As Object)
        WriteAnsi(FileNumber)
        VB.FileSystem.PrintLine(FileNumber, Output)
    End Sub

    Public Shared Sub Print(ByVal FileNumber As Integer, ByVal ParamArray Output() As Object)
        WriteAnsi(FileNumber)
        VB.FileSystem.Print(FileNumber, Output)
    End Sub

    Public Shared Sub FileOpen(ByVal FileNumber As Integer, ByVal FileName As String, ByVal Mode As OpenMode, Optional ByVal Access As OpenAccess = OpenAccess.Default)
        VB.FileSystem.FileOpen(FileNumber, FileName, Mode, Access)
    End Sub

    Public Shared Sub FileClose(ByVal ParamArray FileNumbers() As Integer)
        VB.FileSystem.FileClose(FileNumbers)
    End Sub

    Public Shared Function Seek(ByVal FileNumber As Integer) As Long
        Return VB.FileSystem.Seek(FileNumber)
    End Function

    Public Shared Sub Seek(ByVal FileNumber As Integer, ByVal Position As Long)
        VB.FileSystem.Seek(FileNumber, Position)
    End Sub

    Public Shared Function LOF(ByVal FileNumber As Integer) As Long
        Return VB.FileSystem.LOF(FileNumber)
    End Function

    Public Shared Function LineInput(ByVal FileNumber As Integer) As String
        Return VB.FileSystem.LineInput(FileNumber)
    End Function

    Public Shared Sub FileGet(ByVal FileNumber As Integer, ByRef Value As String, Optional ByVal RecordNumber As Long = -1)
        VB.FileSystem.FileGet(FileNumber, Value, RecordNumber)
    End Sub

    Public Shared Sub FileGet(ByVal FileNumber As Integer, ByRef Value As ValueType, Optional ByVal RecordNumber As Long = -1)
        VB.FileSystem.FileGet(FileNumber, Value, RecordNumber)
    End Sub

    Public Shared Sub FileGet(ByVal FileNumber As Integer, ByRef Value As Array, Optional ByVal RecordNumber As Long = -1, Optional ByVal ArrayIsDynamic As Boolean = False)
        VB.FileSystem.FileGet(FileNumber, Value, RecordNumber, ArrayIsDynamic)
    End Sub

    Public Shared Sub FilePut(ByVal FileNumber As Integer, ByVal Value As Array)
        VB.FileSystem.FilePut(FileNumber, Value)
    End Sub

End Class
