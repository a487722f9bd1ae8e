Option Explicit On
Imports System.IO

''' <summary>
''' Converts the neighborhood files of earlier versions into the database.
''' </summary>
Public Module Convert

    ''' <summary>
    ''' Only while the database is empty, reads DataFolder's Neigh.dat (records with their form
    ''' names) and, for each form in [OldFields], its file of the oldest layout, &lt;form&gt;.dat.
    ''' Of each Id the greatest record (CompareTo: date, then how complete the form is) is stored.
    ''' </summary>
    Public Sub ConvertAll(ByVal RecordCount As Integer)
        ' The forms of the files found; "" stands for Neigh.dat.
        Dim szForms As New List(Of String)
        Dim recs As New List(Of NeighborhoodRecord)
        Dim rec As NeighborhoodRecord

        If RecordCount > 0 Then Exit Sub

        If File.Exists(DataFolder & "Neigh.dat") Then szForms.Add("")
        For Each szForm As String In Split(MyUtil.NeighProfileKeys("OldFields"), vbNullChar)
            If szForm <> "" AndAlso File.Exists(DataFolder & szForm & ".dat") Then szForms.Add(szForm)
        Next
        If szForms.Count = 0 Then Exit Sub

        Status.Show()
        Status.InitializeBar(szForms.Count)
        Status.SetPhase("Reading Old Neighborhood Files")
        For Each szForm As String In szForms
            Dim szFile As String = If(szForm = "", "Neigh", szForm) & ".dat"
            Status.SetTask(szFile)
            rec = New NeighborhoodRecord()
            If szForm = "" Then
                Using inFile As New FileStream(DataFolder & szFile, FileMode.Open, FileAccess.Read)
                    Do While rec.Read(inFile, True)
                        recs.Add(rec)
                        rec = New NeighborhoodRecord()
                    Loop
                End Using
            Else
                Dim inData() As Byte = File.ReadAllBytes(DataFolder & szFile)
                Dim position As Integer = 0
                Do While rec.ReadAndConvert(inData, position, szForm)
                    rec.FormName = szForm
                    recs.Add(rec)
                    rec = New NeighborhoodRecord()
                Loop
            End If
            Status.Increment()
        Next

        Status.SetPhase("Storing Neighborhoods")
        Status.SetTask("")
        recs.Sort()
        For Ndx As Integer = 0 To recs.Count - 1
            ' The list is sorted, so the last record of an Id is its greatest.
            If Ndx = recs.Count - 1 OrElse StrComp(recs(Ndx).Id, recs(Ndx + 1).Id, CompareMethod.Text) <> 0 Then
                myData.Insert(recs(Ndx), True)
            End If
        Next
        Status.Hide()
    End Sub

End Module
