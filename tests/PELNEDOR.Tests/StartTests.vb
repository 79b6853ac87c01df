Imports Xunit

''' <summary>
''' Each test hands Screens a callback per form type that operates the form it receives, starts the
''' dialog through Screens.Run, and checks the recorded results only after Run returns.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheFiveOptionsFromTheDataFile()
        ' Filled inside the callback and read after Run, so the assertion relies on the callback
        ' having run before ShowDialog returned.
        Dim texts As New List(Of String)
        Screens.OnShown(Of START)(Sub(f)
                                     For Each c In {f.Option00, f.Option01, f.Option02, f.Option03, f.Option04}
                                         texts.Add(c.Text)
                                     Next
                                     ' No option is checked by the test before this press, yet
                                     ' PressedKey is expected to be 4 afterwards.
                                     f.Cmd11.PerformClick()
                                 End Sub)
        Screens.Run(Sub() Forms.START.ShowDialog())
        Assert.Equal({"New project", "Open a saved project", "Revise the current project", "Configuration", "Language"}, texts)
        Assert.Equal(4, Parm.PressedKey)
    End Sub

    <Fact>
    Public Sub ConfigurationIsSavedAndAnEmptyNameRefused()
        Screens.OnShown(Of UserData)(Sub(f)
                                        f.TextBox0.Text = ""
                                        f.Cmd11.PerformClick()          'refused: the dialog stays
                                        f.TextBox0.Text = "Anna"
                                        f.TextBox12.Text = "/tmp/progetti"
                                        ' A value in TextBox14 that does not match must leave
                                        ' User_Internal False, as the last assertion checks.
                                        f.TextBox14.Text = "wrong"
                                        f.Cmd11.PerformClick()
                                    End Sub)
        Screens.Run(Sub() Forms.UserData.ShowDialog())
        ' Only the last message is checked, because the refused first press is what should have
        ' produced it.
        Assert.StartsWith("Dare un valore per: ", Screens.Messages.Last())
        ' Reload rereads the stored settings, so the following checks prove the values were saved
        ' rather than only set in memory.
        Global.PELNEDOR.My.MySettings.Default.Reload()
        Assert.Equal("Anna", Global.PELNEDOR.My.MySettings.Default.Nome)
        Assert.Equal("/tmp/progetti", Global.PELNEDOR.My.MySettings.Default.PercorsoArchiviazioneProgetti)
        Assert.False(User_Internal)
    End Sub

    <Fact>
    Public Sub CloseBoxAfterConfigurationAsksExit()
        Dim asked As New List(Of String)
        Screens.OnShown(Of START)(Sub(f)
                                     ' Registered before Option03 is pressed so that the UserData
                                     ' dialog opened from START is handled inside this same
                                     ' callback.
                                     Screens.OnShown(Of UserData)(Sub(u)
                                                                     u.TextBox0.Text = "Anna"
                                                                     u.TextBox12.Text = "/tmp/progetti"
                                                                     u.Cmd11.PerformClick()
                                                                 End Sub)
                                     f.Option03.Checked = True
                                     f.Cmd11.PerformClick()
                                     ' Cleared so that asked receives only the messages raised by
                                     ' the close box.
                                     Screens.Messages.Clear()
                                     ' Queued before Close so the exit question gets No, and the
                                     ' form is then still used to leave by Option00.
                                     Screens.Answer(DialogResult.No)
                                     f.Close()                          'the close box
                                     asked.AddRange(Screens.Messages)
                                     f.Option00.Checked = True
                                     f.Cmd11.PerformClick()
                                 End Sub)
        Screens.Run(Sub() Forms.START.ShowDialog())
        Assert.Equal({"EXIT?"}, asked)
    End Sub

    <Fact>
    Public Sub LanguageChangeReloadsTheTextsAndIsKept()
        Dim italian As String = Nothing
        Screens.OnShown(Of START)(Sub(f)
                                     ' A handler is registered before each Option04 press, since
                                     ' each press opens its own What_Lang dialog.
                                     Screens.OnShown(Of What_Lang)(Sub(w)
                                                                      w.Lst.SelectedIndex = 0  'Italian
                                                                      w.Cmd11.PerformClick()
                                                                  End Sub)
                                     f.Option04.Checked = True
                                     f.Cmd11.PerformClick()
                                     ' Read while Italian is active; the later switch back to
                                     ' English must not change this captured value.
                                     italian = f.Option00.Text
                                     Screens.OnShown(Of What_Lang)(Sub(w)
                                                                      w.Lst.SelectedIndex = 1  'English again
                                                                      w.Cmd11.PerformClick()
                                                                  End Sub)
                                     f.Option04.Checked = True
                                     f.Cmd11.PerformClick()
                                     f.Cmd11.PerformClick()
                                 End Sub)
        Screens.Run(Sub() Forms.START.ShowDialog())
        Assert.Equal("Nuovo progetto", italian)
        ' TextField holds the list index of the last language chosen, here 1 from the second
        ' selection.
        Assert.Equal(1, Global.PELNEDOR.My.MySettings.Default.TextField)
    End Sub

End Class
