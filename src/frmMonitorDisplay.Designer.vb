Partial Class frmMonitorDisplay
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents fswPrinterSpooler As System.IO.FileSystemWatcher
    Friend WithEvents btnSnooze As System.Windows.Forms.Button
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents tmrTimeOut As System.Windows.Forms.Timer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim configurationAppSettings As New System.Configuration.AppSettingsReader
        Me.fswPrinterSpooler = New System.IO.FileSystemWatcher
        Me.btnSnooze = New System.Windows.Forms.Button
        Me.btnReset = New System.Windows.Forms.Button
        Me.lblMessage = New System.Windows.Forms.Label
        Me.tmrTimeOut = New System.Windows.Forms.Timer(Me.components)
        CType(Me.fswPrinterSpooler, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fswPrinterSpooler
        '
        Me.fswPrinterSpooler.EnableRaisingEvents = True
        Me.fswPrinterSpooler.Filter = "*.SPL"
        Me.fswPrinterSpooler.SynchronizingObject = Me
        '
        'btnSnooze
        '
        Me.btnSnooze.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSnooze.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSnooze.Location = New System.Drawing.Point(8, 77)
        Me.btnSnooze.Name = "btnSnooze"
        Me.btnSnooze.Size = New System.Drawing.Size(88, 32)
        Me.btnSnooze.TabIndex = 0
        Me.btnSnooze.Text = "Snooze"
        '
        'btnReset
        '
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnReset.Location = New System.Drawing.Point(200, 77)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(88, 32)
        Me.btnReset.TabIndex = 1
        Me.btnReset.Text = "Reset Spooler"
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(16, 24)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(264, 40)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = CStr(configurationAppSettings.GetValue("lblMessage.Text", GetType(System.String)))
        '
        'tmrTimeOut
        '
        '
        'frmMonitorDisplay
        '
        Me.AcceptButton = Me.btnReset
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnSnooze
        Me.ClientSize = New System.Drawing.Size(296, 120)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.btnSnooze)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMonitorDisplay"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Printer Spooler Monitor."
        Me.TopMost = True
        CType(Me.fswPrinterSpooler, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
