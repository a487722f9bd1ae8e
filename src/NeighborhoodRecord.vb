Imports System.IO

Public Class NeighborhoodRecord : Implements IComparable, ICloneable

    '*****************************************************************************
    ' NeighborhoodRecord represents individual records stored in the Neighborhood
    ' Database file.  Each Neighborhood record can have multiple sub-records that
    ' are used to match SketchVectors to Neighborhoods and Grid squares.
    '*****************************************************************************

    Public Const NBR_IDLEN As Integer = 20
    Public Const NBR_CITYLEN As Integer = 20
    Public Const NBR_DESCLEN As Integer = 120
    Public Const APRNAMELEN As Integer = 5
    Public Const NEIGHDATELEN As Integer = 9
    Public Const NBR_FORMNAMELEN As Integer = 3

    Public Const DescriptionLength As Integer = 150
    Public Const FieldLength As Integer = 50

    '--------------------------------------------------------------------------------
    ' Public Members
    '--------------------------------------------------------------------------------
    Public Id As String
    Public Description As String
    Public Appraiser As String
    Private ModDate As String

    ' Contains the title of the Neighborhood form used to collect the data
    Public FormName As String

    'Holds the actual data from the form
    Public FieldBlob As String

    'Maps from field names to text values
    Public Fields As New Dictionary(Of String, String)

    '--------------------------------------------------------------------------------
    ' Public Properties
    '--------------------------------------------------------------------------------
    Public Property DateModified() As String
        Get
            Return ModDate
        End Get
        Set(ByVal value As String)
            ' Text that is not a date gets the same default Clear uses. CompareTo can then always
            ' convert it, and such records sort first within an id.
            ModDate = CStr(IIf(IsDate(value), value, "12/31/1899"))
        End Set
    End Property

    '--------------------------------------------------------------------------------
    ' Public Methods
    '--------------------------------------------------------------------------------
    Public Sub New()
        '*****************************************
        ' Initializer
        '*****************************************
        Clear()
    End Sub

    Public Sub Clear()
        '*****************************************
        ' Resets the members to their default
        ' values
        '*****************************************
        Id = ""
        Description = ""
        Appraiser = ""
        ModDate = "12/31/1899" ' This serves to order records with no DateModifed first
        FormName = ""
        FieldBlob = ""
        Fields.Clear()
    End Sub

    Public Function Copy(ByVal rec As NeighborhoodRecord) As Boolean
        '*****************************************
        ' Performs a deep copy to the specified
        ' record
        '*****************************************
        Id = rec.Id
        Description = rec.Description
        Appraiser = rec.Appraiser
        ModDate = rec.ModDate
        FormName = rec.FormName
        FieldBlob = rec.FieldBlob
        ' Entries are copied one by one, so the two records never share a dictionary.
        Fields.Clear()
        Dim D As New KeyValuePair(Of String, String)
        For Each D In rec.Fields
            Fields.Add(D.Key, D.Value)
        Next

        Return True

    End Function

    Public Sub DumpFields()
        '*****************************************
        ' For Debugging
        '*****************************************
        If Fields Is Nothing Then
            Exit Sub
        End If
        Dim D As New KeyValuePair(Of String, String)
        For Each D In Fields
            Debug.Print(D.Key & "=" & D.Value & vbNewLine)
        Next
    End Sub

    Public Overrides Function ToString() As String
        Dim Result As String = vbNewLine & "Neighborhood: " & Id & vbNewLine
        Result &= vbNewLine & "Form: " & FormName & vbNewLine
        Result &= "City: " & GetField("CITY") & vbNewLine
        Result &= "Description: " & Description & vbNewLine
        Result &= "Appraiser: " & Appraiser & vbNewLine
        Result &= "Last Modified: " & DateModified & vbNewLine
        Result &= vbNewLine & "Field Data:" & vbNewLine

        Dim D As New KeyValuePair(Of String, String)
        For Each D In Fields
            Result &= D.Key & "=" & D.Value & vbNewLine
        Next

        Return Result

    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '*****************************************
        ' Makes a copy of the object
        '*****************************************
        Dim Nbr As New NeighborhoodRecord
        Nbr.Copy(Me)
        Return Nbr

    End Function

    '----------------------------------------------------------------------
    ' Implements IComparable.CompareTo()
    ' Compares two NeighborhoodRecords for the purposes of sorting them
    ' by their ids, then by their modification dates, then by how
    ' complete their forms are
    '----------------------------------------------------------------------
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' This record sorts before any object that is not a NeighborhoodRecord.
        Dim Rslt As Integer = -1

        If TypeOf obj Is NeighborhoodRecord Then
            Dim rec As NeighborhoodRecord = CType(obj, NeighborhoodRecord)

            ' Compare the ids first
            Rslt = StrComp(Id, rec.Id, CompareMethod.Text)

            ' Ids compare case-insensitively, so "a1" and "A1" fall through to the date check.
            If Rslt = 0 Then

                ' Records with a more recent date are greater
                Rslt = CInt(DateDiff(DateInterval.Day, CDate(rec.DateModified), CDate(DateModified)))

                ' Same date, check to see which form is more complete
                If Rslt = 0 Then

                    Rslt = FormValue() - rec.FormValue()
                End If
            End If
        End If
        Return Rslt

    End Function

    '----------------------------------------------------------------------
    ' Returns and integer representing how complete a form is.  This
    ' function was moved from Neighborhood.GetBestFormName because it
    ' needs to be in both formats.
    '----------------------------------------------------------------------
    Public Function FormValue() As Integer

        ' Matching ignores case. A blank name scores -1 and an unrecognized name 0, so both rank
        ' below every listed form.
        Select Case UCase(FormName)
            Case ""
                Return -1
            Case "FRA"
                Return 1
            Case "FR2"
                Return 2
            Case "FR3"
                Return 3
            Case "LAR"
                Return 4
            Case "ALAR"
                Return 5
            Case "MOB"
                Return 6
            Case "MH2"
                Return 7
            Case "ERS"
                Return 8
            Case "ER4"
                Return 9
            Case "CN2"
                Return 10
            Case "209"
                Return 11
            Case "CIA"
                Return 12
            Case "MUL"
                Return 13
            Case "SRI"
                Return 14
            Case "QAR"
                Return 15
            Case "DUQ"
                Return 16
            Case "DAWI"
                Return 17
            Case "UA2"
                Return 18
            Case "UA3"
                Return 19
            Case "UA4"
                Return 20
            Case "SAR"
                Return 21
            Case "ER5"
                Return 22
            Case "FA4"
                Return 23
            Case "FR4"
                Return 24
            Case "MFH"
                Return 25
            Case "ECU"
                Return 26
            Case "ICU"
                Return 27
            Case "ICI"
                Return 28
            Case "ECI"
                Return 29
            Case "SRI"
                Return 30
            Case "EOI"
                Return 31
            Case "UA5"
                Return 32
            Case Else
                Return 0
        End Select
    End Function

    Public Function GetField(ByRef Key As String) As String
        '*****************************************
        ' Returns the value for the given key.
        '*****************************************
        If Fields.ContainsKey(Key) Then
            Return Fields.Item(Key)
        Else
            Return ""
        End If
    End Function

    Public Sub SetField(ByVal Key As String, ByVal Datum As String)
        '*****************************************
        ' Adds a key value pair to the object
        '*****************************************
        Dim lngPos As Integer

        If Key Is Nothing OrElse Key = "" Then Exit Sub

        ' A key with an inner colon but no trailing colon is split when Datum is "X": "VIEW:Good"
        ' is stored as key "VIEW:" with value "Good". Any other Datum for such a key drops the
        ' call.
        If Right(Key, 1) <> ":" Then
            lngPos = InStr(Key, ":")
            If lngPos > 0 Then
                If UCase(Datum) = "X" Then
                    Datum = Mid$(Key, lngPos + 1)
                    Key = Left$(Key, lngPos)
                Else
                    Exit Sub
                End If
            End If
        End If

        ' Setting an existing key replaces its value.
        If Fields.ContainsKey(Key) Then
            Fields.Remove(Key)
        End If
        Fields.Add(Key, Datum)

    End Sub

    Public Sub MakeBlob()
        '*****************************************
        ' Converts the Dictionary of fields to our
        ' bizzare data file structure.  It's close
        ' enough to XML for me, but doesn't put as
        ' much of a premium on human readability
        '*****************************************

        Dim key As New KeyValuePair(Of String, String)
        Dim Sep As String = ""

        FieldBlob = ""

        For Each key In Fields
            FieldBlob &= Sep & key.Key & "=" & key.Value
            ' Chr(26) separates entries and the first "=" splits key from value. Keys must not
            ' contain "=", and neither part may contain Chr(26), or MakeFields reads them back
            ' differently.
            Sep = Chr(26)
        Next

    End Sub

    Public Sub MakeFields()
        '*****************************************
        ' Converts the BLOB from the database into
        ' the dictionary format
        '*****************************************

        If FieldBlob Is Nothing OrElse FieldBlob = "" Then
            ' No fields to make
            Exit Sub
        End If

        ' This is reached only with a non-empty blob. An empty one leaves Fields unchanged.
        Fields.Clear()

        Dim FieldList() As String
        Dim I As Integer
        Dim lngPos As Integer

        FieldList = Split(FieldBlob, Chr(26))

        For I = 0 To FieldList.Length - 1
            lngPos = InStr(FieldList(I), "=")
            If lngPos > 0 Then
                ' Fields.Add throws ArgumentException if the blob holds the same key twice.
                Fields.Add(Left$(FieldList(I), lngPos - 1), Mid$(FieldList(I), lngPos + 1))
            Else
                ' An entry with no "=" becomes a key with an empty value.
                Fields.Add(FieldList(I), "")
            End If
        Next

    End Sub

    Public Sub MergeFields(ByVal rec As NeighborhoodRecord)
        '*****************************************
        ' Adds the non-null fields of rec that are
        ' not already included in the record
        '*****************************************

        Dim D As KeyValuePair(Of String, String)

        If Not rec Is Nothing Then

            ' Either record may hold only a blob, so its dictionary is built first. This updates
            ' rec as well.
            If Fields.Count = 0 Then
                MakeFields()
            End If

            If rec.Fields.Count = 0 Then
                rec.MakeFields()
            End If

            For Each D In rec.Fields
                ' Fields already here keep their values, and empty values of rec are not added.
                If D.Value <> "" AndAlso Not Fields.ContainsKey(D.Key) Then
                    Me.SetField(D.Key, D.Value)
                End If
            Next D

        End If

    End Sub

    Public Function Read(ByRef File As IO.FileStream, _
                         Optional ByVal bReadForm As Boolean = False) As Boolean
        '*****************************************
        ' Reads the current record from 
        ' the Neighborhood Database file.
        '*****************************************
        Try
            ' Clear runs first, so a read that fails partway leaves a partly filled record. An
            ' IOException makes the function return False.
            Clear()

            ' Layout: 20-byte id, 20-byte city, 120-byte description, 5-byte appraiser, 9-byte
            ' date, optional 3-byte form name, 2-byte length, then the blob. That is 176 bytes
            ' before the blob without the form and 179 with it, so Write must be given the same
            ' form flag.
            Id = MyUtil.ReadString(File, NBR_IDLEN)
            Dim Len As Integer
            Dim strCity As String
            strCity = MyUtil.ReadString(File, NBR_CITYLEN)
            ' The city is no longer stored in a separate field, but encoded along with the other
            ' field data, so we can just read these bytes and ignore them

            Description = MyUtil.ReadString(File, NBR_DESCLEN)
            Appraiser = MyUtil.ReadString(File, APRNAMELEN)
            ' Non-date text is stored as 12/31/1899 by the property setter.
            DateModified = MyUtil.ReadString(File, NEIGHDATELEN)
            If bReadForm Then
                FormName = MyUtil.ReadString(File, NBR_FORMNAMELEN)
            End If
            ' Read the length and the data
            Len = MyUtil.ReadInt16(File)
            FieldBlob = MyUtil.ReadString(File, Len)

            ' A zero length leaves Fields empty from Clear.
            If Len > 0 Then
                MakeFields()
            End If
            Return True

        Catch ex As System.IO.IOException
        End Try

    End Function

    Public Sub Write(ByRef File As System.IO.FileStream, _
                     Optional ByVal bWriteForm As Boolean = False)
        '*****************************************
        ' Write the current record to the
        ' Neighborhood Database file.
        '*****************************************

        MyUtil.WriteString(File, Id, NBR_IDLEN)
        ' The city is written from the CITY field. Read skips these bytes and relies on the copy
        ' in the blob.
        MyUtil.WriteString(File, GetField("CITY"), NBR_CITYLEN)
        MyUtil.WriteString(File, Description, NBR_DESCLEN)
        MyUtil.WriteString(File, Appraiser, APRNAMELEN)
        MyUtil.WriteString(File, DateModified, NEIGHDATELEN)
        If bWriteForm Then
            MyUtil.WriteString(File, FormName, NBR_FORMNAMELEN)
        End If
        ' CShort throws OverflowException if the blob exceeds 32767 characters.
        MyUtil.WriteInt16(File, CShort(Len(FieldBlob)))
        MyUtil.WriteString(File, FieldBlob, Len(FieldBlob))

    End Sub

    Public Function ReadAndConvert(ByRef inData() As Byte, _
                                   ByRef position As Integer, _
                                   ByVal FormName As String) As Boolean

        '*****************************************
        ' Reads the information from the stream
        ' of bytes passed in.
        '
        ' Parameters: inData - Byte array containing the record
        '             position - current position in the array
        '             FormName - form for which the data was collected
        '*****************************************

        Clear()

        If position >= inData.Length Then
            Return False
        End If

        ' An IOException makes the function return False, the Boolean default.
        Try

            Dim JJ As Integer
            Dim DestFormName As String
            Dim DestFieldName As String
            Dim DestExtendedFld As String
            Dim OrigFldNames() As String
            Dim Starts() As Boolean
            Dim strCity As String
            Dim Descrip As String
            Dim SourceData As String
            Dim PosData As Integer
            Dim PosEnd As Integer
            Dim PosDone As Integer
            Dim lngPos As Integer

            Id = MyUtil.ReadString(inData, position, NBR_IDLEN)
            strCity = MyUtil.ReadString(inData, position, NBR_CITYLEN)
            Description = MyUtil.ReadString(inData, position, NBR_DESCLEN)
            Appraiser = MyUtil.ReadString(inData, position, APRNAMELEN)
            DateModified = MyUtil.ReadString(inData, position, NEIGHDATELEN)

            SourceData = ""
            Descrip = ""

            ' Locate the end of the current form's data
            ' It's immediately followed by '@EOS@' + Chr(0)
            PosEnd = position + inData(position) + (inData(position + 1) * 256) - 7
            position = position + 2

            Do Until PosEnd >= inData.Length - 5
                If inData(PosEnd) = 64 AndAlso inData(PosEnd + 1) = 69 AndAlso inData(PosEnd + 2) = 79 _
                        AndAlso inData(PosEnd + 3) = 83 AndAlso inData(PosEnd + 4) = 64 AndAlso inData(PosEnd + 5) = 0 Then
                    Exit Do
                Else
                    PosEnd += 1
                End If
            Loop

            If PosEnd > inData.Length Then
                PosEnd = inData.Length
            End If

            ' Get the array of field names
            OrigFldNames = Split(MyUtil.NeighProfileString("OldFields", FormName), ",")

            ReDim Starts(UBound(OrigFldNames))

            'DEFINE WHICH OF THE NEIGH PROFILE FIELDS CONTAIN ADDITIONAL DATA
            For JJ = 0 To UBound(OrigFldNames)

                ' The extended fields end with 'X'
                If Right(OrigFldNames(JJ), 1) = "X" Then
                    OrigFldNames(JJ) = Left(OrigFldNames(JJ), Len(OrigFldNames(JJ)) - 1)
                    Starts(JJ) = True
                Else
                    Starts(JJ) = False
                End If

            Next

            PosData = position
            ' Skips the six-byte terminator so the next call starts at the following record. If no
            ' terminator was found, position lands past the array end and the next call returns
            ' False.
            position = PosEnd + 6


            ' A leading Chr(21) marks a header that runs to the next Chr(2). The data starts just
            ' after that byte.
            If inData(PosData) = &H15 Then '21 - Control-U
                'ADVANCE TO THE NEXT TWO CHR(2)
                PosData = PosData + 1
                Do Until (inData(PosData) = 2)
                    PosData = PosData + 1
                Loop
                PosData = PosData + 1
            End If

            ' Get the field names of the new FormName
            DestFormName = MyUtil.TranslateNeighFormName(FormName)

            'COPY AS MUCH OF THE DATA AS POSSIBLE
            For JJ = 0 To UBound(OrigFldNames)

                If PosData > PosEnd - 2 Then
                    Exit For
                End If
                ' Each field value follows two skipped bytes and ends at the next Chr(2).
                PosData = PosData + 2
                If PosData >= PosEnd Then
                    Exit For
                End If
                PosDone = PosData
                Do While PosDone < inData.Length
                    If inData(PosDone) = 2 Then
                        Exit Do
                    Else
                        PosDone = PosDone + 1
                    End If
                Loop

                ' Get the source data, removing any pre-existing font specifiers
                SourceData = RemoveFont(MyUtil.ExtractString(inData, PosData, PosDone - PosData))

                PosData = PosDone + 1
                If PosData >= PosEnd Then
                    Exit For
                End If


                If Starts(JJ) Then

                    'GET THE INITIAL POSITION OF THE DESCRIPTION
                    PosDone = PosData
                    Do While PosDone < inData.Length
                        If inData(PosDone) = 2 Then
                            Exit Do
                        Else
                            PosDone = PosDone + 1
                        End If
                    Loop

                    Descrip = RemoveFont(MyUtil.ExtractString(inData, PosData, PosDone - PosData))
                    PosData = PosDone + 1
                Else
                    Descrip = ""
                End If

                DestFieldName = MyUtil.NeighProfileString(DestFormName, OrigFldNames(JJ))
                DestExtendedFld = MyUtil.NeighProfileString(DestFormName & "-Extended", OrigFldNames(JJ))

                ' Don't add the field if the associated description block isn't present
                ' and we already have some text for this field
                If DestFieldName <> "" Then

                    ' With no separate extended field, the value and description are joined into
                    ' one field. Example: "Good" and "near park" become "Good near park".
                    If DestExtendedFld = "" Or (DestFieldName = DestExtendedFld) Then

                        lngPos = InStr(SourceData, "*** See Additional Comments ***")

                        ' Eliminate the notice to see additional comments
                        If lngPos > 0 Then
                            SourceData = Left(SourceData, lngPos - 1)
                        End If

                        If SourceData <> "" And Descrip <> "" Then
                            SourceData &= " "
                        End If

                        SourceData = Replace(SourceData, vbCr, "")
                        SourceData = Replace(SourceData, vbLf, "")
                        SourceData &= Descrip

                        ' The first value converted for a field wins, and later source fields
                        ' mapped to the same name are dropped.
                        If Not Fields.ContainsKey(DestFieldName) Then
                            SetField(DestFieldName, SourceData)
                        End If

                    Else
                        ' The SourceData shows up after the Descrip, but here we need to store
                        ' it into the extended field, as saving the text into the primary field
                        ' would result in the association with the sketch object being lost

                        If Not Fields.ContainsKey(DestFieldName) Then
                            SetField(DestFieldName, SourceData)
                        End If

                        If DestExtendedFld <> "" Then
                            If Not Fields.ContainsKey(DestExtendedFld) Then
                                SetField(DestExtendedFld, Descrip)
                            End If
                        End If
                    End If

                End If

            Next

            ' Falls back to the fixed-width city only when the form data supplied none.
            If GetField("CITY") = "" Then
                SetField("CITY", strCity)
            End If

            ' Rebuilds FieldBlob so that Write stores the converted fields.
            MakeBlob()

            Return True

        Catch ex As IO.IOException

        End Try

    End Function

    Private Function RemoveFont(ByVal Text As String) As String
        '*****************************************
        ' Eliminates any font specifiers in
        ' Text.  Font specifiers are encoded
        ' immediately after the first character
        ' as a Chr(1), followed by a string
        ' of characters that depends on the
        ' form on which the text was entered
        '*****************************************

        Dim pos As Integer
        Dim lng As Integer
        Dim Result As String = ""

        If Not Text Is Nothing Then

            lng = Len(Text)
            If lng > 0 Then
                Result = Text
                ' A text starting with Chr(1) loses everything through the next Chr(1) and one
                ' character after it. Example: Chr(1) & "ab" & Chr(1) & "cText" gives "Text". With
                ' no closing Chr(1), or nothing after that extra character, the result is empty.
                If Asc(Text) = 1 Then

                    pos = InStr(2, Text, Chr(1))
                    If pos = 0 Then
                        Result = ""
                    Else
                        pos += 1
                        If pos >= lng Then
                            Result = ""
                        Else
                            Result = Mid(Text, pos + 1)
                        End If
                    End If

                End If
            End If
        End If

        Return Result

    End Function
End Class
