' Stand-in for the maker's link to the appraisal program (Sfrep.Lib.Tra), which is not served and
' talks DDE to a Windows program. Here the open report is a text file of [topic] sections with
' item=value lines, named by the environment variable CLASSTRA (the appraisal program's window
' class); its items are written through the Windows API stand-in's profile functions.
Namespace Tra
    ''' <summary>The link's settings; the program reads none of them.</summary>
    Public Class TraConfig
    End Class

    Public Class TraUtility
        ''' <summary>The process that closes with the appraisal program: while the report file
        ''' is there, the current one; else Nothing.</summary>
        Public Shared Function InitCloseWithTra() As Process
            If Not IO.File.Exists(Environment.GetEnvironmentVariable("CLASSTRA")) Then Return Nothing
            Return Process.GetCurrentProcess()
        End Function
    End Class

    Namespace TraOleNet
        Public Class TraOleWrapper
            Implements IDisposable

            Private Declare Function WritePrivateProfileString Lib "winapi" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpValue As String, ByVal lpFileName As String) As Integer

            ''' <summary>The section of the report file that Request and Poke work on.</summary>
            Public Topic As String = ""
            Private ReportFile As String = Environment.GetEnvironmentVariable("CLASSTRA")

            ''' <summary>The item's text; "" when the report has none.</summary>
            Public Function Request(ByVal Item As String) As String
                Return New Deprecated.ManagedIniReader(ReportFile).GetValue(Topic, Item)
            End Function

            Public Sub Poke(ByVal Item As String, ByVal Value As String)
                WritePrivateProfileString(Topic, Item, Value, ReportFile)
            End Sub

            ''' <summary>Records the command in the report's [Executed] section, one key a command
            ''' in the order they came.</summary>
            Public Sub Execute(ByVal Command As String)
                Dim count As Integer = New Deprecated.ManagedIniReader(ReportFile).GetKeys("Executed").Count
                WritePrivateProfileString("Executed", CStr(count + 1), Command, ReportFile)
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                ReportFile = Nothing
            End Sub
        End Class
    End Namespace
End Namespace
