Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub StartShowsTheFiveOptionsFromTheDataFile()
        Dim texts As New List(Of String)
        Screens.OnShown(Of START)(Sub(f)
                                     For Each c In {f.Option00, f.Option01, f.Option02, f.Option03, f.Option04}
                                         texts.Add(c.Text)
                                     Next
                                     f.Cmd11.PerformClick()
                                 End Sub)
        Screens.Run(Sub() Global.PELNEDOR.My.MyProject.Forms.START.ShowDialog())
        Assert.Equal({"New project", "Open a saved project", "Revise the current project", "Configuration", "Language"}, texts)
        Assert.Equal(4, Parm.PressedKey)
    End Sub

End Class
