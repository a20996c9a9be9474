Option Explicit On
Option Strict On

''' <summary>
''' Helpers that reach the Windows API and the registry for the monitor.
''' </summary>
''' <remarks></remarks>
Public Module modWindowsAPI

    Private Declare Function SetProcessWorkingSetSize Lib "kernel32" (ByVal hProcess As IntPtr, ByVal intMinimumSize As IntPtr, ByVal intMaximumSize As IntPtr) As Boolean
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal blnRevert As Boolean) As IntPtr
    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal intPosition As Integer, ByVal intFlags As Integer) As Boolean

    Private Const SC_CLOSE As Integer = &HF060
    Private Const MF_BYCOMMAND As Integer = &H0
    Private Const PRINTERS_KEY As String = "SYSTEM\CurrentControlSet\Control\Print\Printers"

    ''' <summary>
    ''' Trims the working set of this process.
    ''' </summary>
    Public Sub SetProcessWorkingSetSize()
        SetProcessWorkingSetSize(System.Diagnostics.Process.GetCurrentProcess.Handle, New IntPtr(-1), New IntPtr(-1))
    End Sub

    ''' <summary>
    ''' Takes the Close command off the system menu of a window.
    ''' </summary>
    ''' <param name="hWnd">Handle of the window.</param>
    Public Sub DisableCloseButton(ByVal hWnd As IntPtr)
        RemoveMenu(GetSystemMenu(hWnd, False), SC_CLOSE, MF_BYCOMMAND)
    End Sub

    ''' <summary>
    ''' Gets the spool folder of a printer.
    ''' </summary>
    ''' <param name="strPrinterName">Name of the printer, or "&lt;Default&gt;" for the machine's default.</param>
    ''' <returns>The path of the spool folder.</returns>
    Public Function GetSpoolerPath(ByVal strPrinterName As String) As String
        If strPrinterName = "<Default>" Then
            Return CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PRINTERS_KEY).GetValue("DefaultSpoolDirectory"))
        End If

        Return CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey(PRINTERS_KEY & "\" & strPrinterName).GetValue("SpoolDirectory"))
    End Function
End Module
