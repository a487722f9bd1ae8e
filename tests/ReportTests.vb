Imports System.IO

Public Class ReportTests
    ''' <summary>
    ''' Reads the named columns of a row as strings in the given order, so one Assert.Equal can
    ''' compare a whole set of fields.
    ''' </summary>
    Private Function Values(row As DataRow, ParamArray Columns() As String) As String()
        Return Columns.Select(Function(column) CStr(row(column))).ToArray()
    End Function

    <Fact>
    Public Sub InsertStoresTheReportFieldsUnderTheTypedId()
        Program.Reset()
        Dim main = Program.Start()
        ' Only the id and description are typed here; the other expected values are ones this test
        ' never sets.
        main.cmbNeighId.Text = "NEW1"
        main.txtDescription.Text = "North side"
        main.btnInsert.PerformClick()
        Assert.Equal("Record successfully inserted.", main.lblStatus.Text)
        Assert.Equal({"NEW1"}, Program.Items(main))
        ' Insert also writes the new id back into the report's off-screen id item.
        Assert.Equal("NEW1", Program.ReportItem("Offscrn|NeighDBID"))
        main.btnClose.PerformClick()
        Dim row = Program.Table("Neighborhoods").Rows.Find("NEW1")
        ' LastModified is expected to be today's date, and the two built-up check boxes are stored
        ' as X or an empty string.
        Assert.Equal({"North side", "JDOE", CStr(Today), "Springfield", "62701", "SUBURBAN", "X", "", "Stable"},
                     Values(row, "Description", "Appraiser", "LastModified", "CITY", "ZIP", "LOCATION:", "BuiltupOver75", "BuiltupUnder25", "MARKETCONDITIONS"))
    End Sub

    <Fact>
    Public Sub InsertNeedsAnIdAndAsksBeforeUpdatingAStoredOne()
        Program.Reset()
        Program.Store("A")
        Dim main = Program.Start()
        ' An empty id stops the insert with the required-id message. An existing id asks whether
        ' to update it, and a No ends with the unable-to-insert message, giving three messages in
        ' that order.
        main.cmbNeighId.Text = ""
        main.btnInsert.PerformClick()
        main.cmbNeighId.Text = "A"
        Program.Answer(DialogResult.No)
        main.btnInsert.PerformClick()
        Assert.Equal({"Neighborhood Id is required", "A record with this ID already exists in the database." & vbCr & "Do you want to update that record?", "Unable to insert record."}, Program.Messages)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub UpdateAsksThenReplacesTheStoredRecord()
        Program.Reset()
        Program.Store("A")
        ' The city changes after Store, so a Yes must replace the stored CITY with Peoria, which
        ' is checked after Close.
        Program.SetReportItem("FIELD_TEXT|City", "Peoria")
        Dim main = Program.Start()
        Program.Answer(DialogResult.Yes)
        main.btnUpdate.PerformClick()
        Assert.Equal({"Replace old neighborhood record with information from this report?"}, Program.Messages)
        Assert.Equal("Record successfully updated.", main.lblStatus.Text)
        Assert.Equal({"A"}, Program.Items(main))
        ' Update also refuses an empty id.
        main.cmbNeighId.Text = ""
        main.btnUpdate.PerformClick()
        Assert.Equal("Neighborhood Id is required", Program.Messages.Last())
        main.btnClose.PerformClick()
        Assert.Equal("Peoria", Program.Table("Neighborhoods").Rows.Find("A")("CITY"))
    End Sub

    <Fact>
    Public Sub LoadPostsTheStoredRecordIntoTheReportAndCloses()
        Program.Reset()
        ' The stored record keeps empty boundaries, yet after Load the field holds the report's
        ' own "The river" with the marker appended, because its comment item holds text.
        Program.SetReportItem("FIELD_TEXT|Boundaries", "")
        Program.SetReportItem("COMMENT_TEXT|Boundaries", "")
        Program.Store("A")
        ' The report now holds another neighborhood.
        For Each item In {"Urban=X", "Suburban=", "BuiltOver75=", "BuiltUnder25=X", "City=Peoria", "Boundaries=The river"}
            Program.SetReportItem("FIELD_TEXT|" & item.Split("="c)(0), item.Split("="c)(1))
        Next
        Program.SetReportItem("COMMENT_TEXT|Boundaries", "See the map.")
        Dim main = Program.Start()
        main.btnLoad.PerformClick()
        ' Load closes the form once the record is posted.
        Assert.True(main.IsDisposed)
        ' The check boxes and city come back from the stored record (Suburban and BuiltOver75 were
        ' X), replacing the report's current values.
        Assert.Equal({"", "X", "", "X", "", "Springfield", "The river*** See Additional Comments ***"},
                     {"Urban", "Suburban", "Rural", "BuiltOver75", "BuiltUnder25", "City", "Boundaries"}.Select(Function(field) Program.ReportItem("FIELD_TEXT|" & field)))
        Assert.Equal("A", Program.ReportItem("Offscrn|NeighDBID"))
        ' Reads the Executed section of the report file to check, in order, the macro calls that
        ' Load issued.
        Dim executed = New Sfrep.Lib.Deprecated.ManagedIniReader(Program.Report)
        Assert.Equal({"[RunMacro(GO( LandUse ))]", "[RunMacro(GO( Cell( report$, ""CITY"" ) ))]", "[RunMacro(Call( City, Leave ))]", "[RunMacro(Call( State, Leave ))]",
                      "[RunMacro(Call( Zip, Leave ))]", "[RunMacro(Call( County, Leave ))]", "[RunMacro(SendCommandMessage 248)]"},
                     executed.GetKeys("Executed").Select(Function(key) executed.GetValue("Executed", key)))
        ' LogSilent in the options file is expected to be 0 after Load.
        Assert.Equal("0", MyUtil.ProfileString(Path.Combine(Program.Folder, "Windows", "TRA.INI"), "Options", "LogSilent"))
    End Sub

    <Fact>
    Public Sub InsertUpdateAndLoadWithAFormWithoutTagsSayItIsNotSupported()
        Program.Reset()
        Program.Store("A")
        ' With major form 1004, Insert, Update and Load each show the not-supported message and
        ' change nothing: Suburban keeps its X and only A stays stored.
        Program.SetReportItem("MajorForm", "1004")
        Dim main = Program.Start()
        main.cmbNeighId.Text = "B"
        main.btnInsert.PerformClick()
        main.cmbNeighId.Text = "A"
        main.btnUpdate.PerformClick()
        main.btnLoad.PerformClick()
        Dim message = "The Uniform Residential Appraisal Report (form 1004) is not supported by the Neighborhood Database."
        Assert.Equal({message, message, message}, Program.Messages)
        Assert.Equal("X", Program.ReportItem("FIELD_TEXT|Suburban"))
        Assert.Equal({"A"}, Program.Ids("Neighborhoods"))
    End Sub

    <Fact>
    Public Sub ACommentSharingItsFieldsTagIsJoinedToItAndOneWithItsOwnTagIsNot()
        Program.Reset()
        Program.Store("A")
        Dim row = Program.Table("Neighborhoods").Rows.Find("A")
        ' The boundaries comment shares its field's tag, so both are joined into the one
        ' BOUNDARIES column.
        Assert.Equal({"North: Oak Street South: the river", "Stable"}, Values(row, "BOUNDARIES", "MARKETCONDITIONS"))
        Assert.Equal("Homes sell within three months.", Program.Table("Neighborhoods2").Rows.Find("A")("MARKETCOMMENT"))
        ' With the report's market comment cleared, Load must restore it from the second table,
        ' while the joined boundaries go wholly into the field and leave its comment empty.
        Program.SetReportItem("COMMENT_TEXT|Market", "")
        Dim main = Program.Start()
        main.btnLoad.PerformClick()
        Assert.Equal({"North: Oak Street South: the river", "", "Stable", "Homes sell within three months."},
                     {"FIELD_TEXT|Boundaries", "COMMENT_TEXT|Boundaries", "FIELD_TEXT|Market", "COMMENT_TEXT|Market"}.Select(Function(item) Program.ReportItem(item)))
    End Sub

    <Fact>
    Public Sub TheSeeAdditionalCommentsMarkerIsTakenOutOnTheWayIn()
        Program.Reset()
        ' The marker is removed from both parts whatever its case or spacing, and the joined text
        ' keeps single spaces: North, South and east.
        Program.SetReportItem("FIELD_TEXT|Boundaries", "North *** see additional comments ***")
        Program.SetReportItem("COMMENT_TEXT|Boundaries", "South ***See Additional Comments*** and east")
        Program.Store("A")
        Assert.Equal("North South and east", Program.Table("Neighborhoods").Rows.Find("A")("BOUNDARIES"))
    End Sub

    <Fact>
    Public Sub FormNamesOfOlderFormsAreTranslated()
        ' Old names map to current ones regardless of case (anvl2 becomes LAR, Ecu becomes ICU),
        ' while ANX and 1004 come back as given.
        Assert.Equal({"LAR", "LAR", "ICU", "UA5", "EOI", "ICU", "SRI", "LAR", "ANX", "1004"},
                     {"ALAR", "anvl2", "Ecu", "NUR", "NEO", "NCU", "NRI", "NVL", "ANX", "1004"}.Select(AddressOf MyUtil.TranslateNeighFormName))
    End Sub

    <Fact>
    Public Sub ProfileStringReadsAValueWithoutItsComment()
        Dim ini = Path.Combine(Program.Folder, "Profile.test.ini")
        ' Section and key names match regardless of case, and the text after the semicolon is
        ' dropped with its spaces. A key from another section, an empty section name or a missing
        ' file each give an empty string.
        File.WriteAllText(ini, "[Options]" & vbLf & "LogSilent = 1 ; quiet" & vbLf & "[Other]" & vbLf & "Name=x" & vbLf)
        Assert.Equal({"1", "", "", ""}, {MyUtil.ProfileString(ini, "options", "LOGSILENT"), MyUtil.ProfileString(ini, "Options", "Name"), MyUtil.ProfileString(ini, "", "Name"), MyUtil.ProfileString(ini & ".none", "Other", "Name")})
    End Sub
End Class
