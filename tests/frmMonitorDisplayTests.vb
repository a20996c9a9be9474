Option Explicit On
Option Strict On

''' <summary>
''' Runs the monitor's jobs through frmMonitorDisplay as Main creates it, under Xvfb,
''' with the stand-ins that stubs/start sets.
''' </summary>
''' <remarks></remarks>
Public Class frmMonitorDisplayTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own uniquely named spool folder, so job files never carry over
    ''' between tests.
    ''' </summary>
    Private m_strSpool As String = Path.Combine(Path.GetTempPath, System.Guid.NewGuid.ToString)
    Private m_frmMonitor As frmMonitorDisplay

    ''' <summary>
    ''' The shared constructor runs before the first instance constructor opens LocalMachine, so the
    ''' path is set before any registry access.
    ''' </summary>
    Shared Sub New()
        'The registry value goes into a folder of the tests' own
        System.Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath, "PrinterSpoolerMonitor.Tests.registry"))
    End Sub

    Public Sub New()
        Directory.CreateDirectory(m_strSpool)
        ' This is the key and value GetSpoolerPath reads for "<Default>". It must be written
        ' before OpenMonitor creates the form.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SYSTEM\CurrentControlSet\Control\Print\Printers").SetValue("DefaultSpoolDirectory", m_strSpool)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not m_frmMonitor Is Nothing Then m_frmMonitor.Dispose()
        ' The form is disposed before the folder is deleted. Recursive delete also removes net.log
        ' and missing job files.
        Directory.Delete(m_strSpool, True)
    End Sub

    ''' <summary>
    ''' Files are written before the form is constructed, so they are already queued when it loads.
    ''' DoEvents lets the form's startup handlers run before the caller asserts.
    ''' </summary>
    Private Sub OpenMonitor(ByVal ParamArray strFiles() As String)
        For Each strFile As String In strFiles
            File.WriteAllText(Path.Combine(m_strSpool, strFile), "job")
        Next
        m_frmMonitor = New frmMonitorDisplay
        m_frmMonitor.Show()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    'The form's private table of jobs and the times it recorded them
    Private Function Jobs() As Hashtable
        ' The field is read by its private name "tbFiles", so renaming it breaks every test. The
        ' returned Hashtable is the form's live table, so Backdate's writes change the form's
        ' state.
        Return CType(GetType(frmMonitorDisplay).GetField("tbFiles", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m_frmMonitor), Hashtable)
    End Function

    'Records every job four minutes earlier, rather than waiting three minutes
    Private Sub Backdate()
        ' Keys are copied first because assigning an entry changes the Hashtable while its own
        ' Keys collection is being enumerated.
        For Each strName As String In New ArrayList(Jobs.Keys)
            Jobs(strName) = Now.AddMinutes(-4)
        Next
    End Sub

    'Raises the timer's Tick as the elapsed interval does
    Private Sub Tick()
        ' This calls the protected OnTick directly, so the Tick handler runs synchronously now,
        ' whatever the timer's Interval or Enabled state.
        GetType(System.Windows.Forms.Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m_frmMonitor.tmrTimeOut, New Object() {System.EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Polls for up to 10 seconds, pumping messages every 50 ms so the form's event handlers run.
    ''' It returns the condition's final value so a timeout fails the assert instead of hanging.
    ''' </summary>
    Private Function WaitFor(ByVal l_fnCondition As Func(Of Boolean)) As Boolean
        Dim dtmEnd As Date = Now.AddSeconds(10)
        While Not l_fnCondition() AndAlso Now < dtmEnd
            System.Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(50)
        End While
        Return l_fnCondition()
    End Function

    <Fact()> _
    Public Sub Start_LoadsQueuedJobsHiddenWithTimerRunning()
        OpenMonitor("00001.SPL")

        ' Hidden means Opacity 0 while shown. 180000 ms is three minutes.
        Assert.Equal(0.0, m_frmMonitor.Opacity)
        Assert.True(Jobs.ContainsKey("00001.SPL"))
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
        Assert.Equal(180000, m_frmMonitor.tmrTimeOut.Interval)
    End Sub

    <Fact()> _
    Public Sub Track_RecordsCreatedJobAndDropsDeletedOne()
        OpenMonitor()
        Assert.False(m_frmMonitor.tmrTimeOut.Enabled)

        File.WriteAllText(Path.Combine(m_strSpool, "00002.SPL"), "job")
        Assert.True(WaitFor(Function() Jobs.ContainsKey("00002.SPL")))
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)

        File.Delete(Path.Combine(m_strSpool, "00002.SPL"))
        Assert.True(WaitFor(Function() Jobs.Count = 0))
        Assert.False(m_frmMonitor.tmrTimeOut.Enabled)

        'A job made, then one ended, while the alert shows: the timer goes on for the one still stuck
        File.WriteAllText(Path.Combine(m_strSpool, "00003.SPL"), "job")
        Assert.True(WaitFor(Function() Jobs.ContainsKey("00003.SPL")))
        ' Backdating then ticking raises the alert for 00003, which stops the timer; the new job
        ' 00004 must start it again.
        Backdate()
        Tick()
        File.WriteAllText(Path.Combine(m_strSpool, "00004.SPL"), "job")
        Assert.True(WaitFor(Function() Jobs.ContainsKey("00004.SPL")))
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
        Tick()
        File.Delete(Path.Combine(m_strSpool, "00004.SPL"))
        ' Deleting 00004 leaves 00003 still stuck, so the timer must stay enabled.
        Assert.True(WaitFor(Function() Jobs.Count = 1))
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
    End Sub

    <Fact()> _
    Public Sub Alert_ShowsSettingsMessageOnTopAfterThreeMinutes()
        OpenMonitor("00001.SPL")
        Backdate()
        Tick()

        Assert.Equal(1.0, m_frmMonitor.Opacity)
        Assert.True(m_frmMonitor.TopMost)
        Assert.Equal(System.Configuration.ConfigurationManager.AppSettings("lblMessage.Text"), m_frmMonitor.lblMessage.Text)
        Assert.False(m_frmMonitor.tmrTimeOut.Enabled)
    End Sub

    <Fact()> _
    Public Sub Snooze_HidesForFiveMinutesThenShowsAgain()
        OpenMonitor("00001.SPL")
        Backdate()
        Tick()

        m_frmMonitor.btnSnooze.PerformClick()
        Assert.Equal(0.0, m_frmMonitor.Opacity)
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
        ' 300000 ms is five minutes, and the next Tick shows the form again.
        Assert.Equal(300000, m_frmMonitor.tmrTimeOut.Interval)

        Tick()
        Assert.Equal(1.0, m_frmMonitor.Opacity)
    End Sub

    <Fact()> _
    Public Sub Reset_RestartsSpoolerReconnectsPrinterSharesAndReloadsQueue()
        ' The log sits in the spool folder so Dispose removes it. NET_LOG names the file the calls
        ' are read back from.
        Dim strLog As String = Path.Combine(m_strSpool, "net.log")
        System.Environment.SetEnvironmentVariable("NET_LOG", strLog)
        OpenMonitor("00001.SPL")
        Backdate()
        Tick()

        m_frmMonitor.btnReset.PerformClick()
        Assert.True(WaitFor(Function() File.Exists(strLog) AndAlso File.ReadAllLines(strLog).Length >= 3))
        ' The extra half second lets a late fourth call appear, so the exact count of 3 catches
        ' it.
        System.Threading.Thread.Sleep(500)
        Dim strCalls() As String = File.ReadAllLines(strLog)
        Assert.Equal(3, strCalls.Length)
        Assert.Equal("Stop Spooler", strCalls(0))
        Assert.Equal("Start Spooler", strCalls(1))
        ' In the pattern, "\\+" matches one or more backslashes before the machine name, then a
        ' backslash and PRINTER.
        Assert.Matches("^Print \\+" & System.Environment.MachineName & "\\PRINTER$", strCalls(2))

        ' A time within the last minute shows the queue was reloaded, not kept at the backdated
        ' time.
        Assert.True(CDate(Jobs("00001.SPL")) > Now.AddMinutes(-1))
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
        Assert.Equal(180000, m_frmMonitor.tmrTimeOut.Interval)
        Assert.Equal(0.0, m_frmMonitor.Opacity)
    End Sub

    <Fact()> _
    Public Sub Tick_WithEmptyQueueHidesAndKeepsTimerGoing()
        OpenMonitor()
        ' The form is forced visible first so the test can see Tick hide it.
        m_frmMonitor.Opacity = 1
        Tick()

        Assert.Equal(0.0, m_frmMonitor.Opacity)
        Assert.True(m_frmMonitor.tmrTimeOut.Enabled)
        Assert.Equal(180000, m_frmMonitor.tmrTimeOut.Interval)
    End Sub

    <Fact()> _
    Public Sub Start_LoadsNoFileThatIsNotSpl()
        OpenMonitor("00001.SHD")

        Assert.Equal(0, Jobs.Count)
        Assert.False(m_frmMonitor.tmrTimeOut.Enabled)
    End Sub

    <Fact()> _
    Public Sub LocalShares_IsNothingWhenShareTableIsMissing()
        ' The variable is process-wide, so its value is saved here and restored in Finally for
        ' later tests.
        Dim strShares As String = System.Environment.GetEnvironmentVariable("NETAPI32_SHARES")
        System.Environment.SetEnvironmentVariable("NETAPI32_SHARES", Path.Combine(m_strSpool, "missing.txt"))
        Try
            Assert.Null(ShareCollection.LocalShares)
        Finally
            System.Environment.SetEnvironmentVariable("NETAPI32_SHARES", strShares)
        End Try
    End Sub
End Class
