' Builds a tray monitor that samples system-wide processor times with GetSystemTimes on a
' BackgroundWorker and turns the busy share into a whole percentage. It draws that number into a
' 16x16 bitmap, which becomes the usage tray icon. The worker loop in getCPUUsage shares fields
' with the UI thread: stopMonitor ends the loop, usageUpdateSpeed sets the gap between the two
' samples, and usage carries the figure that ReportProgress passes on to ProgressChanged and
' createTextIcon. The font, brush, bitmap and Graphics are created once and reused for every
' redraw, so the handlers that replace the font or brush dispose the old one first. Monitoring
' starts and stops from the menu or with a left double-click on either tray icon.
Imports System.Runtime.InteropServices

Public Class frmMain

    ''' <summary>
    ''' Fills three 64-bit counters with idle, kernel and user time in 100-nanosecond units, counted
    ''' across all processors. Kernel time already includes idle time, and the usage formula depends
    ''' on that.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True, EntryPoint:="GetSystemTimes")> _
    Public Shared Function GetSystemTimes(ByRef idleTime As Long, ByRef kernelTime As Long, ByRef userTime As Long) As Boolean
    End Function
    ''' <summary>
    ''' Releases the icon handle that Bitmap.GetHicon creates for each redraw.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="DestroyIcon", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Integer
    End Function

    '// Declarations \\=======================================================================
    Dim stopMonitor As Boolean = False
    ''' <summary>
    ''' Pixel units keep the text size tied to the 16x16 bitmap rather than to the screen's point
    ''' scaling.
    ''' </summary>
    Dim fontToUse As New Font("arialnarrow", 9.5!, FontStyle.Regular, GraphicsUnit.Pixel)
    Dim brushToUse As Brush = New SolidBrush(Color.Blue)
    Dim usage As Integer
    ''' <summary>
    ''' Milliseconds between the two samples of one reading. cmMnuInterval changes it, and the
    ''' worker reads it again on each pass.
    ''' </summary>
    Dim usageUpdateSpeed As Integer = 500
    ''' <summary>
    ''' One bitmap and its Graphics serve every redraw; createTextIcon clears and repaints them each
    ''' time.
    ''' </summary>
    Dim bitmap As New Bitmap(16, 16)
    Dim graphics As Graphics = Graphics.FromImage(bitmap)
    Dim hIcon As IntPtr
    ''' <summary>
    ''' The e fields hold the end sample of a pass, the s fields the start sample and the c fields
    ''' their difference.
    ''' </summary>
    Dim eIdle As Long
    Dim eKernel As Long
    Dim eUser As Long
    Dim sIdle As Long
    Dim sKernel As Long
    Dim sUser As Long
    Dim cIdle As Long
    Dim cKernel As Long
    Dim cUser As Long
    ''' <summary>
    ''' Kernel plus user delta, which is all processor time in the interval, idle included.
    ''' </summary>
    Dim systemTime As Long
    Dim totalCpuUsage As Integer
    '// Functions \\=======================================================================
    Public Sub createTextIcon()
        ' Runs on the UI thread from ProgressChanged and renders the current usage field, not the
        ' value passed with the event.
        Try
            '// Kind of a pain but works, we must create a bitmap and
            '// convert it to a icon so we can add it to our system
            '// tray notify icon control. \\
            graphics.Clear(Color.Transparent)
            graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
            ' Text starts at the top-left corner, and anything wider or taller than 16 pixels
            ' falls outside the bitmap.
            graphics.DrawString(usage.ToString, fontToUse, brushToUse, 0, 0)

            'Save our bitmap as a icon
            hIcon = bitmap.GetHicon()
            ' Each redraw makes a fresh icon handle, and DestroyIcon releases it in the same pass
            ' so that handles do not pile up over many updates.
            usageMonTray.Icon = Icon.FromHandle(hIcon)
            DestroyIcon(hIcon)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. Each pass takes two samples usageUpdateSpeed milliseconds apart
    ''' and reports the result.
    ''' </summary>
    Private Sub getCPUUsage()
        Try
            ' The exit test comes at the bottom, so at least one full pass runs even if
            ' stopMonitor is already True.
            Do
                '// Time n1 \\=============================================================================
                GetSystemTimes(sIdle, sKernel, sUser)
                Threading.Thread.Sleep(usageUpdateSpeed)
                '// Time n2 -- At least 500ms later \\====================================================
                GetSystemTimes(eIdle, eKernel, eUser)

                '// Subtract \\===========================================================================
                cIdle = eIdle - sIdle
                ' The counters only grow, so each difference is the time spent in that state
                ' during the interval. With a kernel delta of 3,000,000, a user delta of 1,000,000
                ' and an idle delta of 2,500,000, systemTime is 4,000,000 and the busy part of
                ' 1,500,000 gives 37.5, which CInt rounds to 38 (on an exact half it rounds to the
                ' even number).
                cKernel = eKernel - sKernel
                cUser = eUser - sUser

                '// Sum \\================================================================================
                systemTime = cKernel + cUser

                '// Calculate Cpu Usage on percentage basis \\===========================================
                ' No processor time passed between two samples says nothing new, so the last
                ' figure stays.
                If systemTime <> 0 Then totalCpuUsage = CInt(((systemTime - cIdle) * 100) / systemTime)
                ' This field is shared with the UI thread, where createTextIcon reads it.
                usage = totalCpuUsage

                '// Debuging \\==========================================================================
                My.Application.DoEvents()

                '// Report Progress \\===================================================================
                bgUsage.ReportProgress(usage)
            Loop Until stopMonitor = True
        Catch ex As Exception
            ' An exception leaves the loop, so the worker run ends after the message.
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '// Main Form Event Handlers \\============================================================
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The order matters: the flag is set first, then the worker is waited out, and only then
        ' are the components it reports to disposed.
        Try

            '// Should stop the monitoring first \\
            stopMonitor = True

            '// Release Resources \\
            If (cmMnuShowTips.Checked = True) Then
                sysMonTray.ShowBalloonTip(2500, "Unloading Resources...", "Trying to clean up after myself :)", ToolTipIcon.Info)
            End If
            If (bgUsage.IsBusy) Then
                ' The loop never reads CancellationPending; stopMonitor is what ends it.
                bgUsage.CancelAsync()
                ' The worker sees stopMonitor only after its current interval, so it is waited for
                ' before the components are disposed and the program ends.
                Do While bgUsage.IsBusy
                    System.Threading.Thread.Sleep(100)
                    ' Pumping messages lets the worker's queued progress and completion callbacks
                    ' run on this thread while it waits.
                    Application.DoEvents()
                Loop
            End If
            bgUsage.Dispose()
            ' Both icons are cleared before Dispose so the tray entries are removed.
            sysMonTray.Icon = Nothing
            sysMonTray.Dispose()
            usageMonTray.Icon = Nothing
            usageMonTray.Dispose()

            '// Null Our Vars \\
            totalCpuUsage = Nothing
            ' Assigning Nothing to a Long sets it to zero.
            systemTime = Nothing
            cIdle = Nothing
            cKernel = Nothing
            cUser = Nothing
            sIdle = Nothing
            sKernel = Nothing
            sUser = Nothing
            eIdle = Nothing
            eKernel = Nothing
            eUser = Nothing

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form stays hidden; all interaction goes through the tray icons and their menu.
            Me.Hide()
            Me.Visible = False
            ' The setting is a string compared without regard to case, so only some spelling of
            ' "yes" shows the greeting.
            If (My.Settings.FirstRun.ToLower = "yes") Then
                DialogResult = MessageBox.Show("Hi, you should see my icon in your system tray at the lower right corner of your screen. :)" & vbCrLf & vbCrLf & "Right click with your mouse on the system tray icon to get started. You can double_click the " & vbCrLf & "icon to start the monitor, and once its started, you can double_click again to stop the monitor." & vbCrLf & "The applications icon looks like a heart shaped cpu processor. :)" & vbCrLf & vbCrLf & vbCrLf & "Do you want me to show this message anymore when the application loads?", "  Should be Loaded...", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                ' Only the No answer turns the greeting off for later starts.
                If (DialogResult = Windows.Forms.DialogResult.No) Then
                    My.Settings.FirstRun = "no"
                Else
                    My.Settings.FirstRun = "yes"
                End If
            End If
            If (cmMnuShowTips.Checked = True) Then
                sysMonTray.ShowBalloonTip(1000, "Down Here!", "I am located in your system tray. :)", ToolTipIcon.Info)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '// Context Menu Handlers \\===============================================================
    Private Sub cMnuStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuStart.Click
        Try
            ' Clearing the flag first means a new run is not ended at once by an earlier stop. A
            ' Start while the worker is running is ignored.
            stopMonitor = False
            If Not (bgUsage.IsBusy) Then
                bgUsage.RunWorkerAsync()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub cMnuStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuStop.Click
        Try
            ' The worker checks this flag only after each full pass, so the stop takes effect up
            ' to one interval later.
            stopMonitor = True
            If Not (bgUsage.IsBusy) Then
                bgUsage.CancelAsync()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub cMnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cMnuExit.Click
        ' Close raises FormClosing, which waits for the worker before disposing the components.
        stopMonitor = True
        Me.Close()
    End Sub
    '// Background Worker Handlers \\==========================================================
    Private Sub bgUsage_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgUsage.DoWork
        Try
            ' Even when this branch is taken, getCPUUsage still runs one pass, because its loop
            ' tests the flag at the end.
            If stopMonitor = True OrElse bgUsage.CancellationPending Then
                bgUsage.CancelAsync()
                stopMonitor = True
            End If
            getCPUUsage()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub bgUsage_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles bgUsage.ProgressChanged
        Try
            ' ProgressChanged runs on the thread that started the worker, so the tray icon is
            ' changed from the UI thread.
            createTextIcon()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub bgUsage_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgUsage.RunWorkerCompleted
        ' Removes the number from the tray once monitoring has ended.
        usageMonTray.Icon = Nothing
        If (cmMnuShowTips.Checked = True) Then
            sysMonTray.ShowBalloonTip(1000, "Monitor Stopped", "The monitor has successfuly stopped.", ToolTipIcon.Info)
        End If
    End Sub

    Private Sub cmMnuFont_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMnuFont.Click
        Try
            Dim fd As New FontDialog
            fd.Font = fontToUse
            fd.AllowVerticalFonts = True
            fd.ShowEffects = True
            fd.ShowColor = True
            If (fd.ShowDialog = Windows.Forms.DialogResult.OK) Then
                Dim oldFont As Font = fontToUse
                ' The size number from the dialog is reused in pixel units, so choosing 12 gives
                ' 12-pixel text in the 16-pixel icon.
                fontToUse = New Font(fd.Font.Name, fd.Font.Size, fd.Font.Style, System.Drawing.GraphicsUnit.Pixel)
                ' The old font and brush are disposed only after the replacement exists. Redraws
                ' happen on this same UI thread, so no redraw can be using them at this moment.
                oldFont.Dispose()
                brushToUse.Dispose()
                brushToUse = New SolidBrush(fd.Color)
            End If
            fd.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub cmMnuFontDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMnuFontDefault.Click
        Try
            If (MessageBox.Show("This will set the font type, size, color, ect.. to the default values.", "  You Sure?", MessageBoxButtons.YesNo, MessageBoxIcon.None) = Windows.Forms.DialogResult.Yes) Then
                fontToUse.Dispose()
                brushToUse.Dispose()
                ' These values match the field initializers, so this handler restores the startup
                ' look.
                fontToUse = New Font("arialnarrow", 9.5!, FontStyle.Regular, GraphicsUnit.Pixel)
                brushToUse = New SolidBrush(Color.Blue)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub cmMnuInterval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmMnuInterval.Click
        Try
            ' InputBox returns an empty string on Cancel, which the check below rejects, so the
            ' interval stays unchanged.
            Dim newSpeed As String = InputBox("Put in the value for how often you want your systems cpu usage to appear." & vbCrLf & vbCrLf & "The value is in Milli-Seconds and should probably be 500(ms) or longer. Up to you on how fast though.", "  Interval", usageUpdateSpeed.ToString, -1, -1)
            ' CInt rounds decimal input, so 250.6 becomes 251. The value goes straight to
            ' Thread.Sleep, where -1 means wait forever, any other negative number throws and 0 does
            ' not wait at all, so only a positive number is taken.
            If (Not String.IsNullOrEmpty(newSpeed) = True And IsNumeric(newSpeed) = True) AndAlso CInt(newSpeed) > 0 Then usageUpdateSpeed = CInt(newSpeed)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '// System Tray Handlers \\================================================================
    Private Sub sysMonTray_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles sysMonTray.MouseDoubleClick
        Try
            ' A left double-click toggles the monitor: it stops a running worker and otherwise
            ' starts a new one with a cleared flag.
            If (e.Button = MouseButtons.Left) Then
                If (bgUsage.IsBusy) Then
                    stopMonitor = True
                    bgUsage.CancelAsync()
                Else
                    stopMonitor = False
                    bgUsage.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub usageMonTray_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles usageMonTray.MouseDoubleClick
        Try
            ' Same toggle as on the other tray icon, so either icon starts or stops the monitor.
            If (e.Button = MouseButtons.Left) Then
                If (bgUsage.IsBusy) Then
                    stopMonitor = True
                    bgUsage.CancelAsync()
                Else
                    stopMonitor = False
                    bgUsage.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Somethings not right?", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
