' The windows share one message loop, so no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    ' Runs the program's start and calls onShown on the About window it opens; Main returns once
    ' the window is hidden. The window is hidden here too, so a failing test cannot hang.
    Private Shared Function RunStart(onShown As Action(Of Form2)) As Form2
        Dim shown As Form2 = Nothing
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   shown = CType(Application.OpenForms("Form2"), Form2)
                                   Try
                                       onShown(shown)
                                   Catch
                                   End Try
                                   shown.Hide()
                               End Sub
        timer.Start()
        Program.Main()
        Return shown
    End Function

    <Fact>
    Public Sub StartOpensAboutWithContactAgreementAndIcon()
        Dim about = RunStart(Sub(form) form.Refresh())
        Assert.Equal({"Contact", "User Agreement"}, about.infopage1.TabPages.Cast(Of TabPage).Select(Function(page) page.Text))
        Assert.StartsWith("Example Tech Shop" & vbCrLf & "Tel: (555) 010-0000", about.Label1.Text)
        Assert.Contains("By using the software you accept this agreement.", about.TextBox1.Text)
        Assert.Equal(16, about.Icon.Width)
    End Sub

    <Fact>
    Public Sub EscapeInAgreementTextBoxHidesAboutAndEndsStart()
        Dim hiddenByEscape As Boolean
        Dim about = RunStart(Sub(form)
                                 form.infopage1.SelectedTab = form.TabPage2
                                 form.TextBox1.Focus()
                                 ' The character message that typing Escape sends to the focused box.
                                 Dim escape = Message.Create(form.TextBox1.Handle, &H102, New IntPtr(27), IntPtr.Zero)
                                 GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.TextBox1, {escape})
                                 hiddenByEscape = Not form.Visible
                             End Sub)
        Assert.True(hiddenByEscape)
        Assert.False(about.IsDisposed)
    End Sub
End Class
