Option Strict On
Option Explicit On 

#Region " Enumerations "
''' <summary>
''' Specifies the type of share to retrieve.
''' </summary>
''' <remarks></remarks>
<Flags()> _
Public Enum ShareType
    ''' <summary>
    ''' Disk (also known as "shared folders").
    ''' </summary>
    Disk = 0
    ''' <summary>
    ''' Printers.
    ''' </summary>
    Printer = 1
    ''' <summary>
    ''' Device.
    ''' </summary>
    Device = 2
    ''' <summary>
    ''' Inter-process communication (IPC).
    ''' </summary>
    IPC = 3
    ''' <summary>
    ''' Administrative shares.
    ''' </summary>
    Special = &H80000000
End Enum
#End Region
