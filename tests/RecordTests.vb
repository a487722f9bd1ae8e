''' <summary>
''' Drives the neighborhood form through its buttons and combo box against records seeded by
''' Program.Store, then checks status text, enabled buttons and the stored tables. Each test calls
''' Program.Reset first so that seeded rows, report items and queued dialog answers do not carry
''' over from another test. It then calls Store before Start so the form loads the seeded ids. Most
''' tests end by clicking Close so the form is disposed before the next test runs.
''' </summary>
Public Class RecordTests
    <Fact>
    Public Sub SearchFindsTheTypedOrPickedId()
        Program.Reset()
        ' An Id longer than the stored key is found by the key's length.
        Dim longId = "LONG" & New String("x"c, 56)
        Program.Store("ALPHA", "BETA", longId)
        Dim main = Program.Start()
        ' Lowercase input still finds ALPHA, so the search ignores case.
        main.cmbNeighId.Text = "alpha"
        main.btnSearch.PerformClick()
        Assert.Equal("Record found.", main.lblStatus.Text)
        Assert.Equal("Neighborhood ALPHA", main.txtDescription.Text)
        ' A failed search only changes the status and leaves the previous record's description on
        ' screen.
        main.cmbNeighId.Text = "A0"
        main.btnSearch.PerformClick()
        Assert.Equal("Record not found.", main.lblStatus.Text)
        Assert.Equal("Neighborhood ALPHA", main.txtDescription.Text)
        ' Picking an item runs the search by itself, with no click on Search.
        main.cmbNeighId.SelectedItem = "BETA"
        Assert.Equal("Record found.", main.lblStatus.Text)
        Assert.Equal("Neighborhood BETA", main.txtDescription.Text)
        main.cmbNeighId.Text = longId
        main.btnSearch.PerformClick()
        Assert.Equal("Record found.", main.lblStatus.Text)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub BrowseWalksTheIdsInOrder()
        Program.Reset()
        ' The ids are stored out of order, but browsing walks them sorted as A, B, C, and the
        ' status is blank between the two ends.
        Program.Store("C", "A", "B")
        Dim main = Program.Start()
        main.btnFirst.PerformClick()
        ' At the first record Previous is disabled and Next is enabled.
        Assert.Equal({"A", "Start of Records.", "False", "True"}, {main.cmbNeighId.Text, main.lblStatus.Text, CStr(main.btnPrevious.Enabled), CStr(main.btnNext.Enabled)})
        main.btnNext.PerformClick()
        Assert.Equal({"B", "", "True", "True"}, {main.cmbNeighId.Text, main.lblStatus.Text, CStr(main.btnPrevious.Enabled), CStr(main.btnNext.Enabled)})
        main.btnNext.PerformClick()
        Assert.Equal({"C", "End of Records.", "True", "False"}, {main.cmbNeighId.Text, main.lblStatus.Text, CStr(main.btnPrevious.Enabled), CStr(main.btnNext.Enabled)})
        main.btnPrevious.PerformClick()
        Assert.Equal({"B", "", "True", "True"}, {main.cmbNeighId.Text, main.lblStatus.Text, CStr(main.btnPrevious.Enabled), CStr(main.btnNext.Enabled)})
        main.btnPrevious.PerformClick()
        Assert.Equal({"A", "Start of Records."}, {main.cmbNeighId.Text, main.lblStatus.Text})
        main.btnLast.PerformClick()
        ' Last jumps straight to C and disables Next, whatever the current position.
        Assert.Equal({"C", "End of Records.", "True", "False"}, {main.cmbNeighId.Text, main.lblStatus.Text, CStr(main.btnPrevious.Enabled), CStr(main.btnNext.Enabled)})
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub DeleteShowsTheNextRecordAndDropsTheId()
        Program.Reset()
        Program.Store("A", "B", "C")
        Dim main = Program.Start()
        main.cmbNeighId.Text = "B"
        main.btnSearch.PerformClick()
        ' After B is deleted the form shows the following id, C, and B is gone from both the combo
        ' list and the table.
        main.btnDelete.PerformClick()
        Assert.Equal("C", main.cmbNeighId.Text)
        Assert.Equal("Neighborhood C", main.txtDescription.Text)
        ' The combo items are sorted first because the test does not rely on their order.
        Assert.Equal({"A", "C"}, Program.Items(main).OrderBy(Function(id) id))
        Assert.Equal({"A", "C"}, Program.Ids("Neighborhoods"))
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheScreen()
        Program.Reset()
        Program.Store("A")
        Dim main = Program.Start()
        main.btnClear.PerformClick()
        Assert.Equal({"", "", "", "", ""}, {main.cmbNeighId.Text, main.txtCity.Text, main.txtDescription.Text, main.lblAppraiser.Text, main.lblLastMod.Text})
        Assert.False(main.btnDelete.Enabled Or main.btnUpdate.Enabled Or main.btnLoad.Enabled Or main.btnNext.Enabled)
        main.btnClose.PerformClick()
    End Sub

    <Fact>
    Public Sub BothTablesKeepTheirRowsPaired()
        Program.Reset()
        Program.Store("A", "B", "C")
        Dim main = Program.Start()
        main.cmbNeighId.Text = "A"
        ' Queues a Yes for the confirmation that Update raises, so A is rewritten in both tables
        ' before the delete.
        Program.Answer(DialogResult.Yes)
        main.btnUpdate.PerformClick()
        main.btnDelete.PerformClick()
        main.btnClose.PerformClick()
        ' The delete must remove A from both tables, leaving the same ids in each.
        Assert.Equal({"B", "C"}, Program.Ids("Neighborhoods"))
        Assert.Equal({"B", "C"}, Program.Ids("Neighborhoods2"))
    End Sub

    <Fact>
    Public Sub ValuesAreCutToTheirLengthsAndSecondTableTagsStoredThere()
        Program.Reset()
        ' A 40-character county is stored as 30 characters, the COUNTY column's length.
        Program.SetReportItem("FIELD_TEXT|County", New String("c"c, 40))
        Program.Store("A")
        Dim row = Program.Table("Neighborhoods").Rows.Find("A")
        Assert.Equal(New String("c"c, 30), row("COUNTY"))
        ' The market comment is kept only in the second table, under the same id.
        Assert.False(row.Table.Columns.Contains("MARKETCOMMENT"))
        Assert.Equal("Homes sell within three months.", Program.Table("Neighborhoods2").Rows.Find("A")("MARKETCOMMENT"))
    End Sub
End Class
