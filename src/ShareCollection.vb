Option Explicit On
Option Strict On

''' <summary>
''' A read-only collection of the shares of a computer.
''' </summary>
''' <remarks></remarks>
Public Class ShareCollection
    Inherits System.Collections.ReadOnlyCollectionBase

    Private Declare Unicode Function NetShareEnum Lib "netapi32" (ByVal strServerName As String, ByVal intLevel As Integer, ByRef ptrBuffer As IntPtr, ByVal intPrefMaxLen As Integer, ByRef intEntriesRead As Integer, ByRef intTotalEntries As Integer, ByRef intResumeHandle As Integer) As Integer
    Private Declare Function NetApiBufferFree Lib "netapi32" (ByVal ptrBuffer As IntPtr) As Integer

    Private Const MAX_PREFERRED_LENGTH As Integer = -1
    Private Const NERR_Success As Integer = 0

    ''' <summary>
    ''' Sequential layout keeps the native field order: name pointer, type, remark pointer. The size
    ''' from Marshal.SizeOf is then the stride between records, for example 24 bytes in a 64-bit
    ''' process (two 8-byte pointers, plus a 4-byte int padded to 8).
    ''' </summary>
    <System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Private Structure SHARE_INFO_1
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> Public strNetName As String
        Public intType As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> Public strRemark As String
    End Structure

    ''' <summary>
    ''' The shares of this computer, or Nothing when they can't be enumerated.
    ''' </summary>
    Public Shared ReadOnly Property LocalShares() As ShareCollection
        Get
            Dim strServerName As String = System.Environment.MachineName
            Dim l_ptrBuffer As IntPtr
            Dim intEntriesRead, intTotalEntries, intResumeHandle As Integer

            ' Any non-zero status returns Nothing rather than an empty collection, so callers must
            ' check for Nothing.
            If NetShareEnum(strServerName, 1, l_ptrBuffer, MAX_PREFERRED_LENGTH, intEntriesRead, intTotalEntries, intResumeHandle) <> NERR_Success Then
                Return Nothing
            End If

            Dim l_objShares As New ShareCollection
            Dim l_udtInfo As SHARE_INFO_1
            Dim intSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(GetType(SHARE_INFO_1))
            Try
                For intIndex As Integer = 0 To intEntriesRead - 1
                    ' The address is computed in Int64 so it holds 64-bit pointers. With a 24-byte
                    ' stride, entry 2 is read at buffer + 48. PtrToStructure copies the strings
                    ' into managed strings, so the Share objects stay valid after the buffer is
                    ' freed.
                    l_udtInfo = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(New IntPtr(l_ptrBuffer.ToInt64 + intIndex * intSize), GetType(SHARE_INFO_1)), SHARE_INFO_1)
                    ' The raw type is cast to ShareType unchecked, and ToString later gives
                    ' \\MACHINE\name because the server is this machine's name.
                    l_objShares.InnerList.Add(New Share(strServerName, l_udtInfo.strNetName, CType(l_udtInfo.intType, ShareType)))
                Next
            Finally
                ' Finally frees the buffer even if marshaling throws. No pointer into it may be
                ' used after this.
                NetApiBufferFree(l_ptrBuffer)
            End Try

            Return l_objShares
        End Get
    End Property
End Class
