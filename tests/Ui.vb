' The window tests share one display and one message loop, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests do to a window as a user would: find its controls, click, and answer message boxes.
''' </summary>
Friend Module Ui
    Function Find(Of T As Control)(parent As Control, Optional text As String = Nothing) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (text Is Nothing OrElse c.Text.Trim() = text) Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Function MenuItem(main As frmMain, text As String) As ToolStripItem
        Return main.ApplicationMenu1.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text)
    End Function

    ''' <summary>Pumps the message loop until done holds.</summary>
    Sub WaitFor(done As Func(Of Boolean))
        Dim timeout As Date = Now.AddSeconds(60)
        While Not done() AndAlso Now < timeout
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(done(), "timed out")
    End Sub

    ''' <summary>Runs click and closes each message box it opens; gives their captions and texts.</summary>
    Function ClickClosingBoxes(click As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim tick As New Timer With {.Interval = 50}
        AddHandler tick.Tick, Sub()
                                  Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                                  If box Is Nothing Then Return
                                  ' Mono's message box draws its text itself and keeps it in this field.
                                  texts.Add(box.Text & ": " & CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                                  box.Close()
                              End Sub
        tick.Start()
        click()
        tick.Stop()
        Return texts
    End Function
End Module
