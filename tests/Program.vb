Imports System.Data
Imports System.IO
Imports System.Reflection

''' <summary>
''' Runs the program as a user starts it: the stand-ins' folder as WINDIR, a copy of the sample
''' report as the open report (CLASSTRA), a new data folder; and answers its message boxes.
''' </summary>
Friend Module Program
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly Report As String = Path.Combine(Folder, "Report.test.txt")
    Public ReadOnly DataFolder As String = Path.Combine(Folder, "Data")
    ''' <summary>The texts of the message boxes shown since Reset, in order.</summary>
    Public Messages As New List(Of String)
    Private Answers As New Queue(Of DialogResult)
    <ThreadStatic> Private Clicker As Timer

    ''' <summary>No window open, a new data folder holding only the empty database, and a new open report.</summary>
    Public Sub Reset()
        ' A test that failed may have left its windows open.
        For Each window As Form In Application.OpenForms.Cast(Of Form).ToList()
            window.Dispose()
        Next
        If Directory.Exists(DataFolder) Then Directory.Delete(DataFolder, True)
        Directory.CreateDirectory(DataFolder)
        File.Copy(Path.Combine(Folder, "Neighborhoods.mdb"), Path.Combine(DataFolder, "Neighborhoods.mdb"))
        File.Copy(Path.Combine(Folder, "Windows", "Report.txt"), Report, True)
        Environment.SetEnvironmentVariable("WINDIR", Path.Combine(Folder, "Windows"))
        Environment.SetEnvironmentVariable("CLASSTRA", Report)
        Messages.Clear()
        Answers.Clear()
        If Clicker Is Nothing Then
            Clicker = New Timer With {.Interval = 50}
            AddHandler Clicker.Tick, AddressOf AnswerMessageBoxes
            Clicker.Start()
        End If
    End Sub

    ''' <summary>The answers to give to the next message boxes; an unexpected one gets OK.</summary>
    Public Sub Answer(ParamArray Results() As DialogResult)
        For Each result As DialogResult In Results
            Answers.Enqueue(result)
        Next
    End Sub

    Private Sub AnswerMessageBoxes(sender As Object, e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().Name = "MessageBoxForm" AndAlso box.Visible Then
                Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub

    ''' <summary>Shows the main form, as the program's start does, and lets it load.</summary>
    Public Function Start() As frmMain
        Dim main As frmMain = Global.NeighborhoodDatabase.My.MyProject.Forms.frmMain
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    ''' <summary>Stores each Id through the program's Insert, with the open report's fields and
    ''' the description "Neighborhood Id"; the report then holds the last Id.</summary>
    Public Sub Store(ParamArray Ids() As String)
        Dim main As frmMain = Start()
        For Each id As String In Ids
            main.cmbNeighId.Text = id
            main.txtDescription.Text = "Neighborhood " & id
            main.btnInsert.PerformClick()
        Next
        main.btnClose.PerformClick()
        Messages.Clear()
    End Sub

    Public Function ReportItem(Item As String, Optional Topic As String = "Sample") As String
        Return New Sfrep.Lib.Deprecated.ManagedIniReader(Report).GetValue(Topic, Item)
    End Function

    Public Sub SetReportItem(Item As String, Value As String, Optional Topic As String = "Sample")
        Using tra As New Sfrep.Lib.Tra.TraOleNet.TraOleWrapper With {.Topic = Topic}
            tra.Poke(Item, Value)
        End Using
    End Sub

    ''' <summary>A table of the data folder's database as its file holds it now.</summary>
    Public Function Table(Name As String) As DataTable
        Dim data As New DataSet()
        data.ReadXml(Path.Combine(DataFolder, "Neighborhoods.mdb"), XmlReadMode.ReadSchema)
        Return data.Tables(Name)
    End Function

    Public Function Ids(Name As String) As String()
        Return Table(Name).Rows.Cast(Of DataRow).Select(Function(row) CStr(row("NeighborhoodName"))).OrderBy(Function(id) id).ToArray()
    End Function

    Public Function Items(main As frmMain) As String()
        Return main.cmbNeighId.Items.Cast(Of String).ToArray()
    End Function
End Module
