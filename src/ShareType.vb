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
    ''' Disk (also known as "shared folders"). 0.
    ''' </summary>
    Disk = 0
    ''' <summary>
    ''' Printers. 1.
    ''' </summary>
    Printer = 1
    ''' <summary>
    ''' Device. 2.
    ''' </summary>
    Device = 2
    ''' <summary>
    ''' Inter-process communication (IPC). 3.
    ''' </summary>
    IPC = 3
    ''' <summary>
    ''' Administrative shares. -2147483648.
    ''' </summary>
    Special = &H80000000
End Enum
#End Region
