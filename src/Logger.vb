Option Explicit On

''' <summary>
''' Appends dated lines, each with its type, to one log file.
''' </summary>
Public Class Logger

    Public Enum LogMsgType
        LogError
        LogInformation
    End Enum

    Private szFile As String

    Public Sub New(ByVal FileName As String)
        szFile = FileName
    End Sub

    Public Sub LogEvent(ByVal Msg As String, ByVal MsgType As LogMsgType)
        System.IO.File.AppendAllText(szFile, Now & " " & MsgType.ToString() & ": " & Msg & vbCrLf)
    End Sub

End Class
