Imports System.IO
Imports Xunit

''' <summary>
''' The exports to Excel and Word, each from its button after the calculation with the start-up
''' defaults (CRR 2/3/4 at medium speed), read back from the file the Office stand-in wrote.
''' </summary>
Public Class OfficeExportTests

    ' A project as a user makes it (Project.Make), then the results grid with action on it.
    Private Shared Sub OnResults(ByVal action As Action(Of CalcGrid))
        Project.Make()
        Project.OnResults(action)
    End Sub

    Private Shared Function Lines(ByVal path As String) As String()
        Return File.ReadAllLines(path)
    End Function

    <Fact>
    Public Sub ResultsGoToExcelOneRowPerUnit()
        OnResults(Sub(f) f.CmdExcel.PerformClick())
        Dim rows = Lines(Excel.Application.LastFile).Where(Function(l) l.StartsWith("3" & vbTab)).ToList()
        Assert.Single(rows)
        Assert.Equal({"3", "CRR 4", "Med"}, rows(0).Split(vbTab(0)).Take(3))
    End Sub

    <Fact>
    Public Sub ResultsGoToWordOpenAndPrinted()
        Dim opened As String = Nothing
        OnResults(Sub(f)
                      f.Cmd_WORD_EXPORT_VISIB.PerformClick()
                      opened = Word.Application.LastFile
                      ' The print dialog asks for the printer: OK.
                      Dim t As New Timer With {.Interval = 200, .Enabled = True}
                      AddHandler t.Tick, Sub()
                                             For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                                 If d.Visible AndAlso d IsNot f AndAlso d.Modal Then t.Stop() : d.DialogResult = DialogResult.OK
                                             Next
                                         End Sub
                      f.Cmd_WORD_EXPORT_INVISIB.PerformClick()
                  End Sub)
        Assert.Contains(Lines(opened), Function(l) l.StartsWith("1" & vbTab & "CRR 2" & vbTab & "Med" & vbTab & "-18.0" & vbTab & "12.0" & vbTab & "0.091"))
        Assert.NotEqual(opened, Word.Application.LastFile)
        Assert.Equal(Lines(opened), Lines(Word.Application.LastFile))
    End Sub

    <Fact>
    Public Sub AccessoryListGoesToExcel()
        OnResults(Sub(f)
                  End Sub)
        Screens.OnShown(Of AccGrid)(Sub(f)
                                        f.CmdExcel.PerformClick()
                                        f.Cmd11.PerformClick()
                                    End Sub)
        Screens.Run(Sub() Forms.AccGrid.ShowDialog())
        Dim l = Lines(Excel.Application.LastFile)
        Assert.Equal(vbTab & "CRR 3 cabinet unit, vertical [2T]", l(0))
        Assert.Equal(vbTab & "Code" & vbTab & "Code N." & vbTab & "Description", l(2))
        Assert.Equal(vbTab & "TCR" & vbTab & "A1001" & vbTab & "Wall thermostat with 3-speed switch", l(3))
    End Sub

    ' The offer of the project, with 2 pieces of the first accessory.
    Private Shared Sub OnOffer(ByVal action As Action(Of OfferShow))
        Project.Make()
        Screens.Run(Sub() SetAccSelected(inp(ActualPos).AccSelected, 1, 2))
        Project.OnOffer(action)
    End Sub

    <Fact>
    Public Sub OfferGoesToExcelWithLocalizedTotals()
        ' Excel's language as the configuration keeps it; the program reads it at start.
        Screens.Run(Sub()
                        Global.PELNEDOR.My.Settings.ExcelLanguage = "Italian"
                        ReadExcelLanguages()
                    End Sub)
        OnOffer(Sub(f) f.CmdExportXLS.PerformClick())
        Dim l = Lines(Excel.Application.LastFile).Select(Function(x) x.Split(vbTab(0))).ToList()
        Dim unit = l.FindIndex(Function(r) r.Contains("CRR 3-MV"))
        Dim total = l.FindIndex(Function(r) r.Contains("TOTALE"))
        ' ROUND and SUM in Italian, from EXCEL_NAMES; the stand-in's Excel is English, which the user is told.
        Assert.Equal({"560", "1", "=L" & unit + 1 & "*M" & unit + 1}, l(unit).Skip(11).Take(3))
        Assert.Equal("=ARROTONDA((N" & unit + 1 & "*(100-O" & unit + 1 & ")/100);1)", l(unit)(15))
        Assert.Contains("TCR", String.Join(" ", l(unit + 1)))
        Assert.Equal("2", l(unit + 1)(12))
        Assert.Equal("=SOMMA(N" & unit & ":N" & total & ")", l(total)(13))
        Assert.Equal("=SOMMA(P" & unit & ":P" & total & ")", l(total)(15))
        Assert.Contains(Screens.Messages, Function(m) m.Contains("Correct setting: English"))
    End Sub

    <Fact>
    Public Sub OfferGoesToWordOpenAndPrinted()
        Dim opened As String = Nothing, progressShown As Boolean = True
        OnOffer(Sub(f)
                    f.Cmd_WORD_EXPORT_VISIB.PerformClick()
                    opened = Word.Application.LastFile
                    f.Cmd_WORD_EXPORT_INVISIB.PerformClick()
                    progressShown = Forms.PROGRESS_OF_CALC.Visible
                End Sub)
        Dim text = File.ReadAllText(opened)
        Assert.Contains("Fan coil unit CRR 3-MV", text)
        Assert.Contains("Total cooling capacity (W)" & vbTab & "2797", text)
        Assert.NotEqual(opened, Word.Application.LastFile)
        Assert.Equal(text, File.ReadAllText(Word.Application.LastFile))
        Assert.False(progressShown)
    End Sub

End Class
