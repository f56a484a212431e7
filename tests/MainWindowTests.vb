''' <summary>
''' Checks the main window as a user would see it. Both tests hand their checks to a Forms timer
''' because the call under test blocks: the application's Run keeps going until the program ends,
''' and the About click waits until its modal dialog closes. The first test starts the program
''' through its application framework, inspects the window from the tick, and then clicks Close
''' Application so that Run returns. The second test polls from the tick until the About dialog is
''' open, records whether it is modal and owned by the main window, and presses its button.
''' </summary>
Public Class MainWindowTests
    ''' <summary>
    ''' Starts the program through its application framework, checks the main window, then closes it
    ''' from the application menu: Run returns only once the program has ended.
    ''' </summary>
    <Fact>
    Public Sub StartShowsMainWindowAndCloseApplicationEndsProgram()
        Dim main As frmMain = Nothing
        ' Assertion failures in the tick are caught and stored so that Close Application is still
        ' clicked and Run returns; the failure is rethrown once the program has ended.
        Dim failure As Exception = Nothing
        Dim tick As New Timer With {.Interval = 100}
        AddHandler tick.Tick, Sub()
                                  ' Stopped first so the checks and the close run only once while
                                  ' the loop keeps pumping.
                                  tick.Stop()
                                  main = Application.OpenForms.OfType(Of frmMain)().Single()
                                  Try
                                      Assert.Equal("General", Find(Of TabPage)(main).Text)
                                      Dim view As GroupBox = Find(Of GroupBox)(main, "View Deleted Objects")
                                      ' A button counts whether it sits directly in the group box
                                      ' or one container deeper, because SelectMany flattens one
                                      ' level and keeps the order of the Controls collections.
                                      Assert.Equal({"Computer Objects", "User Objects", "Group Objects", "Organizational Unit", "Print Queue", "Full Volume Encryption Objects"},
                                                   view.Controls.Cast(Of Control)().SelectMany(Function(c) If(TypeOf c Is Button, {c}, c.Controls.Cast(Of Control)())).Select(Function(b) b.Text))
                                      Assert.NotNull(Find(Of Button)(Find(Of GroupBox)(main, "With Selected..."), "Restore Selected Item"))
                                      Assert.Equal({"About", "Online", "Close Application"}, main.ApplicationMenu1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                                      Assert.Equal(0, Find(Of DataGridView)(main).Rows.Count)
                                      Assert.False(Find(Of ProgressBar)(main).Visible)
                                  Catch ex As Exception
                                      failure = ex
                                  End Try
                                  MenuItem(main, "Close Application").PerformClick()
                              End Sub
        tick.Start()
        ' The tick fires only once this message loop runs, and Run returns only after Close
        ' Application ends the program.
        Call New Global.NorreDex.My.MyApplication().Run(New String() {})
        If failure IsNot Nothing Then Throw failure
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub AboutOpensModalDialogOverMainWindowAndItsButtonClosesIt()
        Using main As New frmMain
            main.Show()
            Dim about As frmAbout = Nothing
            Dim modalOverMain As Boolean
            Dim tick As New Timer With {.Interval = 50}
            AddHandler tick.Tick, Sub()
                                      about = Application.OpenForms.OfType(Of frmAbout)().FirstOrDefault()
                                      If about Is Nothing Then Return
                                      tick.Stop()
                                      ' This is read inside the tick because the dialog is still
                                      ' showing then, and the click below does not return until
                                      ' the dialog closes.
                                      modalOverMain = about.Modal AndAlso about.Owner Is main
                                      Find(Of Button)(about).PerformClick()
                                  End Sub
            tick.Start()
            MenuItem(main, "About").PerformClick()
            ' The About click returns only after the tick has closed the dialog, so the timer is
            ' stopped here in case it is still polling.
            tick.Stop()
            Assert.True(modalOverMain)
            Assert.False(about.Visible)
        End Using
    End Sub
End Class
