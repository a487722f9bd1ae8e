Option Explicit On

Public Module MyUtil

    ' Give a location of a window that matches *either* the class name or the caption
    ' To ignore caption, pass "" to the Title parameter; to ignore class name, pass ""
    ' to the Class parameter.  It is an error to pass NULL or "" to both.
    Private Declare Function FindWindow Lib "User32" Alias "FindWindowA" _
      (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    ' Give a location of a window that matches a given class name.
    Private Declare Function FindWindowByClassName Lib "User32" Alias "FindWindowA" _
      (ByVal lpClassName As String, ByVal lpWindowName As Integer) As Integer

    ' Give a location of a window that matches a given title (or part of a title)
    Private Declare Function FindWindowByTitle Lib "User32" Alias "FindWindowA" _
      (ByVal lpClassName As Integer, ByVal lpWindowName As String) As Integer

    Public Declare Function GetPrivateProfileInt Lib "kernel32" Alias "GetPrivateProfileIntA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpValue As String, ByVal lpFileName As String) As Integer

    'Utility function for compatibility with Access
    Public Function WriteProfileString(ByVal iniFile As String, ByVal section As String, ByVal entry As String, ByVal value As String) As Boolean
        ' Any nonzero result from the API becomes True.
        WriteProfileString = WritePrivateProfileString(section, entry, value, iniFile)
    End Function

    'Utility function for compatibility with Access
    Public Function ProfileString(ByVal iniFile As String, ByVal section As String, ByVal entry As String) As String
        Dim sRetVal As String = ""
        ' If any of the three arguments is empty, "" is returned without reading the file.
        If Len(iniFile) > 0 And Len(section) > 0 AndAlso Len(entry) > 0 Then
            Dim sBuffer As String, lResult As Integer
            sBuffer = StrDup(1024, vbNullChar)
            lResult = GetPrivateProfileString(section, entry, "", sBuffer, Len(sBuffer), iniFile)
            ' The return value is the count of characters copied, without the terminating null;
            ' values longer than the 1024-character buffer are cut short.
            sRetVal = Left(sBuffer, lResult)

            'Access seems to ignore anything after a semicolon, so strip it out
            Dim iSemicolon As Integer
            iSemicolon = InStr(sRetVal, ";")
            If iSemicolon > 0 Then
                ' "abc ; note" becomes "abc".
                sRetVal = RTrim(Left(sRetVal, iSemicolon - 1))
            End If
        End If
        Return sRetVal
    End Function

    ''' <summary>
    ''' Nothing until InitNeighTags runs; every Neigh* function needs it set first.
    ''' </summary>
    Private NeighIni As Sfrep.Lib.Deprecated.ManagedIniReader
    Public Const SW_HIDE = 0
    Public Const SW_SHOWNORMAL = 1
    Public Const SW_NORMAL = 1
    Public Const SW_SHOWMINIMIZED = 2
    Public Const SW_SHOWMAXIMIZED = 3
    Public Const SW_MAXIMIZE = 3
    Public Const SW_SHOWNOACTIVATE = 4
    Public Const SW_SHOW = 5
    Public Const SW_MINIMIZE = 6
    Public Const SW_SHOWMINNOACTIVE = 7
    Public Const SW_SHOWNA = 8
    Public Const SW_RESTORE = 9
    Public Const SW_SHOWDEFAULT = 10
    Public Const SW_FORCEMINIMIZE = 11
    Public Const SW_MAX = 11
    Public Const SE_ERR_NOASSOC = 31
    Public Const MAX_PATH As Integer = 260

    Private Declare Function GetShortPathName Lib "kernel32" Alias "GetShortPathNameA" (ByVal lpszLongPath As String, ByVal lpszShortPath As String, ByVal cchBuffer As Integer) As Integer
    Private Declare Function GetLastError Lib "kernel32" () As Integer
    Private Declare Function GetFileVersionInfoSize Lib "Version" Alias "GetFileVersionInfoSizeA" (ByVal fileName As String, ByVal Handle As Integer) As Integer
    Private Declare Function GetFileVersionInfo Lib "Version" Alias "GetFileVersionInfoA" (ByVal fileName As String, ByVal Handle As Integer, ByVal Length As Integer, ByVal VersionInfo As String) As Integer
    Private Declare Function VerQueryValue Lib "Version" Alias "VerQueryValueA" (ByVal VersionInfo As String, ByVal ValueName As String, ByRef ValueText As Integer, ByRef ValueLength As Integer) As Integer
    Private Declare Sub CopyString Lib "kernel32" Alias "RtlMoveMemory" (ByVal Destination As String, ByVal Source As Integer, ByVal Length As Integer)
    Private Declare Sub CopyFromString Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByVal Source As String, ByVal Length As Integer)
    Private Declare Sub CopyToInteger Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Integer, ByRef Source As Byte, ByVal Length As Integer)
    Private Declare Function ShellExecute Lib "shell32" Alias "ShellExecuteA" (ByVal hwnd As Integer, ByVal Op As String, ByVal Operand As String, ByVal Params As String, ByVal Folder As String, ByVal nShowCmd As Integer) As Integer
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal uSize As Integer) As Integer

    Public Sub InitNeighTags()
        ' GetPath drops the trailing backslash, so one is added before the file name.
        NeighIni = New Sfrep.Lib.Deprecated.ManagedIniReader(MyUtil.GetPath(Application.ExecutablePath) + "\NeighTags.ini")
    End Sub

    Public Function TranslateNeighFormName(ByVal CurForm As String) As String
        Dim SearchForm As String
        Dim NewFormName As String = ""
        ' CurForm must not be empty, because Asc raises an error on "". Prefixes are matched
        ' case-insensitively, so "anvl2" gives "LAR".
        Select Case Asc(CurForm)
            Case 65, 97
                SearchForm = UCase(Left(CurForm, 4))
                If SearchForm = "ALAR" Or SearchForm = "ANVL" Then NewFormName = "LAR"
            Case 69, 101
                SearchForm = UCase(Left(CurForm, 3))
                If SearchForm = "ECU" Then NewFormName = "ICU"
            Case 78, 110
                SearchForm = UCase(Left(CurForm, 3))
                Select Case SearchForm
                    Case "NVL" : NewFormName = "LAR"
                    Case "NUR" : NewFormName = "UA5"
                    Case "NEO" : NewFormName = "EOI"
                    Case "NCU" : NewFormName = "ICU"
                    Case "NRI" : NewFormName = "SRI"
                End Select
        End Select
        ' An unmatched name comes back unchanged, in its original case.
        Return IIf(NewFormName <> "", NewFormName, CurForm)
    End Function

    Public Function GetNeighSectionNames() As String
        'This function returns the result of the find operation in a return string "" Failure.

        'Declare Variables
        Dim SectionList As List(Of String)
        Dim CurSection As String, SectionList2 As String

        'Initialize Variables
        SectionList2 = ""
        SectionList = NeighIni.GetSections()

        '=================
        'Begin the Search
        '=================
        For Each CurSection In SectionList
            ' Each name is followed by a null, so "A" and "B" give "A" & vbNullChar & "B" &
            ' vbNullChar. No sections give "".
            SectionList2 = SectionList2 + CurSection + vbNullChar
        Next CurSection

        'Return Results of the Search
        Return SectionList2
    End Function

    Public Function GetNeighSection(ByVal Section As String, ByRef Keys() As String, ByRef Values() As String) As Boolean
        'This function finds the records for a specific section name.
        Dim tempKeys As List(Of String) = NeighIni.GetKeys(Section)
        ' A section with no keys gives empty arrays; the function always returns True.
        ReDim Keys(0 To tempKeys.Count() - 1)
        ReDim Values(0 To tempKeys.Count() - 1)
        Dim keyNo As Integer = 0
        For Each curKey As String In tempKeys
            Keys(keyNo) = curKey
            Values(keyNo) = NeighIni.GetValue(Section, curKey)
            keyNo = keyNo + 1
        Next
        Return True
    End Function

    'Replacement for ProfileString, except no default is necessary.  Just a empty string is returned if key not found.
    Public Function NeighProfileString(ByVal Section As String, ByVal Key As String) As String
        Return NeighIni.GetValue(Section, Key)
    End Function

    'Replacement for Profile Keys. Note this list is delimited by vbNullChar, not commas as in previous version
    Public Function NeighProfileKeys(ByVal Section As String) As String
        Dim tempKeys As List(Of String) = NeighIni.GetKeys(Section), result As String = ""
        For Each curKey As String In tempKeys
            result &= curKey & vbNullChar
        Next
        Return result
    End Function

    Public Function GetWindowHandle(ByVal ClassName As String, ByVal Title As String) As Integer
        If ClassName <> "" Then
            If Title <> "" Then
                GetWindowHandle = FindWindow(ClassName, Title)
            Else
                ' Passing 0 sends a null pointer, so FindWindow ignores the title and matches on
                ' class only.
                GetWindowHandle = FindWindowByClassName(ClassName, 0)
            End If
        Else
            If Title <> "" Then
                GetWindowHandle = FindWindowByTitle(0, Title)
            Else
                ' With both empty no search is made; 0 is also what FindWindow returns when
                ' nothing matches.
                GetWindowHandle = 0
            End If
        End If
    End Function

    Public Function ShortPathName(ByVal longPath As String) As String
        Dim result As Long
        Dim shortPath As String = StrDup(MAX_PATH, vbNullChar)
        result = GetShortPathName(longPath, shortPath, Len(shortPath))

        If result <> 0 Then
            ' On success the result is the length of the short path without its null.
            ShortPathName = Left(shortPath, result)
        Else
            ShortPathName = ""
            ' Failure returns "" and is logged, not raised.
            errLog.LogEvent("Error getting short pathname of '" & longPath & "'.  GetLastError returned " & GetLastError(), Logger.LogMsgType.LogError)
        End If
    End Function

    Public Function ReadString(ByRef InStream As System.IO.FileStream, ByVal count As Integer) As String
        If count <= 0 Then Return ""

        Dim inData(count - 1) As Byte
        Dim result As Integer
        ' The stream advances by every byte read, even past a null, so fixed-width fields stay
        ' aligned. Fewer bytes than count give a shorter string; zero bytes throw.
        result = InStream.Read(inData, 0, count)
        If result = 0 Then Throw New System.IO.IOException("Unable to read from stream in myUtil.ReadString")
        Dim inChars(result - 1) As Char
        Dim i As Integer
        For i = 0 To UBound(inChars)
            ' Each byte becomes the character with the same code (0 to 255); no encoding is
            ' applied.
            inChars(i) = ChrW(inData(i))
        Next i
        Dim value As String = New String(inChars)
        Dim pos As Integer = InStr(value, vbNullChar)
        If pos > 0 Then
            ReadString = Left(value, pos - 1)
        Else
            ReadString = value
        End If
    End Function

    Public Function ReadString(ByRef inData As Byte(), ByRef position As Integer, ByVal count As Integer) As String
        Dim inChars() As Char
        Dim i As Integer
        ' The field is clipped to the bytes left, and position moves past the whole clipped field
        ' even when a null ends the text early. With 10 bytes, position 8 and count 4, two bytes
        ' are read and position ends at 10.
        If count <= inData.Length - position Then
            ReDim inChars(count - 1)
        Else
            ReDim inChars(inData.Length - position - 1)
        End If
        For i = 0 To UBound(inChars)
            inChars(i) = ChrW(inData(position))
            position = position + 1
        Next i
        Dim theString As String
        theString = New String(inChars)
        Dim pos As Integer
        pos = InStr(theString, vbNullChar)
        If pos > 0 Then
            ReadString = Left(theString, pos - 1)
        Else
            ReadString = theString
        End If
    End Function

    Public Sub WriteString(ByRef OutStream As System.IO.FileStream, ByVal value As String, ByVal count As Integer)
        Dim inChars() As Char = value.ToCharArray()
        ' Only count bytes are written; a shorter value is padded with zeros and a longer one is
        ' cut off.
        Dim outData(count) As Byte
        Dim i As Integer
        For i = 0 To count - 1
            If i <= UBound(inChars) Then
                ' A character above 255 does not fit in a byte and raises an OverflowException.
                outData(i) = AscW(inChars(i))
            Else
                outData(i) = 0
            End If
        Next i
        OutStream.Write(outData, 0, count)
    End Sub

    Public Function ReadInt16(ByRef InStream As System.IO.FileStream) As Short
        Dim inData(2) As Byte
        Dim result As Integer

        ReadInt16 = -1
        result = InStream.Read(inData, 0, 2)
        ' Little-endian: bytes 34h, 12h give 1234h (4660). A short read returns -1, the same as a
        ' stored -1.
        If result = 2 Then ReadInt16 = (CShort(inData(1)) << 8) Or inData(0)
    End Function

    Public Sub WriteInt16(ByRef OutStream As System.IO.FileStream, ByVal value As Short)
        Dim outData(1) As Byte
        outData(0) = value And &HFF
        ' Low byte first to match ReadInt16; 4660 is written as 34h then 12h.
        outData(1) = (value >> 8) And &HFF
        OutStream.Write(outData, 0, 2)
    End Sub

    Public Function ExtractString(ByRef ByteArray() As Byte, ByVal offset As Integer, ByVal length As Integer) As String
        Dim curChar As Integer
        Dim OutChars() As Char
        If length >= 0 And (offset >= 0 And offset < ByteArray.Length) Then
            ' The length is clipped at the array end: with 10 bytes, offset 8 and length 5, two
            ' characters come back. Unlike ReadString, nulls are kept.
            If offset + length > ByteArray.Length Then length = ByteArray.Length - offset
            ReDim OutChars(length - 1)
            For curChar = 0 To UBound(OutChars)
                OutChars(curChar) = ChrW(ByteArray(offset + curChar))
            Next
            ExtractString = New String(OutChars)
        Else
            ExtractString = ""
        End If

    End Function

    Function GetPath(ByVal File As String) As String
        Dim iSlash, i As Integer
        GetPath = ""
        If File <> "" Then
            ' The result has no trailing "\" or "/": "C:\a\b.txt" gives "C:\a", "C:file" gives
            ' "C:", and "file" gives "".
            iSlash = Math.Max(InStrRev(File, "\"), InStrRev(File, "/"))
            If iSlash > 0 Then
                GetPath = Mid(File, 1, iSlash - 1)
            Else
                i = InStr(File, ":")
                If i > 0 Then
                    GetPath = Mid(File, 1, i)
                End If
            End If
        End If
    End Function

    'Add a directory separator to the end of a directory path.
    '@param Path is the path to add the separator to
    Function AddDirSep(ByVal Path As String) As String
        ' Nothing or "" returns a lone "\".
        AddDirSep = "\"
        If Not Path Is Nothing AndAlso Path <> "" Then
            If Right(Path, 1) = "\" Then
                AddDirSep = Path
            Else
                AddDirSep = Path & "\"
            End If
        End If
    End Function

    'Get version information for a file

    Function GetVersion(ByVal File As String) As Double
        Dim HiVersion As Long, LoVersion As Long, szFileInfo As String
        Dim BufferLen As Long, RetVal As Long

        GetVersion = 0.0#

        'Get File Version Info Size of specified file.
        On Error GoTo ErrorHandler

        If Not System.IO.File.Exists(File) Then
            Exit Function
        End If

        BufferLen = GetFileVersionInfoSize(File, HiVersion)
        If BufferLen > 0 Then

            'Allocate a string buffer of FileInfoSize.
            szFileInfo = Space(BufferLen)
            ' Get File Version Info for sent fileName into buffer.
            RetVal = GetFileVersionInfo(File, HiVersion, BufferLen, szFileInfo)
            If RetVal <> 0 Then

                'Get File Version value from buffer.
                Dim outStr, productName As String
                outStr = Space(64)
                ' Only this one language and code-page block is queried; version strings stored
                ' under another block give no version.
                productName = "\StringFileInfo\" + "040904E4" + "\FileVersion"
                RetVal = VerQueryValue(szFileInfo, productName, LoVersion, BufferLen)

                If RetVal <> 0 Then

                    'Parse FileVersion value and convert to Double.
                    ' Extract Version Description.
                    outStr = Space(BufferLen - 1)
                    ' Get File Version value from buffer.
                    CopyString(outStr, CInt(LoVersion), BufferLen - 1)
                    GetVersion = Val(outStr)
                    Exit Function
                End If

            End If
        End If
' Every path that does not reach the Exit Function above ends here and shows the message,
' including a file with no version resource. A missing file returns 0 with no message.
ErrorHandler:
        MsgBox("Unable to retrieve the version number of the file '" & File & "'.", MsgBoxStyle.Critical, "Neighborhood Database")
    End Function

    Public Function GetWindowsDir() As String
        Dim result As Integer
        Dim windowsDir As String = Space(MAX_PATH)
        result = GetWindowsDirectory(windowsDir, MAX_PATH)
        ' A failed call returns 0, which gives "".
        GetWindowsDir = Left(windowsDir, result)
    End Function

    Public Sub ShowInNotepad(ByVal szFile As String)
        ' Notepad is started only for a file that exists.
        If System.IO.File.Exists(szFile) Then
            Shell(AddDirSep(GetWindowsDir()) & "NotePad.exe " & szFile, AppWinStyle.NormalFocus)
        Else
            MsgBox("Could not open file '" & szFile & "' in Notepad", MsgBoxStyle.Critical, "Neighborhood Database")
        End If
    End Sub

    'This function uses Windows to try to open the passed file, using the file
    'extension to determine with which application it should open it.
    Public Sub DisplayFile(ByVal File As String)
        Dim Cmd, strPath, Params As String
        Dim Result, hWnd As Integer

        'if an invalid file was passed exit the sub
        If File Is Nothing OrElse File = "" Then
            Exit Sub
        End If

        'If there are any errors, display them.
        hWnd = 0
        Cmd = "Open"
        strPath = ""
        Params = ""
        Result = ShellExecute(hWnd, Cmd, File, Params, strPath, SW_SHOWNORMAL)

        ' ShellExecute reports errors as small values.
        If Result < 32 Then
            If Result = SE_ERR_NOASSOC Then
                Cmd = "Could not display """ & File & """." & vbCrLf & "There is no program associated with this type of file."
            Else
                Cmd = "An error occurred while trying to display """ & File & """."
            End If

            'Only show and error if it is an error other than file not found.  (Removed because file might not exist yet but it will be opened later
            'by another report at a higher level.  Added test that file doesn't exist because sometimes a -1 value tests true in ANSI C.  File not found should also return 2.
            If Not (Result = 2) Or System.IO.File.Exists(File) Then
                MsgBox(Cmd, vbOKOnly, "Error Displaying File")
            End If
        End If

    End Sub

    Public Function FirstFourLetters(ByRef theString As String) As Integer
        Dim inBytes(3) As Byte
        Dim letterOrder As Byte
        Dim BigNumber As Integer

        If Not (theString Is Nothing) AndAlso theString.Length >= 4 Then
            ' The string is passed as ANSI, so these are its first four bytes.
            CopyFromString(inBytes(0), theString, 4)

            'swap it to reverse order
            letterOrder = inBytes(0)
            inBytes(0) = inBytes(3)
            inBytes(3) = letterOrder
            letterOrder = inBytes(1)
            inBytes(1) = inBytes(2)
            inBytes(2) = letterOrder

            ' After the swap the first letter is the most significant byte: "ABCD" gives
            ' 41424344h. Null or fewer than four characters returns 0.
            CopyToInteger(BigNumber, inBytes(0), 4)
            FirstFourLetters = BigNumber
        End If

    End Function


End Module
