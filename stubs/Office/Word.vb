' Stand-in for Microsoft Word, which the program reaches late bound through
' CreateObject("Word.Application"). There is no COM under Mono: CreateObject finds the class by
' its ProgId in the DLLs beside the program. Only the members the program calls are here.
' The document keeps its text: what is typed at the selection, its paragraphs, its tables' cells
' and its headers. Setting Visible = True (Word handed to the user) or PrintOut writes it to a
' text file in the temp folder, headers first, tables as tab-separated rows, and the path is
' printed and kept in LastFile.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application

        ''' <summary>Path of the last file written, for tests.</summary>
        Public Shared LastFile As String

        Private mDocuments As New Documents
        Private mOptions As New Options

        Public WriteOnly Property Visible As Boolean
            Set(ByVal value As Boolean)
                If value AndAlso mDocuments.Last IsNot Nothing Then mDocuments.Last.WriteFile()
            End Set
        End Property

        Public Property ScreenUpdating As Boolean
        ' 0 none, -1 all.
        Public Property DisplayAlerts As Integer
        Public Property PrintPreview As Boolean
        Public Property ActivePrinter As String

        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Documents As Documents
            Get
                Return mDocuments
            End Get
        End Property

        ' The selection of the last document added.
        Public ReadOnly Property Selection As Selection
            Get
                If mDocuments.Last Is Nothing Then Return Nothing
                Return mDocuments.Last.Selection
            End Get
        End Property

        Public ReadOnly Property Options As Options
            Get
                Return mOptions
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ' At 96 pixels per inch: 15 pixels are 11.25 points.
        Public Function PixelsToPoints(ByVal Pixels As Single, Optional ByVal fVertical As Boolean = False) As Single
            Return Pixels * 72 / 96
        End Function

        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing)
        End Sub

    End Class

    Public Class Options
        Public Property Overtype As Boolean
    End Class

    Public Class Documents

        Friend Last As Document

        Public Function Add() As Document
            Last = New Document
            Return Last
        End Function

    End Class

    Public Class Document

        ' The body as typed, paragraph marks as vbCr; the final paragraph mark is not in it.
        Friend Body As New StringBuilder
        ' Where the selection types.
        Friend InsertAt As Integer
        ' Each table stands before the character of Body at its Anchor.
        Friend Tables As New List(Of Table)
        Friend Selection As Selection
        Private mPageSetup As New PageSetup
        Private mShapes As New Shapes
        Private mSection As New Section

        Friend Sub New()
            Selection = New Selection(Me)
        End Sub

        Friend Sub Insert(ByVal s As String)
            Body.Insert(InsertAt, s)
            For Each t As Table In Tables
                If t.Anchor > InsertAt Then t.Anchor = t.Anchor + s.Length
            Next
            InsertAt = InsertAt + s.Length
        End Sub

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return mPageSetup
            End Get
        End Property

        ' Only serves as a place: to Select, or to put a table or a line at.
        Public Function Range(ByVal Start As Integer, ByVal [End] As Integer) As Range
            Return New Range(Me, Start)
        End Function

        Public ReadOnly Property Characters As Characters
            Get
                Return New Characters(Me)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return mShapes
            End Get
        End Property

        ' A new document has one section.
        Public ReadOnly Property Sections(ByVal Index As Integer) As Section
            Get
                If Index <> 1 Then Throw New IndexOutOfRangeException("No section " & Index)
                Return mSection
            End Get
        End Property

        Public Sub PrintOut(Optional ByVal Background As Object = Nothing, Optional ByVal Append As Object = Nothing,
                            Optional ByVal Range As Object = Nothing, Optional ByVal Item As Object = Nothing,
                            Optional ByVal Copies As Object = Nothing, Optional ByVal PageType As Object = Nothing,
                            Optional ByVal PrintToFile As Object = Nothing, Optional ByVal ManualDuplexPrint As Object = Nothing)
            WriteFile()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub

        Friend Sub WriteFile()
            Dim sb As New StringBuilder
            Dim i As Integer
            For i = 1 To 3
                If mSection.Headers(i).Range.Text <> "" Then sb.Append(mSection.Headers(i).Range.Text & vbCr)
            Next
            Dim pos As Integer = 0
            For Each t As Table In Tables.OrderBy(Function(x) x.Anchor)
                sb.Append(Body.ToString(pos, t.Anchor - pos))
                If sb.Length > 0 AndAlso sb(sb.Length - 1) <> vbCr Then sb.Append(vbCr)
                For Each row As Cell() In t.CellRows
                    For i = 0 To row.Length - 1
                        If i > 0 Then sb.Append(vbTab)
                        sb.Append(row(i).Range.Text)
                    Next
                    sb.Append(vbCr)
                Next
                pos = t.Anchor
            Next
            sb.Append(Body.ToString(pos, Body.Length - pos))
            Dim text As String = sb.ToString().Replace(vbCrLf, vbCr).Replace(vbLf, vbCr).Replace(vbCr, Environment.NewLine)
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Word-" & Date.Now.ToString("yyyyMMdd-HHmmss-fffffff") & ".txt")
            File.WriteAllText(path, text)
            Console.WriteLine(path)
            Application.LastFile = path
        End Sub

    End Class

    Public Class Characters

        Private Doc As Document

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

        ' Counts the final paragraph mark, as Word does; tables are not counted.
        Public ReadOnly Property Count As Integer
            Get
                Return Doc.Body.Length + 1
            End Get
        End Property

    End Class

    ' A4 portrait, one-inch margins.
    Public Class PageSetup

        Private mOrientation As Integer

        Public Property PageWidth As Single = 595.3
        Public Property PageHeight As Single = 841.9
        Public Property LeftMargin As Single = 72
        Public Property RightMargin As Single = 72
        Public Property TopMargin As Single = 72
        Public Property BottomMargin As Single = 72
        Public Property DifferentFirstPageHeaderFooter As Boolean
        Public Property HeaderDistance As Single

        ' 0 portrait, 1 landscape: turning the page swaps its width and height.
        Public Property Orientation As Integer
            Get
                Return mOrientation
            End Get
            Set(ByVal value As Integer)
                If value <> mOrientation Then
                    Dim w As Single = PageWidth
                    PageWidth = PageHeight
                    PageHeight = w
                End If
                mOrientation = value
            End Set
        End Property

    End Class

    ' A document's range only marks a place; a header's or a cell's range holds its text.
    Public Class Range

        Private Doc As Document
        Friend Start As Integer

        Friend Sub New(ByVal Doc As Document, ByVal Start As Integer)
            Me.Doc = Doc
            Me.Start = Start
        End Sub

        Public Property Text As String = ""
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat

        Public Sub [Select]()
            Doc.InsertAt = Start
        End Sub

    End Class

    Public Class Selection

        Private Doc As Document

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

        Public ReadOnly Property Font As New Font
        Public ReadOnly Property ParagraphFormat As New ParagraphFormat

        Public ReadOnly Property Tables As Tables
            Get
                Return New Tables(Doc)
            End Get
        End Property

        Public Sub TypeText(ByVal Text As String)
            Doc.Insert(Text)
        End Sub

        Public Sub TypeParagraph()
            Doc.Insert(vbCr)
        End Sub

        ' A page break, Chr(12) in Word's text.
        Public Sub InsertNewPage()
            Doc.Insert(Chr(12))
        End Sub

    End Class

    Public Class Font
        Public Property Size As Single
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Integer
        Public Property Name As String
    End Class

    Public Class ParagraphFormat

        ' 0 left, 1 center, 2 right, 3 justify.
        Public Property Alignment As Integer
        ' 0 single, 4 exactly LineSpacing points.
        Public Property LineSpacingRule As Integer
        Public Property LineSpacing As Single
        Public Property SpaceAfterAuto As Boolean
        Public Property SpaceBeforeAuto As Boolean
        Public Property SpaceBefore As Single
        Public Property SpaceAfter As Single
        Public ReadOnly Property TabStops As New TabStops

        ' Single line spacing.
        Public Sub Space1()
            LineSpacingRule = 0
        End Sub

    End Class

    Public Class TabStops

        Private List As New List(Of TabStop)

        Public Sub ClearAll()
            List.Clear()
        End Sub

        ' Position in points from the left margin.
        Public Function Add(ByVal Position As Single) As TabStop
            Dim t As New TabStop With {.Position = Position}
            List.Add(t)
            Return t
        End Function

    End Class

    Public Class TabStop
        Friend Position As Single
        ' 0 left, 1 center, 2 right.
        Public Property Alignment As Integer
    End Class

    Public Class Tables

        Private Doc As Document

        Friend Sub New(ByVal Doc As Document)
            Me.Doc = Doc
        End Sub

        ' The table goes in front of the character at Range.
        Public Function Add(ByVal Range As Range, ByVal NumRows As Integer, ByVal NumColumns As Integer) As Table
            Dim t As New Table(NumRows, NumColumns)
            t.Anchor = Range.Start
            Doc.Tables.Add(t)
            Return t
        End Function

    End Class

    Public Class Table

        Friend Anchor As Integer
        Friend CellRows As New List(Of Cell())
        Private NumColumns As Integer
        Private mColumns As New List(Of Column)
        Private mRows As Rows

        Friend Sub New(ByVal NumRows As Integer, ByVal NumColumns As Integer)
            Me.NumColumns = NumColumns
            Dim i As Integer
            For i = 1 To NumColumns
                mColumns.Add(New Column)
            Next
            For i = 1 To NumRows
                AddRow()
            Next
            mRows = New Rows(Me)
        End Sub

        Friend Sub AddRow()
            Dim row(NumColumns - 1) As Cell
            Dim i As Integer
            For i = 0 To NumColumns - 1
                row(i) = New Cell
            Next
            CellRows.Add(row)
        End Sub

        Public Property Spacing As Single
        Public Property LeftPadding As Single
        Public Property RightPadding As Single
        Public ReadOnly Property Range As New Range(Nothing, 0)

        Public ReadOnly Property Columns(ByVal Index As Integer) As Column
            Get
                Return mColumns(Index - 1)
            End Get
        End Property

        ' As in Word, a row or column the table does not have is an error.
        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            If Row < 1 Or Row > CellRows.Count Or Column < 1 Or Column > NumColumns Then
                Throw New IndexOutOfRangeException("The requested member of the collection does not exist.")
            End If
            Return CellRows(Row - 1)(Column - 1)
        End Function

        Public ReadOnly Property Rows As Rows
            Get
                Return mRows
            End Get
        End Property

    End Class

    Public Class Column
        ' In points.
        Public Property Width As Single
    End Class

    Public Class Cell
        Public ReadOnly Property Range As New Range(Nothing, 0)
        Public ReadOnly Property Borders As New Borders
        Public Property BottomPadding As Single
    End Class

    ' All the rows of a table.
    Public Class Rows

        Private Table As Table

        Friend Sub New(ByVal Table As Table)
            Me.Table = Table
        End Sub

        Public ReadOnly Property Borders As New Borders
        Public Property Height As Single
        ' 2: exactly Height.
        Public Property HeightRule As Integer

        ' Adds a row at the end.
        Public Sub Add()
            Table.AddRow()
        End Sub

    End Class

    Public Class Borders
        Public Property Enable As Integer
    End Class

    Public Class Section

        Private mHeaders() As HeaderFooter = {New HeaderFooter, New HeaderFooter, New HeaderFooter}

        ' 1 primary, 2 first page, 3 even pages.
        Public ReadOnly Property Headers(ByVal Index As Integer) As HeaderFooter
            Get
                Return mHeaders(Index - 1)
            End Get
        End Property

    End Class

    Public Class HeaderFooter
        Public ReadOnly Property Range As New Range(Nothing, 0)
        Public ReadOnly Property PageNumbers As New PageNumbers
        Public ReadOnly Property Shapes As New Shapes
    End Class

    Public Class PageNumbers

        ' The page number field is not kept.
        Public Sub Add(ByVal PageNumberAlignment As Integer)
        End Sub

    End Class

    ' The document's and the headers' drawing layer: pictures and lines are not kept.
    Public Class Shapes

        Public Function AddCanvas(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single,
                                  Optional ByVal Anchor As Object = Nothing) As Shape
            Return New Shape
        End Function

        Public Function AddLine(ByVal BeginX As Single, ByVal BeginY As Single, ByVal EndX As Single, ByVal EndY As Single,
                                Optional ByVal Anchor As Object = Nothing) As Shape
            Return New Shape
        End Function

        Public Sub AddPicture(ByVal FileName As String, ByVal LinkToFile As Boolean, ByVal SaveWithDocument As Boolean,
                              ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single)
        End Sub

    End Class

    ' A line or a drawing canvas.
    Public Class Shape
        ' -1 visible.
        Public Property Visible As Integer
        Public ReadOnly Property Line As New LineFormat
        Public ReadOnly Property CanvasItems As New CanvasShapes
    End Class

    Public Class CanvasShapes

        Public Sub AddPicture(ByVal FileName As String, ByVal LinkToFile As Boolean, ByVal SaveWithDocument As Boolean,
                              ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single)
        End Sub

    End Class

    Public Class LineFormat
        ' 1 single.
        Public Property Style As Integer
        Public ReadOnly Property ForeColor As New ColorFormat
        ' In points.
        Public Property Weight As Single
    End Class

    Public Class ColorFormat
        Public Property RGB As Integer
    End Class

End Namespace
