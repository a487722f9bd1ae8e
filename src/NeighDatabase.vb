' Stores and browses neighborhood records kept in a Jet .mdb database through ADO, splitting each
' record across the Neighborhoods and Neighborhoods2 tables, which share the NeighborhoodName key.
' The constructor reads the column lists and field lengths for both tables and then opens the
' database file. Open upgrades any file whose Version table reports a number below 4:
' ConvertDatabase copies a blank database over it and migrates the rows. Navigation moves on the
' first recordset are repeated on the second so both stay on the same neighborhood, and the cached
' AtStart and AtEnd flags are refreshed afterwards. Insert, Update, Delete and Search all
' reposition the shared cursor, so CurrentNeighborhood and FillNeighRec then reflect the record
' last touched.
Imports ADODB

Public Class NeighDatabase
    ''' <summary>
    ''' Section names passed to MyUtil.GetNeighSection and MyUtil.NeighProfileKeys. The first two
    ''' supply column names and sizes for the two tables. The third supplies the column layout of
    ''' version 2 files, read during conversion.
    ''' </summary>
    Const ColumnHeadings As String = "ColumnHeadings"
    Const ColumnHeadings2 As String = "ColumnHeadings2"
    Const OldColumnHeadings As String = "OldColumnHeadings"
    ''' <summary>
    ''' File name used both under DataFolder for the working database and under the application
    ''' folder for the blank template that ConvertDatabase copies in.
    ''' </summary>
    Const NeighborhoodsMdb As String = "Neighborhoods.mdb"

    ''' <summary>
    ''' Names of the fixed fields in the Neighborhoods table. szNeigh is also the index that Seek
    ''' uses and the key copied into Neighborhoods2.
    ''' </summary>
    Const szRecId As String = "RecId"
    Const szNeigh As String = "NeighborhoodName"
    Const szDate As String = "LastModified"
    Const szDescription As String = "Description"
    Const szAppraiser As String = "Appraiser"
    Const szCity As String = "City"
    Const NeighNameLen = 50 ' length of IDkey field
    ''' <summary>
    ''' Key, description and appraiser values are cut to these lengths with Left before being stored
    ''' or searched, so a 60-character name is saved and looked up as its first 50 characters.
    ''' </summary>
    Const DescriptionLen = 120
    Const ApprNameLen = 5

    ''' <summary>
    ''' records reads the Neighborhoods table and records2 reads the Neighborhoods2 table over the
    ''' same connection. Both are ordered by the same index, so equal positions mean the same
    ''' neighborhood.
    ''' </summary>
    Private myConn As Connection
    Private records As Recordset
    Private records2 As Recordset
    Private Columns() As String ' To hold the column names for the database
    Private Columns2() As String ' To hold the column names for the second table
    ''' <summary>
    ''' Comma-wrapped list such as ",A,BC," built in the constructor. Looking for "," &amp; name
    ''' &amp; "," matches only whole column names, so in that example "B" is not found. The match
    ''' decides which recordset a field is written to.
    ''' </summary>
    Private Columns2List As String ' To hold the column names for the second table
    ''' <summary>
    ''' Maximum length for each column name, taken from the size lists of both sections. A column
    ''' with no entry, or with a length of 0, is written untruncated.
    ''' </summary>
    Dim FieldLengths As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Path of the open database. Insert and Update reuse it to reopen after a failed save, and
    ''' ConvertDatabase uses it to find the file to replace.
    ''' </summary>
    Dim szFile As String

    ''' <summary>
    ''' Cached position flags, refreshed by SetAtStartAtEnd and the Move methods and exposed through
    ''' AtStart and AtEnd.
    ''' </summary>
    Private bAtStart As Boolean
    Private bAtEnd As Boolean

    ReadOnly Property FileName() As String
        Get
            Return szFile
        End Get
    End Property

    ReadOnly Property AtStart() As Boolean
        Get
            Return bAtStart
        End Get
    End Property
    ReadOnly Property AtEnd() As Boolean
        Get
            Return bAtEnd
        End Get
    End Property

    ReadOnly Property count() As Integer
        Get
            Return records.RecordCount
        End Get
    End Property

    ''' <summary>
    ''' Works out the flags by stepping the first recordset one row back and one row forward,
    ''' returning each time; from a valid row the cursor ends where it started. With 0 or 1 records
    ''' both flags are simply set.
    ''' </summary>
    Public Sub SetAtStartAtEnd()
        If records.RecordCount < 2 Then
            bAtStart = True
            bAtEnd = True
            Exit Sub
        End If
        records.MovePrevious()
        bAtStart = records.BOF
        records.MoveNext()
        ' Reaching EOF on the step back to the current row means the cursor began past the last
        ' row. bAtEnd is then set and the cursor is left on the last record.
        If Not records.EOF Then
            records.MoveNext()
            bAtEnd = records.EOF
            records.MovePrevious()
        Else
            bAtEnd = True
            records.MovePrevious()
        End If
    End Sub

    ' constructor
    Public Sub New()
        ' set up the initial database
        MyUtil.InitNeighTags()
        Dim Ndx As Integer ' Index variable
        Dim SizeStrs() As String = {}
        Dim SizeStrs2() As String = {}

        ' Get list of fields included in both tables
        MyUtil.GetNeighSection(ColumnHeadings, Columns, SizeStrs)
        MyUtil.GetNeighSection(ColumnHeadings2, Columns2, SizeStrs2)

        FieldLengths = New Dictionary(Of String, Integer)

        ' Get Maximum Field Lengths
        For Ndx = 0 To UBound(Columns)
            Try
                FieldLengths.Add(Columns(Ndx), CInt(SizeStrs(Ndx)))
            Catch exc As InvalidCastException
                errLog.LogEvent("Bad field length for field """ & Columns(Ndx) & """ Length = """ & SizeStrs(Ndx) & """.", Logger.LogMsgType.LogInformation)
            End Try
        Next

        For Ndx = 0 To UBound(Columns2)
            Try
                FieldLengths.Add(Columns2(Ndx), CInt(SizeStrs2(Ndx)))
            Catch exc As InvalidCastException
                errLog.LogEvent("Bad field length for field """ & Columns2(Ndx) & """ Length = """ & SizeStrs2(Ndx) & """.", Logger.LogMsgType.LogInformation)
            End Try
        Next

        ' Starting and ending with a comma lets every name be matched as ",name,", including the
        ' first and last.
        Columns2List = ","
        For Ndx = 0 To UBound(Columns2)
            Columns2List &= Columns2(Ndx) & ","
        Next

        ' connect to neighborhood database
        Open(DataFolder & NeighborhoodsMdb)
    End Sub

    ' Open a database to work with
    Public Sub Open(ByVal szFileName As String)
        Dim nVersion As Integer
        ' An empty name, or a connection that is already open, makes Open do nothing, so a second
        ' call keeps the existing recordsets.
        If szFileName Is Nothing Then Exit Sub
        If szFileName = "" Then Exit Sub
        If Not myConn Is Nothing Then
            If myConn.State <> ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        End If
        szFile = szFileName
        myConn = New Connection()
        myConn.CursorLocation = ADODB.CursorLocationEnum.adUseServer
        myConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + szFile + ";"
        ' A connection failure is rethrown with the connection string added to the message and the
        ' original error kept as the inner exception.
        Try
            myConn.Open()
        Catch exc As Exception
            Dim szMsg As String = "An error occurred while trying to open the neighborhood database." & vbCrLf & _
                                  "Connection String = """ & myConn.ConnectionString & """"
            Throw New Exception(szMsg, exc)
        End Try

        ' create record set
        records = New Recordset
        With records
            .ActiveConnection = myConn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .CursorLocation = ADODB.CursorLocationEnum.adUseServer
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            ' Opening the table directly with an index set is what lets Search use Seek on
            ' NeighborhoodName. The same setup is repeated for Neighborhoods2 and during
            ' conversion.
            .Index = szNeigh
            .Open("Neighborhoods", , , , ADODB.CommandTypeEnum.adCmdTableDirect)
        End With

        Dim recVer As New Recordset

        With recVer
            .ActiveConnection = myConn
            .CursorLocation = ADODB.CursorLocationEnum.adUseServer
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockOptimistic
            .Index = "VersionID"
            .Open("Version", , , , ADODB.CommandTypeEnum.adCmdTableDirect)
            ' The first row of the Version table decides whether the file layout must be
            ' converted.
            nVersion = CInt(.Fields("VersionID").Value)
            ' If the following is true then the version number did not get updated to 3
            If nVersion = 2 Then
                If CDate(.Fields("VersionDate").Value) < #8/22/2006# Then
                    If records.Fields.Count <> 238 Then nVersion = 3
                End If
            End If
            .Close()
        End With

        ' Files below version 4 are rebuilt by ConvertDatabase, which opens Neighborhoods2 itself.
        ' Otherwise the second table is opened here.
        If nVersion < 4 Then
            ConvertDatabase(nVersion)
        Else
            records2 = New Recordset
            With records2
                .ActiveConnection = myConn
                .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                .LockType = ADODB.LockTypeEnum.adLockOptimistic
                .Index = szNeigh
                .Open("Neighborhoods2", , , , ADODB.CommandTypeEnum.adCmdTableDirect)
            End With

        End If
    End Sub

    ' shut database down
    Public Function Close() As Boolean
        ' Each close has its own Try, so a failure on one recordset still lets the other one and
        ' the connection close. Failures are logged, not raised.
        Try
            If Not records Is Nothing Then records.Close()
        Catch exc As Runtime.InteropServices.COMException
            errLog.LogEvent("An error ocurred while trying to close the record set.", Logger.LogMsgType.LogInformation)
        End Try
        Try
            If Not records2 Is Nothing Then records2.Close()
        Catch exc As Runtime.InteropServices.COMException
            errLog.LogEvent("An error ocurred while trying to close the record set for the second table.", Logger.LogMsgType.LogInformation)
        End Try
        Try
            If Not myConn Is Nothing Then myConn.Close()
        Catch exc As Runtime.InteropServices.COMException
            errLog.LogEvent("An error ocurred while trying to close the database connection.", Logger.LogMsgType.LogInformation)
        End Try
    End Function

    ' Move to first element in database, if rec is not nothing fill in data for neighborhood
    Public Function MoveFirst(ByRef rec As NeighborhoodRecord) As Boolean
        ' From BOF a single MoveNext reaches the first row, and from EOF the cursor steps back
        ' onto a row before MoveFirst; both recordsets take the same steps. With no records
        ' nothing moves, but the flags are still set.
        If records.RecordCount > 0 Then
            If records.BOF Then
                records.MoveNext()
                records2.MoveNext()
            Else
                If records.EOF Then
                    records.MovePrevious()
                    records2.MovePrevious()
                End If
                records.MoveFirst()
                records2.MoveFirst()
            End If
            ' SkipFields is passed as True, so rec receives only the fixed fields and CITY.
            If Not rec Is Nothing Then FillNeighRec(rec, True)
        End If
        bAtStart = True
        bAtEnd = records.RecordCount < 2
    End Function

    ' Move to last element in database, if rec is not nothing fill in data for neighborhood
    Public Function MoveLast(ByRef rec As NeighborhoodRecord) As Boolean
        ' Mirror of MoveFirst: from EOF one step back already reaches the last row, and from BOF
        ' the cursor steps forward before MoveLast.
        If records.RecordCount > 0 Then
            If records.EOF Then
                records.MovePrevious()
                records2.MovePrevious()
            Else
                If records.BOF Then
                    records.MoveNext()
                    records2.MoveNext()
                End If
                records.MoveLast()
                records2.MoveLast()
            End If
            If Not rec Is Nothing Then FillNeighRec(rec, True)
        End If
        bAtEnd = True
        bAtStart = records.RecordCount < 2
    End Function

    ' Move to next element in database, if rec is not nothing fill in data for neighborhood
    Public Function MoveNext(ByRef rec As NeighborhoodRecord) As Boolean
        ' At EOF nothing moves and the flags are not refreshed. Otherwise both recordsets advance
        ' together before the flags are recomputed.
        If records.EOF Then Exit Function
        records.MoveNext()
        records2.MoveNext()
        SetAtStartAtEnd()
        If Not rec Is Nothing Then FillNeighRec(rec, True)
    End Function

    ' Move to previous element in database, if rec is not nothing fill in data for neighborhood
    Public Function MovePrevious(ByRef rec As NeighborhoodRecord) As Boolean
        ' Same as MoveNext in the other direction, stopping at BOF.
        If records.BOF Then Exit Function
        records.MovePrevious()
        records2.MovePrevious()
        SetAtStartAtEnd()
        If Not rec Is Nothing Then FillNeighRec(rec, True)
    End Function

    ' Insert a record into the database
    Public Function Insert(ByVal rec As NeighborhoodRecord, Optional ByVal bBuild As Boolean = False) As Boolean
        ' search to see if database has it already
        If Search(rec) Then
            ' When the key exists, Search has left both recordsets on it. A build reads the stored
            ' values into recTmp and passes them to rec.MergeFields before Update; otherwise the
            ' user chooses whether to overwrite. Insert calls Update only when Search finds the
            ' key, and Update calls Insert only when it does not.
            If bBuild Then
                ' This is a build, do not ask question just copy fields
                Dim recTmp As New NeighborhoodRecord()
                FillNeighRec(recTmp)
                rec.MergeFields(recTmp)
                Return Update(rec)
            Else
                If MsgBox("A record with this ID already exists in the database." & vbCr & "Do you want to update that record?", MsgBoxStyle.YesNo, AppraisalApp) = MsgBoxResult.Yes Then
                    Return Update(rec)
                Else
                    Return False
                End If
            End If
        End If

        ' Record was not in data base so add new one
        Try
            ' AddNew starts a pending row in each table, both keyed by the same truncated name. An
            ' exception here is swallowed, and the field loop still runs.
            records.AddNew()
            errLog.LogEvent("Inserting " & rec.Id & " into database.", Logger.LogMsgType.LogInformation)
            records.Fields(szNeigh).Value = Microsoft.VisualBasic.Left(rec.Id, NeighNameLen)
            records.Fields(szDate).Value = rec.DateModified
            records.Fields(szDescription).Value = Microsoft.VisualBasic.Left(rec.Description, DescriptionLen)
            records.Fields(szAppraiser).Value = Microsoft.VisualBasic.Left(rec.Appraiser, ApprNameLen)
            records2.AddNew()
            records2.Fields(szNeigh).Value = Microsoft.VisualBasic.Left(rec.Id, NeighNameLen)
        Catch exc As Exception
        End Try

        ' Clear out checkboxes
        ClearCheckBoxes()

        ' Initialize fields with supplied data
        For Each Item As KeyValuePair(Of String, String) In rec.Fields
            ' Each value is cut to its configured length; for example, a 12-character value for a
            ' column limited to 8 keeps its first 8 characters. It goes to Neighborhoods2 when its
            ' name is in Columns2List and to Neighborhoods otherwise. Names found in neither table
            ' are logged as bad tags.
            Dim sKey As String = Item.Key
            Dim sValue As String = Item.Value
            Dim nFieldLen As Integer = 0

            If FieldLengths.ContainsKey(sKey) Then nFieldLen = FieldLengths.Item(sKey)

            If nFieldLen > 0 And nFieldLen < Len(sValue) Then
                sValue = Microsoft.VisualBasic.Left(sValue, nFieldLen)
            End If

            Try
                If InStr(Columns2List, "," & sKey & ",") = 0 Then
                    records.Fields(sKey).Value = sValue
                Else
                    records2.Fields(sKey).Value = sValue
                End If
            Catch exc As Exception
                errLog.LogEvent("Bad tag : " & sKey & "=" & sValue, Logger.LogMsgType.LogInformation)
            End Try
        Next

        Try
            ' Saves both pending rows. On failure the file is closed and reopened so later calls
            ' start from freshly opened recordsets, and False is returned.
            records.Update()
            records2.Update()
            errLog.LogEvent("" & rec.Id & " inserted.", Logger.LogMsgType.LogInformation)
        Catch exc As Exception
            Close()
            Open(szFile)
            Return False
        End Try

        If Not bBuild Then
            ' After a normal insert, Search moves the cursor onto the new record and refreshes the
            ' flags. Builds skip this step.
            Search(rec)
        End If

        Return True
    End Function

    ' Update a record in the database
    Public Function Update(ByVal rec As NeighborhoodRecord) As Boolean
        ' Do Search to verify the record exists
        Dim recTmp As New NeighborhoodRecord()
        ' Only the key is needed for the lookup. If the key is absent, the user may turn the
        ' update into an Insert.
        recTmp.Id = rec.Id
        If Not Search(recTmp) Then
            If MsgBox("No record with this Key exists in the database." & vbCr & "Do you want to add this record to the database?", MsgBoxStyle.YesNo, AppraisalApp) = MsgBoxResult.Yes Then
                Return Insert(rec)
            Else
                Return False
            End If

        End If
        ' Record was in data base so update existing one
        records.Fields(szNeigh).Value = Microsoft.VisualBasic.Left(rec.Id, NeighNameLen)
        ' Search left both recordsets on the found row, so these fields, and the configured fields
        ' below, overwrite it in place with the same truncation rules as Insert.
        records.Fields(szDate).Value = rec.DateModified
        records.Fields(szDescription).Value = Microsoft.VisualBasic.Left(rec.Description, DescriptionLen)
        records.Fields(szAppraiser).Value = Microsoft.VisualBasic.Left(rec.Appraiser, ApprNameLen)

        records2.Fields(szNeigh).Value = Microsoft.VisualBasic.Left(rec.Id, NeighNameLen)
        ' Clear out checkboxes
        ClearCheckBoxes()

        ' Initialize fields with supplied data
        For Each Item As KeyValuePair(Of String, String) In rec.Fields
            Dim sKey As String = Item.Key
            Dim sValue As String = Item.Value
            Dim nFieldLen As Integer = 0

            If FieldLengths.ContainsKey(sKey) Then nFieldLen = FieldLengths.Item(sKey)

            If nFieldLen > 0 And nFieldLen < Len(sValue) Then
                sValue = Microsoft.VisualBasic.Left(sValue, nFieldLen)
            End If

            Try
                If InStr(Columns2List, "," & sKey & ",") = 0 Then
                    records.Fields(sKey).Value = sValue
                Else
                    records2.Fields(sKey).Value = sValue
                End If
            Catch exc As Exception
                errLog.LogEvent("Bad tag : " & sKey & "=" & sValue, Logger.LogMsgType.LogInformation)
            End Try
        Next

        Try
            ' Failure handling matches Insert: close, reopen the same file and return False.
            records.Update()
            records2.Update()
        Catch exc As Exception
            Close()
            Open(szFile)
            Return False
        End Try

        SetAtStartAtEnd()
        Return True
    End Function

    ' delete a record from the database
    Public Function Delete(ByVal rec As NeighborhoodRecord) As Boolean
        ' Do Search to verify the record exists
        If Not Search(rec) Then Exit Function
        ' The row for this key is removed from both tables, and each cursor then moves forward off
        ' the deleted row. Deleting the last record therefore reaches EOF before the flags are
        ' recomputed.
        records.Delete(ADODB.AffectEnum.adAffectCurrent)
        records.MoveNext()
        records2.Delete(ADODB.AffectEnum.adAffectCurrent)
        records2.MoveNext()

        SetAtStartAtEnd()

        Return True
    End Function

    ''' <summary>
    ''' Blanks every option field listed in the section named by frmMain.szMajorForm, so options set
    ''' on an earlier value do not survive an Insert or Update. Only tags containing a colon are
    ''' handled, and the field name keeps the colon: a tag "GAS:PUBLIC" clears the field "GAS:".
    ''' Fields found in neither table are ignored.
    ''' </summary>
    Private Sub ClearCheckBoxes()
        Dim Ndx As Integer
        Dim Tags() As String = Nothing
        MyUtil.GetNeighSection(frmMain.szMajorForm, Nothing, Tags)

        For Ndx = 0 To Tags.GetUpperBound(0)
            If InStr(Tags(Ndx), ":") > 0 Then
                Dim nPos As Integer = InStr(Tags(Ndx), ":")
                Dim sTag As String = Microsoft.VisualBasic.Left(Tags(Ndx), nPos)
                Try
                    If InStr(Columns2List, "," & sTag & ",") = 0 Then
                        records.Fields(sTag).Value = ""
                    Else
                        records2.Fields(sTag).Value = ""
                    End If
                Catch exc As Exception
                    ' nothing to do
                End Try
            End If
        Next Ndx
    End Sub

    ' Find a specific record in the database corresponding to the neighborhood given and make it the current record
    Public Function Search(ByVal rec As NeighborhoodRecord) As Boolean
        ' Before seeking, both cursors are put on the first row using the same BOF/EOF handling as
        ' MoveFirst.
        If records.RecordCount > 0 Then
            If records.BOF Then
                records.MoveNext()
                records2.MoveNext()
            Else
                If records.EOF Then
                    records.MovePrevious()
                    records2.MovePrevious()
                End If
                records.MoveFirst()
                records2.MoveFirst()
            End If
        End If


        ' Find the record to be updated.
        records.Seek(Microsoft.VisualBasic.Left(rec.Id, NeighNameLen), SeekEnum.adSeekAfterEQ)
        ' adSeekAfterEQ stops on the exact key or on the next larger one, so the match is
        ' confirmed afterwards with a case-insensitive name comparison. With keys Alpha and Delta,
        ' seeking Beta stops on Delta and returns False.
        records2.Seek(Microsoft.VisualBasic.Left(rec.Id, NeighNameLen), SeekEnum.adSeekAfterEQ)

        ' Indicate whether the search was successful.
        If records.EOF Then
            Search = False
        Else
            Search = UCase(records.Fields(szNeigh).Value) = UCase(Microsoft.VisualBasic.Left(rec.Id, NeighNameLen))
        End If
        ' A key beyond every stored name leaves the cursor at EOF. Both recordsets then step back
        ' onto the last record, so there is a current row even when nothing matched.
        If records.EOF And records.RecordCount > 0 Then
            records.MovePrevious()
            records2.MovePrevious()
        End If

        SetAtStartAtEnd()
    End Function

    ' fill in all data for this neighborhood based on what is in the database
    ' Skip Fields is used to improve performance, when set to true it is presumed that the
    ' necessary fields have already been loaded prior, so only the City is needed.
    Public Function FillNeighRec(ByRef rec As NeighborhoodRecord, _
                                Optional ByVal SkipFields As Boolean = False) As Boolean

        ' rec is emptied first, so when the cursor is on BOF or EOF, or the table is empty, the
        ' caller gets a cleared record. The function returns True in every case.
        rec.Clear()

        If Not (records.BOF Or records.EOF) And records.RecordCount > 0 Then
            Try
                rec.Id = CStr(records.Fields(szNeigh).Value)
                rec.DateModified = CStr(records.Fields(szDate).Value)
                rec.Description = CStr(records.Fields(szDescription).Value)
                rec.Appraiser = CStr(records.Fields(szAppraiser).Value)
            Catch exc As Exception
                errLog.LogEvent(exc.ToString, Logger.LogMsgType.LogError)
            End Try

            ' Each column is copied in its own Try, so a column missing from the table is logged
            ' and skipped without stopping the rest. Neighborhoods2 values come from records2,
            ' which must be on the same neighborhood.
            If Not SkipFields Then
                For Ndx As Integer = 0 To UBound(Columns)
                    Try
                        Dim sFieldValue As String = records.Fields(Columns(Ndx)).Value.ToString
                        rec.SetField(Columns(Ndx), sFieldValue)
                    Catch exc As Exception
                        errLog.LogEvent("Error transferring column: " & Columns(Ndx), Logger.LogMsgType.LogInformation)
                        errLog.LogEvent(exc.ToString, Logger.LogMsgType.LogInformation)
                    End Try
                Next Ndx
                For Ndx As Integer = 0 To UBound(Columns2)
                    Try
                        Dim sFieldValue As String = records2.Fields(Columns2(Ndx)).Value.ToString
                        rec.SetField(Columns2(Ndx), sFieldValue)
                    Catch exc As Exception
                        errLog.LogEvent("Error transferring column: " & Columns2(Ndx), Logger.LogMsgType.LogInformation)
                        errLog.LogEvent(exc.ToString, Logger.LogMsgType.LogInformation)
                    End Try
                Next Ndx
            Else
                ' With SkipFields set, only the City column is loaded, under the field name CITY.
                rec.SetField("CITY", records.Fields(szCity).Value.ToString)
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces the open file with a blank copy of the template database from the application
    ''' folder and keeps the old file as .Old2; an earlier .Old2 is deleted first. It then copies
    ''' every row of the old Neighborhoods table into the new tables through a second connection.
    ''' </summary>
    Private Sub ConvertDatabase(ByVal nOldVer As Integer)
        Dim szKeyList As String
        Dim szColumn() As String
        Dim Name As String
        Dim Ndx As Integer
        Dim pos As Integer
        Dim NeighTagXlation As Dictionary(Of String, String)

        ' The connection must be closed before the file can be renamed.
        Close()
        If System.IO.File.Exists(FileName & ".Old2") Then _
            System.IO.File.Delete(FileName & ".Old2")
        System.IO.File.Move(FileName, FileName & ".Old2")
        System.IO.File.Copy(MyUtil.AddDirSep(My.Application.Info.DirectoryPath) & NeighborhoodsMdb, FileName)
        Open(FileName)

        Dim mdb2 As New ADODB.Connection
        Dim records3 As New ADODB.Recordset

        mdb2 = New ADODB.Connection
        With mdb2
            .CursorLocation = ADODB.CursorLocationEnum.adUseServer
            .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + szFile + ".Old2;"
            .Open()

            records3 = New Recordset
            With records3
                .ActiveConnection = mdb2
                .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                .LockType = ADODB.LockTypeEnum.adLockOptimistic
                .Index = szNeigh
                .Open("Neighborhoods", , , , ADODB.CommandTypeEnum.adCmdTableDirect)
            End With

            ' The nested Open above opened records2 on the fresh copy already.
            records2.Close()
            records2 = New Recordset
            With records2
                .ActiveConnection = myConn
                .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
                .CursorLocation = ADODB.CursorLocationEnum.adUseServer
                .LockType = ADODB.LockTypeEnum.adLockOptimistic
                .Index = szNeigh
                .Open("Neighborhoods2", , , , ADODB.CommandTypeEnum.adCmdTableDirect)
            End With
        End With

        ' if data in old order, convert to new order
        If records3.RecordCount > 0 Then
            NeighTagXlation = New Dictionary(Of String, String)
            NeighTagXlation.Add("ELECTRICOTHER", "ELECTRICOTHERDESC")
            NeighTagXlation.Add("ELECTRICOTHER:ON", "ELECTRIC:OTHER")
            NeighTagXlation.Add("ELECTRICPUBLIC:ON", "ELECTRIC:PUBLIC")
            NeighTagXlation.Add("GASOTHER", "GASOTHERDESC")
            NeighTagXlation.Add("GASOTHER:ON", "GAS:OTHER")
            NeighTagXlation.Add("GASPUBLIC:ON", "GAS:PUBLIC")
            NeighTagXlation.Add("SANITARYSEWEROTHER", "SANITARYSEWEROTHERDESC")
            NeighTagXlation.Add("SANITARYSEWEROTHER:ON", "SANITARYSEWER:OTHER")
            NeighTagXlation.Add("SANITARYSEWERPUBLIC:ON", "SANITARYSEWER:PUBLIC")
            NeighTagXlation.Add("WATEROTHER", "WATEROTHERDESC")
            NeighTagXlation.Add("WATEROTHER:ON", "WATER:OTHER")
            NeighTagXlation.Add("WATERPUBLIC:ON", "WATER:PUBLIC")

            ' For version 2 the old column names come from the old list. For later versions they
            ' come from the current list, framed by the key, date, description and appraiser
            ' columns. Names are separated and terminated by vbNullChar.
            If nOldVer = 2 Then
                szKeyList = MyUtil.NeighProfileKeys(OldColumnHeadings)
            Else
                szKeyList = MyUtil.NeighProfileKeys(ColumnHeadings)
                szKeyList = szNeigh & vbNullChar _
                         & szDate & vbNullChar _
                         & szKeyList & szDescription & vbNullChar & szAppraiser & vbNullChar
            End If

            ' Dropping the final separator before Split avoids an empty last name: "A" &
            ' vbNullChar & "B" & vbNullChar gives the two names A and B.
            szColumn = Split(Microsoft.VisualBasic.Left(szKeyList, Len(szKeyList) - 1), vbNullChar)

            records3.MoveFirst()
            Status.Text = "Updating Database Format"
            Status.Show()
            Status.InitializeBar(records3.RecordCount)
            Status.SetPhase("Converting Records")
            Status.SetTask("")
            ' For each old row a new row is added to both tables. Only the key is written to
            ' Neighborhoods2; all other values go to Neighborhoods.
            While Not records3.EOF
                records.AddNew()
                records2.AddNew()
                records2.Fields(szNeigh).Value = records3.Fields(szNeigh).Value
                For Ndx = 0 To UBound(szColumn)
                    Name = szColumn(Ndx)
                    Dim StrVal As String = Nothing
                    ' A column missing from the old table, or a null value that CStr cannot
                    ' convert, leaves StrVal as Nothing, and that column is skipped.
                    Try
                        StrVal = CStr(records3.Fields(Name).Value)
                    Catch exc As Exception
                        ' nothing to do
                    End Try
                    If Not StrVal Is Nothing Then
                        ' Old names are first renamed through NeighTagXlation. A name with a colon
                        ' marks an option: a value starting with X in either case becomes the text
                        ' after the colon, and any other value becomes empty. The result is stored
                        ' under the name up to and including the colon, so GASPUBLIC:ON with value
                        ' "x" becomes GAS:PUBLIC and writes "PUBLIC" into GAS:.
                        If NeighTagXlation.ContainsKey(Name) Then
                            Name = NeighTagXlation.Item(Name)
                        End If
                        pos = InStr(Name, ":")
                        If pos > 0 Then
                            If UCase(Microsoft.VisualBasic.Left(StrVal, 1)) = "X" Then
                                StrVal = Mid(Name, pos + 1)
                            Else
                                StrVal = ""
                            End If
                            Name = Microsoft.VisualBasic.Left(Name, pos)
                        End If
                        records.Fields(Name).Value = StrVal
                    End If

                Next Ndx
                ' Both new rows are saved before moving to the next old row. A failure here is not
                ' caught, so it propagates out of Open.
                records.Update()
                records2.Update()
                records3.MoveNext()
                Status.Increment()
            End While
            Status.Hide()
            records.MoveFirst()
        End If
        records3.Close()
        mdb2.Close()
    End Sub

    ''' <summary>
    ''' Walks every record from the first to collect the keys in index order, then searches back to
    ''' the record that was current. Reading this property leaves the cursor on the same
    ''' neighborhood but recomputes AtStart and AtEnd.
    ''' </summary>
    ReadOnly Property NeighborhoodNames() As String()
        Get
            Dim Ndx As Integer
            Dim recCurrent As NeighborhoodRecord
            Dim szCurrentKey As String
            Dim szNames() As String

            If records.RecordCount > 0 Then
                szCurrentKey = CStr(records.Fields(szNeigh).Value)
                szNames = New String(records.RecordCount - 1) {}
                MoveFirst(Nothing)
                For Ndx = 0 To records.RecordCount - 1
                    szNames(Ndx) = CStr(records.Fields(szNeigh).Value)
                    MoveNext(Nothing)
                Next
                recCurrent = New NeighborhoodRecord()
                recCurrent.Id = szCurrentKey
                Search(recCurrent)
            Else
                szNames = New String() {}
            End If
            Return szNames
        End Get
    End Property

    ''' <summary>
    ''' Reads the key of the current Neighborhoods row, or returns an empty string when the table
    ''' has no records.
    ''' </summary>
    ReadOnly Property CurrentNeighborhood() As String
        Get
            If records.RecordCount > 0 Then
                CurrentNeighborhood = CStr(records.Fields(szNeigh).Value)
            Else
                CurrentNeighborhood = ""
            End If
        End Get
    End Property


End Class
