' Stand-in for ADO (ADODB) over a Jet database, which cannot be had outside Windows. It holds only
' the members that NeighDatabase calls. The database is a System.Data.DataSet kept as XML with its
' schema in the file that the connection string's "Data Source=" names.
Imports System.Data

Public Enum ObjectStateEnum
    adStateClosed = 0
    adStateOpen = 1
End Enum

Public Enum CursorLocationEnum
    adUseServer = 2
    adUseClient = 3
End Enum

Public Enum CursorTypeEnum
    adOpenKeyset = 1
End Enum

Public Enum LockTypeEnum
    adLockOptimistic = 3
End Enum

Public Enum CommandTypeEnum
    adCmdTableDirect = 512
End Enum

Public Enum SeekEnum
    adSeekAfterEQ = 4
End Enum

Public Enum AffectEnum
    adAffectCurrent = 1
End Enum

Public Class Connection
    Public ConnectionString As String = ""
    Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
    Friend Data As DataSet
    Private szFile As String

    Public ReadOnly Property State() As ObjectStateEnum
        Get
            Return If(Data Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
        End Get
    End Property

    Public Sub Open()
        Dim match = Text.RegularExpressions.Regex.Match(ConnectionString, "Data Source=([^;]*)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        szFile = match.Groups(1).Value
        ' Like Jet, a database file that is not there cannot be opened.
        If Not IO.File.Exists(szFile) Then Throw New IO.FileNotFoundException("Could not find file '" & szFile & "'.", szFile)
        Data = New DataSet()
        Data.ReadXml(szFile, XmlReadMode.ReadSchema)
    End Sub

    Friend Sub Save()
        Data.WriteXml(szFile, XmlWriteMode.WriteSchema)
    End Sub

    Public Sub Close()
        Data = Nothing
    End Sub
End Class

''' <summary>
''' A table-direct recordset: its rows are walked in the order of the Index column, compared
''' without case. Position -1 is BOF and Rows.Count is EOF; moving past them throws, as in ADO.
''' </summary>
Public Class Recordset
    Public ActiveConnection As Connection
    Public CursorType As CursorTypeEnum
    Public CursorLocation As CursorLocationEnum
    Public LockType As LockTypeEnum
    Public Index As String = ""
    Private Table As DataTable
    Private Rows As New List(Of DataRow)
    Private Position As Integer
    Private NewRow As DataRow
    ' Set by Delete: the row now at Position is the one after the deleted row.
    Private bDeleted As Boolean

    Public Sub Open(ByVal Source As Object, Optional ByVal Connection As Object = Nothing, Optional ByVal Cursor As CursorTypeEnum = CursorTypeEnum.adOpenKeyset,
                    Optional ByVal Lock As LockTypeEnum = LockTypeEnum.adLockOptimistic, Optional ByVal Options As CommandTypeEnum = CommandTypeEnum.adCmdTableDirect)
        Table = ActiveConnection.Data.Tables(CStr(Source))
        If Table Is Nothing Then Throw New ArgumentException("The table '" & CStr(Source) & "' does not exist.")
        Sort()
        Position = 0
    End Sub

    Private Function Key(ByVal row As DataRow) As String
        Return row(Index).ToString()
    End Function

    Private Sub Sort()
        Rows = Table.Rows.Cast(Of DataRow)().OrderBy(Function(row) Key(row), StringComparer.OrdinalIgnoreCase).ToList()
    End Sub

    Public ReadOnly Property RecordCount() As Integer
        Get
            Return Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF() As Boolean
        Get
            Return Position < 0 OrElse Rows.Count = 0
        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean
        Get
            Return Position >= Rows.Count
        End Get
    End Property

    Private Sub MoveTo(ByVal NewPosition As Integer)
        If NewPosition < -1 OrElse NewPosition > Rows.Count Then
            Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
        End If
        NewRow = Nothing
        bDeleted = False
        Position = NewPosition
    End Sub

    Public Sub MoveFirst()
        MoveTo(0)
    End Sub

    Public Sub MoveLast()
        MoveTo(Rows.Count - 1)
    End Sub

    Public Sub MoveNext()
        MoveTo(If(bDeleted, Position, Position + 1))
    End Sub

    Public Sub MovePrevious()
        MoveTo(Position - 1)
    End Sub

    Public Sub Seek(ByVal KeyValues As Object, ByVal SeekOption As SeekEnum)
        Dim found As Integer = Rows.FindIndex(Function(row) String.Compare(Key(row), CStr(KeyValues), StringComparison.OrdinalIgnoreCase) >= 0)
        MoveTo(If(found < 0, Rows.Count, found))
    End Sub

    Public Sub AddNew()
        NewRow = Table.NewRow()
    End Sub

    ''' <summary>
    ''' Stores a new row or the changes to the current one, writes the file and leaves that row
    ''' current in its place in the index order.
    ''' </summary>
    Public Sub Update()
        Dim row As DataRow = Current
        If NewRow IsNot Nothing Then Table.Rows.Add(NewRow)
        NewRow = Nothing
        ActiveConnection.Save()
        Sort()
        Position = Rows.IndexOf(row)
    End Sub

    Public Sub Delete(ByVal AffectRecords As AffectEnum)
        Table.Rows.Remove(Current)
        ActiveConnection.Save()
        Sort()
        bDeleted = True
    End Sub

    Friend ReadOnly Property Current() As DataRow
        Get
            If NewRow IsNot Nothing Then Return NewRow
            If BOF OrElse EOF OrElse bDeleted Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            Return Rows(Position)
        End Get
    End Property

    Public ReadOnly Property Fields() As Fields
        Get
            Return New Fields(Me, Table)
        End Get
    End Property

    Public Sub Close()
        Table = Nothing
        Rows.Clear()
    End Sub
End Class

Public Class Fields
    Private Records As Recordset
    Private Table As DataTable

    Friend Sub New(ByVal Owner As Recordset, ByVal OwnerTable As DataTable)
        Records = Owner
        Table = OwnerTable
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Table.Columns.Count
        End Get
    End Property

    ''' <summary>The column is found without case; a missing one throws.</summary>
    Default Public ReadOnly Property Item(ByVal Name As Object) As Field
        Get
            Dim column As DataColumn = Table.Columns(CStr(Name))
            If column Is Nothing Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & CStr(Name))
            Return New Field(Records, column)
        End Get
    End Property
End Class

Public Class Field
    Private Records As Recordset
    Private Column As DataColumn

    Friend Sub New(ByVal Owner As Recordset, ByVal FieldColumn As DataColumn)
        Records = Owner
        Column = FieldColumn
    End Sub

    ''' <summary>DBNull where the row holds nothing.</summary>
    Public Property Value() As Object
        Get
            Return Records.Current(Column)
        End Get
        Set(ByVal value As Object)
            Records.Current(Column) = value
        End Set
    End Property
End Class
