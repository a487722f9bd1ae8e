Imports System.IO

Public Class StartTests
    <Fact>
    Public Sub StartShowsTheIdsTheReportCityAndTheReportsRecord()
        Program.Reset()
        Program.Store("OAKHILLS", "BETA")
        ' The lowercase off-screen id still selects OAKHILLS at start, and the city shown is the
        ' report value set after Store.
        Program.SetReportItem("Offscrn|NeighDBID", "oakhills")
        Program.SetReportItem("FIELD_TEXT|City", "Peoria")
        Dim main = Program.Start()
        Assert.Equal({"BETA", "OAKHILLS"}, Program.Items(main).OrderBy(Function(id) id))
        Assert.Equal("OAKHILLS", main.cmbNeighId.Text)
        Assert.Equal("Neighborhood OAKHILLS", main.txtDescription.Text)
        Assert.Equal("JDOE", main.lblAppraiser.Text)
        Assert.Equal("Peoria", main.txtCity.Text)
        Assert.True(main.btnLoad.Enabled)
        ' A normal start shows no message boxes.
        Assert.Empty(Program.Messages)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub StartWithAnIdThatIsNotStoredShowsNoRecord()
        Program.Reset()
        Dim main = Program.Start()
        Assert.Equal("", main.cmbNeighId.Text)
        ' With no stored record shown, Update stays disabled.
        Assert.False(main.btnUpdate.Enabled)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub StartWithoutTheAppraisalProgramSaysSoAndCloses()
        Program.Reset()
        ' With CLASSTRA cleared, Start reports that the appraisal program is not running and
        ' disposes the form.
        Environment.SetEnvironmentVariable("CLASSTRA", Nothing)
        Dim main = Program.Start()
        Assert.Equal({"TRA is not running."}, Program.Messages)
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub StartWithNoReportOpenSaysSoAndCloses()
        Program.Reset()
        ' With no active report, Start says so and disposes the form.
        Program.SetReportItem("ActiveReports", "none", "Query")
        Dim main = Program.Start()
        Assert.Equal({"There is no report open in TRA"}, Program.Messages)
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub CloseLogsTheEndAndClosesTheWindow()
        Program.Reset()
        Dim main = Program.Start()
        main.btnClose.PerformClick()
        Assert.True(main.IsDisposed)
        Dim log = File.ReadAllLines(Path.Combine(Program.DataFolder, "Neigh.Log"))
        ' The ending entry is checked on the second-to-last line, so one more line is written
        ' after it.
        Assert.EndsWith("LogInformation: Application Ending", log(log.Length - 2))
    End Sub
End Class
