' Stand-in for the maker's Sfrep.Lib.Deprecated.ManagedIniReader, which is not served: it reads an
' ini file of [section] lines and key=value lines. Names are found without case.
Namespace Deprecated
    Public Class ManagedIniReader
        Private Sections As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal FileName As String)
            Dim section As Dictionary(Of String, String) = Nothing
            For Each line As String In IO.File.ReadAllLines(FileName)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    Dim name As String = line.Substring(1, line.Length - 2).Trim()
                    If Not Sections.TryGetValue(name, section) Then
                        section = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        Sections.Add(name, section)
                    End If
                ElseIf section IsNot Nothing AndAlso line.Contains("=") AndAlso Not line.StartsWith(";") Then
                    ' The first of two equal keys is the one read, as Windows reads it.
                    Dim key As String = line.Substring(0, line.IndexOf("=")).Trim()
                    If Not section.ContainsKey(key) Then section.Add(key, line.Substring(line.IndexOf("=") + 1).Trim())
                End If
            Next
        End Sub

        Public Function GetSections() As List(Of String)
            Return New List(Of String)(Sections.Keys)
        End Function

        ''' <summary>The keys in the order of the file; none for a missing section.</summary>
        Public Function GetKeys(ByVal Section As String) As List(Of String)
            Dim keys As Dictionary(Of String, String) = Nothing
            If Section Is Nothing OrElse Not Sections.TryGetValue(Section, keys) Then Return New List(Of String)
            Return New List(Of String)(keys.Keys)
        End Function

        ''' <summary>"" for a missing section or key.</summary>
        Public Function GetValue(ByVal Section As String, ByVal Key As String) As String
            Dim keys As Dictionary(Of String, String) = Nothing
            Dim value As String = ""
            If Section IsNot Nothing AndAlso Sections.TryGetValue(Section, keys) AndAlso Key IsNot Nothing Then keys.TryGetValue(Key, value)
            Return If(value, "")
        End Function
    End Class
End Namespace
