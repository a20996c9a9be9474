Option Explicit On
Option Strict On

Public Class frmMonitorDisplay

    Public Sub New()
        MyBase.New()

        System.Windows.Forms.Application.EnableVisualStyles()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        'Stop the Spooler Service
        Shell("Net Stop Spooler", AppWinStyle.Hide, True)

        'Restart the Spooler Service
        Shell("Net Start Spooler", AppWinStyle.Hide, True)

        'Get all the shares and loop through all of them
        Dim l_objLocalShares As ShareCollection
        Dim objLocalShare As Share

        l_objLocalShares = ShareCollection.LocalShares
        If Not l_objLocalShares Is Nothing Then
            'Connect to all of the Printers that are created locally
            For Each objLocalShare In l_objLocalShares
                If objLocalShare.ShareType = ShareType.Printer Then
                    'Start all of the printer connections
                    Shell("Net Print """ & objLocalShare.ToString & """", AppWinStyle.Hide)
                End If
            Next

            'Clear your hashtable
            tbFiles.Clear()
            'Load all your files again
            AddFileToHashTable(tbFiles, fswPrinterSpooler.Path)

            'Start timer only if there are files in Queue
            If tbFiles.Count > 0 Then
                tmrTimeOut.Interval = intTimeCheck
                Snooze()
                tmrTimeOut.Start()
            End If

            MakeInVisible()
        Else
            MsgBox("Unable to enumerate the local shares.", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub btnSnooze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSnooze.Click
        tmrTimeOut.Interval = intSnoozeTimeCheck
        Snooze()
        tmrTimeOut.Start()
    End Sub

    Private Sub tmrTimeOut_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTimeOut.Tick
        If tbFiles.Count = 0 Then
            tmrTimeOut.Stop()
            MakeInVisible()

            'Start again to check each after sometime
            tmrTimeOut.Interval = intTimeCheck
            Snooze()
            tmrTimeOut.Start()
        Else
            'If Time has elapsed
            If CheckTime() = False Then
                tmrTimeOut.Stop()
                ' Opacity is clamped to 1.0, so this makes the form fully visible.
                Opacity = 100
            End If
        End If
    End Sub


    Private Sub frmMonitorDisplay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetProcessWorkingSetSize()
        DisableCloseButton(Me.Handle)

        'Get the Path of the Directory
        fswPrinterSpooler.Path = GetSpoolerPath("<Default>")

        Call AddFileToHashTable(tbFiles, fswPrinterSpooler.Path)

        'Start timer only if there are files in Queue
        If tbFiles.Count > 0 Then
            tmrTimeOut.Interval = intTimeCheck
            Call Snooze()
            tmrTimeOut.Start()
        Else
            MakeInVisible()
        End If
    End Sub

    Private Sub MakeInVisible()
        Opacity = 0
    End Sub

    Private Sub Snooze()
        'If this file needs to be snoozed
        'start timer
        If tbFiles.Count > 0 Then
            tmrTimeOut.Start()
        End If

        MakeInVisible()
    End Sub

    Private Function CheckTime() As Boolean
        'Return false as soon as a file has waited three minutes,
        'otherwise the time has not elapsed and return true
        Dim l_ide As IDictionaryEnumerator


        l_ide = tbFiles.GetEnumerator
        While l_ide.MoveNext
            ' An entry is overdue once its recorded time plus three minutes is at or before now.
            ' For example, a file recorded at 10:00:00 triggers from 10:03:00. The recorded time
            ' is when this form first saw the file, not when the file was created.
            If CDate(l_ide.Value).AddMinutes(3) <= Now Then
                Return False
            End If
        End While

        Return True
    End Function

    Private Sub AddFileToHashTable(ByRef tbFiles As Hashtable, ByVal strDirectoryPath As String)
        'Get all the filenames and their times inside the spool directory

        Dim l_dirDirectory As New System.IO.DirectoryInfo(strDirectoryPath)
        Dim l_filFile() As System.IO.FileInfo
        Dim l_filSpecificFile As System.IO.FileInfo

        l_filFile = l_dirDirectory.GetFiles
        For Each l_filSpecificFile In l_filFile
            ' This comparison is case-sensitive, so only names ending exactly in ".SPL" are loaded
            ' here.
            If l_filSpecificFile.Extension = ".SPL" Then
                ' Keys are upper-cased so the Deleted handler finds the same entry. Hashtable.Add
                ' throws if the name is already a key.
                tbFiles.Add(l_filSpecificFile.Name.ToUpper, Now)
            End If
        Next
    End Sub

    Private Sub fswPrinterSpooler_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fswPrinterSpooler.Created
        'The file may already be loaded again by a reset
        If Not tbFiles.ContainsKey(e.Name.ToUpper) Then tbFiles.Add(e.Name.ToUpper, Now)
        tmrTimeOut.Interval = intTimeCheck
        Snooze()
    End Sub

    Private Sub fswPrinterSpooler_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fswPrinterSpooler.Deleted
        ' Removing a name that is not a key does nothing.
        tbFiles.Remove(e.Name.ToUpper)

        If tbFiles.Count = 0 Then
            tmrTimeOut.Stop()
        Else
            tmrTimeOut.Start()
        End If

        Opacity = 0
    End Sub

    <System.STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMonitorDisplay())
    End Sub

    Private tbFiles As New Hashtable
    ''' <summary>
    ''' 180000 ms is three minutes, and 300000 ms is five minutes.
    ''' </summary>
    Private intTimeCheck As Integer = 180000
    Private intSnoozeTimeCheck As Integer = 300000
End Class
