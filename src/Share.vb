Option Explicit On
Option Strict On

''' <summary>
''' One share of a computer.
''' </summary>
''' <remarks></remarks>
Public Class Share
    Private m_strServer As String
    Private m_strNetName As String
    Private m_enmShareType As ShareType

    Public Sub New(ByVal strServer As String, ByVal strNetName As String, ByVal enmShareType As ShareType)
        m_strServer = strServer
        m_strNetName = strNetName
        m_enmShareType = enmShareType
    End Sub

    ''' <summary>
    ''' The type of the share.
    ''' </summary>
    Public ReadOnly Property ShareType() As ShareType
        Get
            Return m_enmShareType
        End Get
    End Property

    ''' <summary>
    ''' The network name of the share, \\SERVER\NAME.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return "\\" & m_strServer & "\" & m_strNetName
    End Function
End Class
