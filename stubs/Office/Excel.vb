' Stand-in for Microsoft Excel, which the program reaches late bound through
' CreateObject("Excel.Application"). There is no COM under Mono: CreateObject finds the class by
' its ProgId in the DLLs beside the program. Only the members the program calls are here.
' The workbook keeps its cells' values, formulas and formats. Setting Visible = True hands the
' workbook to the user: its sheet is then written to a text file in the temp folder, one
' tab-separated line per row, formulas as written, and the path is printed and kept in LastFile.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application

        ''' <summary>Path of the last file written, for tests.</summary>
        Public Shared LastFile As String

        Private mWorkbooks As New Workbooks
        Private mLanguageSettings As New LanguageSettings

        Public WriteOnly Property Visible As Boolean
            Set(ByVal value As Boolean)
                If value AndAlso mWorkbooks.Last IsNot Nothing Then
                    LastFile = mWorkbooks.Last.Sheet.WriteFile()
                End If
            End Set
        End Property

        Public Property DisplayAlerts As Boolean
        Public Property ScreenUpdating As Boolean

        ' The program reads it with Val, e.g. 16 for Office 2016 and later.
        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property LanguageSettings As LanguageSettings
            Get
                Return mLanguageSettings
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return mWorkbooks
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Sub Quit()
        End Sub

    End Class

    Public Class LanguageSettings

        ' Id 1 asks for the install language: always English (United States).
        Public ReadOnly Property LanguageID(ByVal Id As Integer) As Integer
            Get
                Return 1033
            End Get
        End Property

    End Class

    Public Class Workbooks

        Friend Last As Workbook

        Public Function Add() As Workbook
            Last = New Workbook
            Return Last
        End Function

    End Class

    Public Class Workbook

        Friend Sheet As New Worksheet

        ' A new workbook has a single sheet.
        Public ReadOnly Property Sheets(ByVal Index As Integer) As Worksheet
            Get
                If Index <> 1 Then Throw New IndexOutOfRangeException("No sheet " & Index)
                Return Sheet
            End Get
        End Property

    End Class

    ' What one cell holds. Value is the value or formula as the program set it.
    Friend Class CellData
        Friend Row, Col As Integer
        Friend Value As Object
        Friend NumberFormat As String = "General"
        Friend HorizontalAlignment, VerticalAlignment As Integer
        Friend WrapText, Bold As Boolean
        Friend FontColor, BorderWeight, BorderColor, InteriorColor As Integer
    End Class

    Public Class Worksheet

        Friend Store As New Dictionary(Of String, CellData)
        Friend Merged As New List(Of Range)
        Friend Widths As New Dictionary(Of Integer, Double)
        Friend Heights As New Dictionary(Of Integer, Double)
        Private mShapes As New Shapes

        Friend Function Cell(ByVal Row As Integer, ByVal Col As Integer) As CellData
            Dim key As String = Row & "," & Col
            If Not Store.ContainsKey(key) Then
                Store(key) = New CellData With {.Row = Row, .Col = Col}
            End If
            Return Store(key)
        End Function

        ' True for a cell inside a merged area other than its top left one, which gets no value.
        Friend Function Hidden(ByVal Row As Integer, ByVal Col As Integer) As Boolean
            For Each m As Range In Merged
                If Row >= m.Row1 And Row <= m.Row2 And Col >= m.Col1 And Col <= m.Col2 Then
                    If Not (Row = m.Row1 And Col = m.Col1) Then Return True
                End If
            Next
            Return False
        End Function

        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
            End Get
        End Property

        ' The block spanned by two cells, e.g. Range(Cells(2, 2), Cells(2, 9)) for B2:I2.
        Public ReadOnly Property Range(ByVal Cell1 As Range, ByVal Cell2 As Range) As Range
            Get
                Return New Range(Me, Math.Min(Cell1.Row1, Cell2.Row1), Math.Min(Cell1.Col1, Cell2.Col1),
                                 Math.Max(Cell1.Row2, Cell2.Row2), Math.Max(Cell1.Col2, Cell2.Col2))
            End Get
        End Property

        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me, 0)
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me, 0)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return mShapes
            End Get
        End Property

        ' Writes the cells with a value: line n is row n, field k is column k.
        Friend Function WriteFile() As String
            Dim lastCol As New Dictionary(Of Integer, Integer)
            Dim lastRow As Integer = 0
            For Each c As CellData In Store.Values
                If Not IsNothing(c.Value) Then
                    If c.Row > lastRow Then lastRow = c.Row
                    If Not lastCol.ContainsKey(c.Row) OrElse c.Col > lastCol(c.Row) Then lastCol(c.Row) = c.Col
                End If
            Next
            Dim sb As New StringBuilder
            Dim r, k As Integer
            For r = 1 To lastRow
                If lastCol.ContainsKey(r) Then
                    For k = 1 To lastCol(r)
                        If k > 1 Then sb.Append(vbTab)
                        If Store.ContainsKey(r & "," & k) Then sb.Append(AsText(Store(r & "," & k).Value))
                    Next
                End If
                sb.Append(Environment.NewLine)
            Next
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Excel-" & Date.Now.ToString("yyyyMMdd-HHmmss-fffffff") & ".txt")
            File.WriteAllText(path, sb.ToString())
            Console.WriteLine(path)
            Return path
        End Function

        Private Function AsText(ByVal v As Object) As String
            If IsNothing(v) Then Return ""
            If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return v.ToString()
        End Function

    End Class

    ' One cell or a block of cells. Setting a property sets it on every cell of the block.
    Public Class Range

        Private Sheet As Worksheet
        Friend Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer)
            If Row1 < 1 Or Col1 < 1 Then Throw New ArgumentOutOfRangeException("Cells", "Rows and columns start at 1")
            Me.Sheet = Sheet
            Me.Row1 = Row1 : Me.Col1 = Col1 : Me.Row2 = Row2 : Me.Col2 = Col2
        End Sub

        Friend Function AllCells() As List(Of CellData)
            Dim list As New List(Of CellData)
            Dim r, c As Integer
            For r = Row1 To Row2
                For c = Col1 To Col2
                    list.Add(Sheet.Cell(r, c))
                Next
            Next
            Return list
        End Function

        ' A string starting with "=" is a formula, one starting with "'" is text: both are kept as
        ' written. In a merged area only the top left cell takes the value.
        Public WriteOnly Property Value As Object
            Set(ByVal value As Object)
                For Each c As CellData In AllCells()
                    If Not Sheet.Hidden(c.Row, c.Col) Then c.Value = value
                Next
            End Set
        End Property

        ' The formula in the user's language, e.g. "=ROUND((N7*(100-O7)/100);1)"; kept like Value.
        Public WriteOnly Property FormulaLocal As Object
            Set(ByVal value As Object)
                Me.Value = value
            End Set
        End Property

        Public WriteOnly Property NumberFormat As String
            Set(ByVal value As String)
                For Each c As CellData In AllCells() : c.NumberFormat = value : Next
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In AllCells() : c.HorizontalAlignment = value : Next
            End Set
        End Property

        Public WriteOnly Property VerticalAlignment As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In AllCells() : c.VerticalAlignment = value : Next
            End Set
        End Property

        Public WriteOnly Property WrapText As Boolean
            Set(ByVal value As Boolean)
                For Each c As CellData In AllCells() : c.WrapText = value : Next
            End Set
        End Property

        ' As in Excel with alerts off, the merged area keeps only the top left value.
        Public Sub Merge()
            For Each c As CellData In AllCells()
                If Not (c.Row = Row1 And c.Col = Col1) Then c.Value = Nothing
            Next
            Sheet.Merged.Add(Me)
        End Sub

        ' Removes values and formats.
        Public Sub Clear()
            Dim r, c As Integer
            For r = Row1 To Row2
                For c = Col1 To Col2
                    Sheet.Store.Remove(r & "," & c)
                Next
            Next
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font With {.Range = Me}
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders With {.Range = Me}
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior With {.Range = Me}
            End Get
        End Property

    End Class

    Public Class Font

        Friend Range As Range

        Public WriteOnly Property Bold As Boolean
            Set(ByVal value As Boolean)
                For Each c As CellData In Range.AllCells() : c.Bold = value : Next
            End Set
        End Property

        Public WriteOnly Property Color As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In Range.AllCells() : c.FontColor = value : Next
            End Set
        End Property

    End Class

    Public Class Borders

        Friend Range As Range

        Public WriteOnly Property Weight As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In Range.AllCells() : c.BorderWeight = value : Next
            End Set
        End Property

        Public WriteOnly Property Color As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In Range.AllCells() : c.BorderColor = value : Next
            End Set
        End Property

    End Class

    Public Class Interior

        Friend Range As Range

        Public WriteOnly Property Color As Integer
            Set(ByVal value As Integer)
                For Each c As CellData In Range.AllCells() : c.InteriorColor = value : Next
            End Set
        End Property

    End Class

    ' Columns(i) is column i; Columns alone stands for all of them (index 0).
    Public Class Columns

        Private Sheet As Worksheet
        Private Index As Integer

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Index As Integer)
            Me.Sheet = Sheet
            Me.Index = Index
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Columns
            Get
                Return New Columns(Sheet, Index)
            End Get
        End Property

        ' In characters; Excel's standard width is 8.43.
        Public Property ColumnWidth As Double
            Get
                If Sheet.Widths.ContainsKey(Index) Then Return Sheet.Widths(Index)
                Return 8.43
            End Get
            Set(ByVal value As Double)
                Sheet.Widths(Index) = value
            End Set
        End Property

    End Class

    ' Rows(i) is row i.
    Public Class Rows

        Private Sheet As Worksheet
        Private Index As Integer

        Friend Sub New(ByVal Sheet As Worksheet, ByVal Index As Integer)
            Me.Sheet = Sheet
            Me.Index = Index
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Rows
            Get
                Return New Rows(Sheet, Index)
            End Get
        End Property

        ' In points; Excel's standard height is 15.
        Public Property RowHeight As Double
            Get
                If Sheet.Heights.ContainsKey(Index) Then Return Sheet.Heights(Index)
                Return 15
            End Get
            Set(ByVal value As Double)
                Sheet.Heights(Index) = value
            End Set
        End Property

    End Class

    Public Class Shapes

        ' The logo: the picture is not kept.
        Public Sub AddPicture(ByVal Filename As String, ByVal LinkToFile As Boolean, ByVal SaveWithDocument As Boolean,
                              ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single)
        End Sub

    End Class

End Namespace
