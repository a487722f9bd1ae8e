Imports System.Data
Imports System.IO

Public Class ConvertTests
    ''' <summary>
    ''' The appraiser is always JD and CITY is set even when empty; MakeBlob runs after the field is
    ''' set so that FieldBlob includes it.
    ''' </summary>
    Private Shared Function Record(Id As String, DateModified As String, FormName As String, Description As String, Optional City As String = "") As NeighborhoodRecord
        Dim rec As New NeighborhoodRecord With {.Id = Id, .DateModified = DateModified, .FormName = FormName, .Description = Description, .Appraiser = "JD"}
        rec.SetField("CITY", City)
        rec.MakeBlob()
        Return rec
    End Function

    ''' <summary>One record of the oldest layout: the fixed fields, then the form's fields, each
    ''' after two bytes and ended by Chr(2), the whole ended by "@EOS@" and a null.</summary>
    Private Shared Function OldRecord(Id As String, ParamArray Fields() As String) As Byte()
        ' For Pineville, X, North, South, Stable and Slow, the texts total 30 characters and the
        ' six wrappers 18, so data is 48 long.
        Dim data As String = String.Concat(Fields.Select(Function(field) vbNullChar & vbNullChar & field & Chr(2)))
        ' The head is 174 characters (Id 20, city 20, description 120, appraiser 5, date 9), so
        ' the length bytes sit at 174 and 175 and the fields begin at 176.
        Dim head As String = Id.PadRight(20, vbNullChar) & "Old City".PadRight(20, vbNullChar) & "Old".PadRight(120, vbNullChar) & "JD   " & "1/2/2004 "
        ' The length is data plus 8, as many as the two length bytes and the six characters of
        ' @EOS@ and its null, written low byte first: 48 gives 56 and 0.
        Dim text As String = head & ChrW((data.Length + 8) Mod 256) & ChrW((data.Length + 8) \ 256) & data & "@EOS@" & vbNullChar
        Return text.Select(Function(c) CByte(AscW(c))).ToArray()
    End Function

    Private Shared Sub WriteOldDatabase(Version As Integer, Columns As String(), ParamArray Rows()() As String)
        Dim data As New DataSet("NeighborhoodDatabase")
        Dim versions = data.Tables.Add("Version")
        versions.Columns.Add("VersionID", GetType(Integer))
        versions.Columns.Add("VersionDate", GetType(Date))
        versions.Rows.Add(Version, #9/1/2006#)
        Dim table = data.Tables.Add("Neighborhoods")
        For Each column In Columns
            table.Columns.Add(column)
        Next
        For Each row In Rows
            table.Rows.Add(row)
        Next
        data.WriteXml(Path.Combine(Program.DataFolder, "Neighborhoods.mdb"), XmlWriteMode.WriteSchema)
    End Sub

    <Fact>
    Public Sub OldNeighborhoodFilesAreConvertedIntoAnEmptyDatabaseAtStart()
        ' Reset leaves the database empty, the only case in which ConvertAll reads the old files.
        Program.Reset()
        Using file As New FileStream(Path.Combine(Program.DataFolder, "Neigh.dat"), FileMode.Create)
            Record("ELM", "3/1/2006", "LAR", "Newer", "Elmwood").Write(file, True)
            Record("OAK", "2/2/2006", "LAR", "Oak").Write(file, True)
            ' This older lowercase elm shares ELM's Id under ConvertAll's text comparison, so only
            ' the newer ELM, with its description and city, is stored.
            Record("elm", "1/5/2005", "ALAR", "Older").Write(file, True)
        End Using
        ' ConvertAll reads LAR.dat only because LAR is among the OldFields forms; ASH's fields are
        ' all empty.
        File.WriteAllBytes(Path.Combine(Program.DataFolder, "LAR.dat"), OldRecord("PINE", "Pineville", "X", "North", "South", "Stable", "Slow").Concat(OldRecord("ASH", "Ashton", "", "", "", "", "")).ToArray())
        Dim main = Program.Start()
        Assert.Equal({"ASH", "ELM", "OAK", "PINE"}, Program.Items(main))
        main.btnClose.PerformClick()
        Dim table = Program.Table("Neighborhoods")
        Assert.Equal({"Newer", "Elmwood", "Pineville", "URBAN", "Ashton"},
                     {table.Rows.Find("ELM")("Description"), table.Rows.Find("ELM")("CITY"), table.Rows.Find("PINE")("CITY"), table.Rows.Find("PINE")("LOCATION:"), table.Rows.Find("ASH")("CITY")})
        Assert.Equal({"ASH", "ELM", "OAK", "PINE"}, Program.Ids("Neighborhoods2"))
    End Sub

    <Fact>
    Public Sub AVersion3DatabaseIsConvertedAtStart()
        Program.Reset()
        WriteOldDatabase(3, {"NeighborhoodName", "LastModified", "Description", "Appraiser", "CITY", "ZIP"},
                         {"B", "2/2/2006", "Bee", "JD", "Beeville", "62701"}, {"A", "1/1/2006", "Ay", "JD", "Ayton", Nothing})
        Dim main = Program.Start()
        Assert.Equal({"A", "B"}, Program.Items(main))
        Dim status = Global.NeighborhoodDatabase.My.MyProject.Forms.Status
        ' The progress bar's maximum is expected to equal the two old rows, and the status window
        ' to be hidden once Start returns.
        Assert.Equal({"Converting Records", "2", "False"}, {status.lblPhase.Text, CStr(status.ctlProgressBar.Maximum), CStr(status.Visible)})
        main.btnClose.PerformClick()
        ' Converting a version 3 database raises its version to 4 and keeps the old file as
        ' Neighborhoods.mdb.Old2.
        Assert.Equal(4, Program.Table("Version").Rows(0)("VersionID"))
        Dim row = Program.Table("Neighborhoods").Rows.Find("B")
        Assert.Equal({"B", "2/2/2006", "Bee", "JD", "Beeville", "62701"}, {"NeighborhoodName", "LastModified", "Description", "Appraiser", "CITY", "ZIP"}.Select(Function(column) row(column)))
        Assert.Equal({"A", "B"}, Program.Ids("Neighborhoods2"))
        Assert.True(File.Exists(Path.Combine(Program.DataFolder, "Neighborhoods.mdb.Old2")))
    End Sub

    <Fact>
    Public Sub AVersion2DatabaseIsConvertedWithItsOldCheckBoxColumnsTranslated()
        Program.Reset()
        ' A's x under GASPUBLIC:ON is expected to become PUBLIC in GAS:, and its GASOTHER text to
        ' move to GASOTHERDESC; B's empty box gives an empty GAS:.
        WriteOldDatabase(2, {"NeighborhoodName", "LastModified", "CITY", "GASPUBLIC:ON", "GASOTHER", "Description", "Appraiser"},
                         {"A", "1/1/2006", "Ayton", "x", "Propane", "Ay", "JD"}, {"B", "2/2/2006", "Beeville", "", "", "Bee", "JD"})
        Dim main = Program.Start()
        main.btnClose.PerformClick()
        Dim table = Program.Table("Neighborhoods")
        Assert.Equal({"Ayton", "PUBLIC", "Propane", "Ay", ""}, {"CITY", "GAS:", "GASOTHERDESC", "Description"}.Select(Function(column) table.Rows.Find("A")(column)).Append(table.Rows.Find("B")("GAS:")))
        Assert.True(File.Exists(Path.Combine(Program.DataFolder, "Neighborhoods.mdb.Old2")))
    End Sub

    <Fact>
    Public Sub ARecordIsWrittenAndReadWithOrWithoutItsFormName()
        Dim name = Path.Combine(Program.Folder, "Records.test.dat")
        Using file As New FileStream(name, FileMode.Create)
            Record("ELM", "3/1/2006", "LAR", "With form", "Elmwood").Write(file, True)
            Record("OAK", "2/2/2006", "LAR", "Without form", "Oakton").Write(file, False)
        End Using
        Dim blob = Record("ELM", "3/1/2006", "LAR", "", "Elmwood").FieldBlob
        ' The record written with its form takes 179 bytes besides its blob, and the one without
        ' takes 176; the Oakton blob is counted as long as the text CITY=Oakton.
        Assert.Equal(179 + blob.Length + 176 + "CITY=Oakton".Length, New FileInfo(name).Length)
        Dim first As New NeighborhoodRecord(), second As New NeighborhoodRecord(), third As New NeighborhoodRecord()
        Using file As New FileStream(name, FileMode.Open)
            Assert.True(first.Read(file, True))
            ' Each read is told, as its write was, whether the form name was written; the third
            ' read meets the end of the file and returns False.
            Assert.True(second.Read(file, False))
            Assert.False(third.Read(file, True))
        End Using
        Assert.Equal({"ELM", "With form", "JD", "3/1/2006", "LAR", "Elmwood"}, {first.Id, first.Description, first.Appraiser, first.DateModified, first.FormName, first.GetField("CITY")})
        Assert.Equal({"OAK", "Without form", "", "Oakton"}, {second.Id, second.Description, second.FormName, second.GetField("CITY")})
    End Sub

    <Fact>
    Public Sub ReadAndConvertSplitsExtendedFieldsAndDropsFontSpecifiers()
        ' No form has started in this test, so the neighborhood tags are set up before
        ' ReadAndConvert maps the fields to them.
        MyUtil.InitNeighTags()
        ' The first field carries a font specifier before Pineville, which the expected CITY
        ' drops; North and South are expected to be joined into BOUNDARIES.
        Dim data = OldRecord("PINE", Chr(1) & "Arial" & Chr(1) & "9Pineville", "", "North", "South", "Stable", "Slow sales").ToList()
        ' Four bytes go in right after the length bytes, ahead of the first field, while the
        ' length is left as it was; the read is still expected to end at data.Count.
        data.Insert(176, 21)
        data.InsertRange(177, {65, 66, 2})
        Dim rec As New NeighborhoodRecord()
        Dim position = 0
        Assert.True(rec.ReadAndConvert(data.ToArray(), position, "LAR"))
        Assert.Equal({"Pineville", "North South", "Stable", "Slow sales"}, {"CITY", "BOUNDARIES", "MARKETCONDITIONS", "MARKETCOMMENT"}.Select(Function(tag) rec.GetField(tag)))
        Assert.False(rec.Fields.ContainsKey("LOCATION:"))
        Assert.Equal(data.Count, position)
        Assert.False(rec.ReadAndConvert(data.ToArray(), position, "LAR"))
        Assert.Equal("", MyUtil.ExtractString(data.ToArray(), data.Count + 2, 3))
        ' A file cut short inside the end marker.
        Dim cut = OldRecord("ASH", "Ashton", "", "", "")
        position = 0
        Assert.True(rec.ReadAndConvert(cut.Take(cut.Length - 1).ToArray(), position, "LAR"))
        Assert.Equal("Ashton", rec.GetField("CITY"))
    End Sub

    <Fact>
    Public Sub MergeFieldsAddsOnlyTheFieldsNotHeldYet()
        Dim rec = Record("A", "3/1/2006", "LAR", "", "Ayton")
        Dim stored = Record("A", "1/1/2005", "LAR", "", "Beeville")
        stored.SetField("ZIP", "62701")
        rec.MergeFields(stored)
        Assert.Equal({"Ayton", "62701"}, {rec.GetField("CITY"), rec.GetField("ZIP")})
    End Sub

    <Fact>
    Public Sub RecordsSortByIdThenDateThenHowCompleteTheirFormIs()
        Dim records = {Record("B", "1/1/2005", "FRA", "1"), Record("a", "1/1/2005", "LAR", "2"), Record("A", "1/2/2005", "", "3"),
                       Record("A", "1/1/2005", "FRA", "4"), Record("A", "1/1/2005", "XYZ", "5"), Record("A", "not a date", "UA5", "6")}.ToList()
        records.Sort()
        ' The order is 6, 5, 4, 2, 3, 1: Ids ignore case, "not a date" comes first, then on
        ' 1/1/2005 XYZ, FRA, LAR, then 1/2/2005, the record ConvertAll would keep.
        Assert.Equal("654231", String.Concat(records.Select(Function(rec) rec.Description)))
    End Sub
End Class
