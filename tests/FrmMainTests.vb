<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives the real frmMain through its tray menu and answers its dialogs as a user would.
''' </summary>
Public Class FrmMainTests

    ''' <summary>
    ''' Runs the program's own startup rather than a bare form, so the greeting is raised exactly as
    ''' at launch; Application.Run blocks until the main form closes, and the timer ticks inside
    ''' that message loop.
    ''' </summary>
    <Fact>
    Public Sub Start_AsksGreeting_AnsweredNo_IsSavedAtExit()
        Settings.FirstRun = "yes"
        ' Saved first so the stored settings say "yes"; after exit, Reload re-reads the store,
        ' which proves the program saved "no" itself rather than only changing the in-memory
        ' value.
        Settings.Save()
        Dim asked As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        ' Every 100 ms the timer answers any modal dialog with No and records its caption; once no
        ' dialog is open and the main form is visible, it stops and exits through the tray menu.
        AddHandler t.Tick, Sub()
                               Dim d = Dialog()
                               Dim main = Application.OpenForms.OfType(Of frmMain).FirstOrDefault()
                               If d IsNot Nothing Then
                                   asked = d.Text
                                   Click(d, "No")
                               ElseIf main IsNot Nothing AndAlso main.Visible Then
                                   t.Stop()
                                   main.cMnuExit.PerformClick()
                               End If
                           End Sub
        t.Start()
        Global.sysMonLite.My.MyProject.Application.Run(New String() {})
        Assert.Equal("  Should be Loaded...", asked)
        Settings.Reload()
        Assert.Equal("no", Settings.FirstRun)
    End Sub

    <Fact>
    Public Sub Greeting_AnsweredYes_KeepsFirstRun()
        Settings.FirstRun = "yes"
        ' The answer is armed before Show because the greeting is modal: the timer keeps ticking
        ' inside the dialog's own message loop, and Show returns only after it is answered.
        Answer(Sub(d) Click(d, "Yes"))
        Dim f As New frmMain
        f.Show()
        Assert.Equal("yes", Settings.FirstRun)
        f.Close()
    End Sub

    <Fact>
    Public Sub Start_ShowsLoadFigure_Stop_ClearsIt()
        Dim f = Loaded()
        Dim busyUntil = Date.Now.AddSeconds(2)
        ' Spins one thread-pool thread for two seconds so that the first sample sees real load.
        Threading.Tasks.Task.Run(Sub()
                                     Do Until Date.Now > busyUntil
                                     Loop
                                 End Sub)
        f.cMnuStart.PerformClick()
        WaitFor(Function() f.usageMonTray.Icon IsNot Nothing)
        ' One core of this machine is kept busy, so the load is at least about its share.
        Assert.InRange(CInt(Field(f, "usage")), 50 \ Environment.ProcessorCount, 100)
        ' Blue is the default figure colour, as the font-defaults test below checks.
        Assert.True(Inked(f, Color.Blue))
        f.cMnuStop.PerformClick()
        WaitFor(Function() Not f.bgUsage.IsBusy AndAlso f.usageMonTray.Icon Is Nothing)
        f.Close()
    End Sub

    <Fact>
    Public Sub Start_SampleBeyondIntegerRange_ShowsLoadFigure()
        Dim f = Loaded()
        f.cMnuStart.PerformClick()
        ' A non-zero sKernel means the first sample has been stored and can now be shifted.
        WaitFor(Function() CLng(Field(f, "sKernel")) <> 0)
        ' The first sample is moved back by one idle minute on four cores, in 100-nanosecond
        ' units, as a long interval on a machine with several cores would give.
        For Each name In {"sIdle", "sKernel"}
            ' 4 × 600,000,000 = 2,400,000,000, which is above Integer.MaxValue (2,147,483,647).
            ' Idle and kernel move back by the same amount, so the extra time counts as idle, and
            ' the figure should be near 0 rather than wrapped or thrown.
            PrivateField(name).SetValue(f, CLng(Field(f, name)) - 4 * 600000000L)
        Next
        WaitFor(Function() f.usageMonTray.Icon IsNot Nothing)
        Assert.InRange(CInt(Field(f, "usage")), 0, 5)
        f.cMnuExit.PerformClick()
    End Sub

    <Fact>
    Public Sub DoubleClick_StartsWhenIdle_StopsWhenRunning()
        Dim f = Loaded()
        ' A right double-click does nothing, a left one on either icon toggles the monitor, and
        ' stopping is awaited because the worker ends asynchronously.
        DoubleClick(f.sysMonTray, MouseButtons.Right)
        Assert.False(f.bgUsage.IsBusy)
        DoubleClick(f.usageMonTray, MouseButtons.Left)
        Assert.True(f.bgUsage.IsBusy)
        DoubleClick(f.sysMonTray, MouseButtons.Left)
        WaitFor(Function() Not f.bgUsage.IsBusy AndAlso f.usageMonTray.Icon Is Nothing)
        f.Close()
    End Sub

    <Fact>
    Public Sub DisplaySpeed_TakesNumber_LeavesOtherInput()
        Dim f = Loaded()
        ' Each call returns the interval the dialog offered before typing: 500 at first, then 750
        ' after "750" is accepted; "fast" and empty text are ignored, so 750 stays.
        Assert.Equal("500", Speed(f, "750"))
        Assert.Equal("750", Speed(f, "fast"))
        Assert.Equal("750", Speed(f, ""))
        Assert.Equal("750", Speed(f, "750"))
        f.Close()
    End Sub

    <Fact>
    Public Sub ShowTips_Toggles_AndTipsShowOnStopAndExit()
        Dim f = Loaded()
        Dim tips = 0
        ' Counts every balloon shown by the main tray icon.
        AddHandler f.sysMonTray.BalloonTipShown, Sub() tips += 1
        f.cmMnuShowTips.PerformClick()
        Assert.True(f.cmMnuShowTips.Checked)
        ' With tips on, one start/stop cycle shows one balloon; with tips off, the count stays the
        ' same; with tips on again, exit adds one more.
        StartAndStop(f)
        Assert.Equal(1, tips)
        f.cmMnuShowTips.PerformClick()
        Assert.False(f.cmMnuShowTips.Checked)
        StartAndStop(f)
        Assert.Equal(1, tips)
        f.cmMnuShowTips.PerformClick()
        f.cMnuExit.PerformClick()
        Assert.Equal(2, tips)
    End Sub

    <Fact>
    Public Sub FontOptions_OkDrawsNextFigureWithChoice_CancelKeeps()
        Dim f = Loaded()
        ' OK applies serif 14 red, so the next drawn figure must be red; Cancel afterwards must
        ' leave that choice untouched.
        ChooseFont(f, "DejaVu Serif", "14", "Red", "OK")
        f.cMnuStart.PerformClick()
        WaitFor(Function() f.usageMonTray.Icon IsNot Nothing)
        Assert.True(Inked(f, Color.Red))
        Assert.Equal("DejaVu Serif 14 Red", Chosen(f))
        ChooseFont(f, "DejaVu Sans", "8", "Lime", "Cancel")
        Assert.Equal("DejaVu Serif 14 Red", Chosen(f))
        f.cMnuExit.PerformClick()
    End Sub

    <Fact>
    Public Sub FontDefaults_YesRestores_NoKeeps()
        Dim f = Loaded()
        Dim defaults = Chosen(f)
        ChooseFont(f, "DejaVu Serif", "14", "Red", "OK")
        ' The confirmation is answered No first, so the chosen font stays; then Yes restores the
        ' font captured before any change.
        Answer(Sub(d) Click(d, "No"))
        f.cmMnuFontDefault.PerformClick()
        Assert.Equal("DejaVu Serif 14 Red", Chosen(f))
        Answer(Sub(d) Click(d, "Yes"))
        f.cmMnuFontDefault.PerformClick()
        Assert.Equal(defaults, Chosen(f))
        Assert.EndsWith(" 9.5 Blue", defaults)
        f.Close()
    End Sub

    <Fact>
    Public Sub Exit_StopsMonitor_TakesIconsAway_ClosesForm()
        Dim f = Loaded()
        f.cMnuStart.PerformClick()
        WaitFor(Function() f.usageMonTray.Icon IsNot Nothing)
        f.cMnuExit.PerformClick()
        ' Checked straight after the click with no wait, so exit must stop the worker, clear both
        ' icons and dispose the form before it returns.
        Assert.True(f.IsDisposed)
        Assert.Null(f.sysMonTray.Icon)
        Assert.Null(f.usageMonTray.Icon)
        Assert.False(f.bgUsage.IsBusy)
    End Sub

    '// Helpers: the form as the program shows it, and a user's answers to its dialogs \\
    Private Shared ReadOnly Property Settings As Global.sysMonLite.My.MySettings
        Get
            ' The same shared settings instance the program reads, so the tests can set values
            ' before a form loads.
            Return Global.sysMonLite.My.MySettings.Default
        End Get
    End Property

    Private Shared Function Loaded() As frmMain
        ' "no" keeps the modal greeting from blocking Show.
        Settings.FirstRun = "no"
        Dim f As New frmMain
        f.Show()
        Return f
    End Function

    Private Shared Function Dialog() As Form
        ' Any modal form counts as the dialog being waited for; the first one found is used.
        Return Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(d) d.Modal)
    End Function

    ''' <summary>Answers the next dialog once it opens.</summary>
    Private Shared Sub Answer(reply As Action(Of Form))
        ' Polls on the UI thread every 100 ms and stops at the first modal form, so it answers one
        ' dialog only. It must be called before the action that opens that dialog.
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               Dim d = Dialog()
                               If d IsNot Nothing Then
                                   t.Stop()
                                   reply(d)
                               End If
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Click(d As Form, button As String)
        ' Matches the caption exactly; First throws if no button has that text.
        d.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
    End Sub

    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim giveUp = Date.Now.AddSeconds(10)
        ' Pumping messages lets timers, worker-completed events and icon updates run while
        ' waiting; after 10 seconds the final assert fails the test.
        Do Until done() OrElse Date.Now > giveUp
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Assert.True(done())
    End Sub

    Private Shared Function PrivateField(name As String) As Reflection.FieldInfo
        Return GetType(frmMain).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    End Function

    Private Shared Function Field(f As frmMain, name As String) As Object
        Return PrivateField(name).GetValue(f)
    End Function

    Private Shared Function Chosen(f As frmMain) As String
        ' Gives, for example, "DejaVu Serif 14 Red": font name, point size and the brush colour's
        ' name.
        Dim font As Font = Field(f, "fontToUse")
        Return font.Name & " " & font.Size & " " & CType(Field(f, "brushToUse"), SolidBrush).Color.Name
    End Function

    ''' <summary>Whether the most opaque pixel of the usage icon's figure has this colour.</summary>
    Private Shared Function Inked(f As frmMain, colour As Color) As Boolean
        Dim image = f.usageMonTray.Icon.ToBitmap()
        Dim ink = Color.Transparent
        For x = 0 To image.Width - 1
            For y = 0 To image.Height - 1
                Dim pixel = image.GetPixel(x, y)
                ' Strict > keeps the first pixel among equally opaque ones. Colours match when the
                ' summed RGB difference is under 16, so (250,5,5) against Red (255,0,0) gives 15
                ' and passes.
                If pixel.A > ink.A Then ink = pixel
            Next
        Next
        Return Math.Abs(CInt(ink.R) - colour.R) + Math.Abs(CInt(ink.G) - colour.G) + Math.Abs(CInt(ink.B) - colour.B) < 16
    End Function

    Private Shared Sub DoubleClick(icon As NotifyIcon, button As MouseButtons)
        ' OnMouseDoubleClick is protected, so it is invoked through reflection with a click count
        ' of 2, much as a real double-click would raise it.
        GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(icon, {New MouseEventArgs(button, 2, 0, 0, 0)})
    End Sub

    Private Shared Sub StartAndStop(f As frmMain)
        f.cMnuStart.PerformClick()
        f.cMnuStop.PerformClick()
        ' Waits only for the worker to finish, not for the icon to be cleared.
        WaitFor(Function() Not f.bgUsage.IsBusy)
    End Sub

    ''' <summary>Opens Display Speed, types the text and returns the interval it offered.</summary>
    Private Shared Function Speed(f As frmMain, typed As String) As String
        Dim offered As String = Nothing
        Answer(Sub(d)
                   Dim box = d.Controls.OfType(Of TextBox).First()
                   offered = box.Text
                   box.Text = typed
                   Click(d, "OK")
               End Sub)
        f.cmMnuInterval.PerformClick()
        Return offered
    End Function

    Private Shared Sub ChooseFont(f As frmMain, name As String, size As String, colour As String, button As String)
        Answer(Sub(d)
                   Dim lists = d.Controls.OfType(Of ListBox).ToArray()
                   ' The list order is assumed: index 2 holds font names and index 0 holds sizes.
                   ' FindStringExact returns -1 for an unknown entry, which clears the selection.
                   lists(2).SelectedIndex = lists(2).FindStringExact(name)
                   lists(0).SelectedIndex = lists(0).FindStringExact(size)
                   Dim colours = d.Controls.OfType(Of GroupBox).First(Function(g) g.Text = "Effects").Controls.OfType(Of ComboBox).First()
                   colours.SelectedIndex = colours.FindStringExact(colour)
                   Click(d, button)
               End Sub)
        f.cmMnuFont.PerformClick()
    End Sub
End Class
