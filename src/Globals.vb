Option Explicit On

Public Module Globals

    ' The appraisal program's name, as messages and their titles show it.
    Public Const AppraisalApp As String = "TRA"

    ' Folder of the database and the log; it ends with "\".
    Public DataFolder As String
    ' The appraisal program's settings.
    Public szTraIni As String
    Public errLog As Logger
    Public myData As NeighDatabase

    Public Sub InitGlobals()
        Dim szAppFolder As String = MyUtil.AddDirSep(My.Application.Info.DirectoryPath)

        szTraIni = MyUtil.AddDirSep(MyUtil.GetWindowsDir()) & "TRA.INI"
        ' The data folder is not the application folder: ConvertDatabase copies the application
        ' folder's empty database over the data folder's. A first start gets that empty one.
        DataFolder = szAppFolder & "Data\"
        System.IO.Directory.CreateDirectory(DataFolder)
        If Not System.IO.File.Exists(DataFolder & "Neighborhoods.mdb") Then
            System.IO.File.Copy(szAppFolder & "Neighborhoods.mdb", DataFolder & "Neighborhoods.mdb")
        End If
        errLog = New Logger(DataFolder & "Neigh.Log")
    End Sub

End Module
