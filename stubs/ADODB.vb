' Stand-in for ADO (ADODB), which can't be had here: a Recordset keeps its rows in a DataTable,
' and Connection and Command hand on to SQLite through Mono.Data.Sqlite; the connection
' string's Data Source names the database file. Only the members the library calls, with ADO's
' numbers.
Imports System.Data.Common
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
        adStateConnecting = 2
        adStateExecuting = 4
        adStateFetching = 8
    End Enum

    Public Enum EditModeEnum
        adEditNone = 0
        adEditInProgress = 1
        adEditAdd = 2
        adEditDelete = 4
    End Enum

    Public Enum EventReasonEnum
        adRsnAddNew = 1
        adRsnDelete = 2
        adRsnUpdate = 3
        adRsnUndoUpdate = 4
        adRsnUndoAddNew = 5
        adRsnUndoDelete = 6
        adRsnRequery = 7
        adRsnResynch = 8
        adRsnClose = 9
        adRsnMove = 10
        adRsnFirstChange = 11
        adRsnMoveFirst = 12
        adRsnMoveNext = 13
        adRsnMovePrevious = 14
        adRsnMoveLast = 15
    End Enum

    Public Enum EventStatusEnum
        adStatusOK = 1
        adStatusErrorsOccurred = 2
        adStatusCantDeny = 3
        adStatusCancel = 4
        adStatusUnwantedEvent = 5
    End Enum

    Public Enum CursorOptionEnum
        adHoldRecords = &H100
        adMovePrevious = &H200
        adBookmark = &H2000
        adApproxPosition = &H4000
        adUpdateBatch = &H10000
        adResync = &H20000
        adNotify = &H40000
        adFind = &H80000
        adAddNew = &H1000400
        adDelete = &H1000800
        adUpdate = &H1008000
    End Enum

    Public Enum ConnectModeEnum
        adModeUnknown = 0
        adModeRead = 1
        adModeWrite = 2
        adModeReadWrite = 3
        adModeShareDenyRead = 4
        adModeShareDenyWrite = 8
        adModeShareExclusive = 12
        adModeShareDenyNone = 16
    End Enum

    Public Enum LockTypeEnum
        adLockUnspecified = -1
        adLockReadOnly = 1
        adLockPessimistic = 2
        adLockOptimistic = 3
        adLockBatchOptimistic = 4
    End Enum

    Public Enum CommandTypeEnum
        adCmdUnspecified = -1
        adCmdText = 1
        adCmdTable = 2
        adCmdStoredProc = 4
        adCmdUnknown = 8
        adCmdFile = 256
        adCmdTableDirect = 512
    End Enum

    Public Enum CursorTypeEnum
        adOpenUnspecified = -1
        adOpenForwardOnly = 0
        adOpenKeyset = 1
        adOpenDynamic = 2
        adOpenStatic = 3
    End Enum

    Public Enum CursorLocationEnum
        adUseNone = 1
        adUseServer = 2
        adUseClient = 3
    End Enum

    Public Enum ParameterDirectionEnum
        adParamUnknown = 0
        adParamInput = 1
        adParamOutput = 2
        adParamInputOutput = 3
        adParamReturnValue = 4
    End Enum

    ''' <summary>
    ''' A provider error, passed to the events that report one.
    ''' </summary>
    Public Class [Error]
        Public Property Number As Integer
        Public Property Description As String
    End Class

    Public Class Connection
        Private m_Connection As DbConnection

        Public Property ConnectionString As String = ""
        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property CommandTimeout As Integer = 30
        Public Property ConnectionTimeout As Integer = 15
        Public Property Mode As ConnectModeEnum = ConnectModeEnum.adModeUnknown

        Public ReadOnly Property State As Integer
            Get
                Return If(m_Connection Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        ''' <summary>
        ''' Opens the SQLite file that Data Source names; Provider and other OLE DB keys are dropped.
        ''' </summary>
        Public Sub Open(Optional ByVal ConnectionString As String = "", Optional ByVal UserID As String = "", Optional ByVal Password As String = "", Optional ByVal Options As Integer = -1)
            If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
            If m_Connection IsNot Nothing Then Err.Raise(3705, "ADODB.Connection", "Operation is not allowed when the object is open.")
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = Me.ConnectionString
            Dim dataSource As Object = Nothing
            ' Only the Data Source key is read, and a string without it raises 3706. Provider,
            ' UserID, Password, Options, Mode and the timeouts are ignored, whereas ADO hands them
            ' to the named OLE DB provider.
            If Not builder.TryGetValue("Data Source", dataSource) Then Err.Raise(3706, "ADODB.Connection", "Provider cannot be found. It may not be properly installed.")
            Dim conn As New SqliteConnection("Data Source=" & CStr(dataSource))
            conn.Open()
            m_Connection = conn
        End Sub

        Public Sub Close()
            If m_Connection Is Nothing Then Err.Raise(3704, "ADODB.Connection", "Operation is not allowed when the object is closed.")
            m_Connection.Dispose()
            m_Connection = Nothing
        End Sub

        ''' <summary>
        ''' Runs a statement; a query returns an open Recordset.
        ''' </summary>
        Public Function Execute(ByVal CommandText As String) As Recordset
            ' In this stub a statement that returns no rows still comes back as an open Recordset
            ' with no rows, while ADO returns a closed Recordset for it.
            Dim rs As New Recordset()
            rs.Open(CommandText, Me)
            Return rs
        End Function

        Friend Function CreateCommand(ByVal commandText As String) As DbCommand
            If m_Connection Is Nothing Then Err.Raise(3704, "ADODB.Connection", "Operation is not allowed when the object is closed.")
            Dim cmd As DbCommand = m_Connection.CreateCommand()
            cmd.CommandText = commandText
            cmd.CommandTimeout = CommandTimeout
            Return cmd
        End Function
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As Integer
        Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
        Public Property Size As Integer
        Public Property Precision As Byte
        Public Property NumericScale As Byte
        Public Property Value As Object
    End Class

    Public Class Parameters
        Inherits System.Collections.ObjectModel.Collection(Of Parameter)

        Public Sub Append(ByVal param As Parameter)
            Add(param)
        End Sub

        Default Public Overloads ReadOnly Property Item(ByVal nameOrIndex As Object) As Parameter
            Get
                ' A name that matches no parameter throws the InvalidOperationException of LINQ's
                ' First, not ADO's error 3265.
                If TypeOf nameOrIndex Is String Then Return Me.First(Function(p) String.Equals(p.Name, CStr(nameOrIndex), StringComparison.OrdinalIgnoreCase))
                Return Items(CInt(nameOrIndex))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A statement with parameters; each "?" in CommandText takes the next parameter's Value.
    ''' </summary>
    Public Class Command
        Private ReadOnly m_Parameters As New Parameters()

        Public Property Name As String
        Public Property CommandText As String
        Public Property CommandType As CommandTypeEnum = CommandTypeEnum.adCmdUnknown
        Public Property CommandTimeout As Integer = 30
        Public Property Prepared As Boolean
        Public Property ActiveConnection As Connection

        Public ReadOnly Property Parameters As Parameters
            Get
                Return m_Parameters
            End Get
        End Property

        Public Function CreateParameter(Optional ByVal Name As String = "", Optional ByVal Type As Integer = 0, Optional ByVal Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, Optional ByVal Size As Integer = 0, Optional ByVal Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        Friend Function CreateDbCommand() As DbCommand
            If ActiveConnection Is Nothing Then Err.Raise(3709, "ADODB.Command", "The connection cannot be used to perform this operation.")
            Dim text As String = CommandText
            If CommandType = CommandTypeEnum.adCmdTable OrElse CommandType = CommandTypeEnum.adCmdTableDirect Then text = "SELECT * FROM " & text
            ' This Command's own CommandTimeout is ignored in favour of the connection's.
            ' adCmdStoredProc text runs as plain SQL rather than as a procedure call, unlike ADO.
            Dim cmd As DbCommand = ActiveConnection.CreateCommand(text)
            For Each p As Parameter In m_Parameters
                Dim dbp As DbParameter = cmd.CreateParameter()
                ' Only each parameter's Value is bound, by position. Name, Type, Direction and
                ' Size are dropped, and output parameters get nothing back, unlike ADO.
                dbp.Value = If(p.Value, DBNull.Value)
                cmd.Parameters.Add(dbp)
            Next
            Return cmd
        End Function

        ''' <summary>
        ''' Runs the command; a query's rows come back in an open Recordset.
        ''' </summary>
        Public Function Execute() As Recordset
            Dim rs As New Recordset()
            rs.Open(Me)
            Return rs
        End Function
    End Class

    Public Class Field
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Column As DataColumn

        Friend Sub New(ByVal rs As Recordset, ByVal column As DataColumn)
            m_Recordset = rs
            m_Column = column
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Column.ColumnName
            End Get
        End Property

        Public ReadOnly Property Type As System.Type
            Get
                ' This property gives the column's .NET type, where ADO's Field.Type gives a
                ' DataTypeEnum number.
                Return m_Column.DataType
            End Get
        End Property

        Public Property Value As Object
            Get
                Return m_Recordset.CurrentRow()(m_Column)
            End Get
            Set(ByVal value As Object)
                m_Recordset.SetFieldValue(Me, m_Column, value)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly m_Recordset As Recordset

        Friend Sub New(ByVal rs As Recordset)
            m_Recordset = rs
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_Recordset.Table.Columns.Count
            End Get
        End Property

        ''' <summary>
        ''' A field by name or by position from 0; an unknown one raises error 3265.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                Dim column As DataColumn = Nothing
                If TypeOf index Is String Then
                    column = m_Recordset.Table.Columns(CStr(index))
                ElseIf CInt(index) >= 0 AndAlso CInt(index) < Count Then
                    column = m_Recordset.Table.Columns(CInt(index))
                End If
                If column Is Nothing Then Err.Raise(3265, "ADODB.Fields", "Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(m_Recordset, column)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Recordset.Table.Columns.Cast(Of DataColumn)().Select(Function(c) New Field(m_Recordset, c)).GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Rows in a DataTable with a current position. Changes reach the database on Update, and on
    ''' any move away from a changed row.
    ''' </summary>
    Public Class Recordset
        Private m_Table As DataTable
        Private m_Adapter As DbDataAdapter
        Private m_Position As Integer
        Private m_EditMode As EditModeEnum = EditModeEnum.adEditNone
        Private m_Source As Object
        Private m_ActiveConnection As Object

        Public Event EndOfRecordset(ByRef fMoreData As Boolean, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event FieldChangeComplete(ByVal cFields As Integer, ByVal Fields As Object, ByVal pError As [Error], ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event MoveComplete(ByVal adReason As EventReasonEnum, ByVal pError As [Error], ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event RecordChangeComplete(ByVal adReason As EventReasonEnum, ByVal cRecords As Integer, ByVal pError As [Error], ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event RecordsetChangeComplete(ByVal adReason As EventReasonEnum, ByVal pError As [Error], ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event WillChangeField(ByVal cFields As Integer, ByVal Fields As Object, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event WillChangeRecord(ByVal adReason As EventReasonEnum, ByVal cRecords As Integer, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event WillChangeRecordset(ByVal adReason As EventReasonEnum, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Public Event WillMove(ByVal adReason As EventReasonEnum, ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)

        Public Property CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer
        Public Property CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public Property LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly
        Public Property CacheSize As Integer = 1
        Public Property MaxRecords As Integer

        Friend ReadOnly Property Table As DataTable
            Get
                If m_Table Is Nothing Then Err.Raise(3704, "ADODB.Recordset", "Operation is not allowed when the object is closed.")
                Return m_Table
            End Get
        End Property

        Public ReadOnly Property State As Integer
            Get
                Return If(m_Table Is Nothing, ObjectStateEnum.adStateClosed, ObjectStateEnum.adStateOpen)
            End Get
        End Property

        Public Property Source As Object
            Get
                Return m_Source
            End Get
            Set(ByVal value As Object)
                m_Source = value
            End Set
        End Property

        Public Sub let_Source(ByVal value As String)
            m_Source = value
        End Sub

        Public Property ActiveConnection As Object
            Get
                Return m_ActiveConnection
            End Get
            Set(ByVal value As Object)
                m_ActiveConnection = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the connection from a connection string, as ADO does.
        ''' </summary>
        Public Sub let_ActiveConnection(ByVal value As String)
            Dim conn As New Connection()
            conn.Open(value)
            m_ActiveConnection = conn
        End Sub

        Public ReadOnly Property BOF As Boolean
            Get
                Return Table.Rows.Count = 0 OrElse m_Position < 0
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return Table.Rows.Count = 0 OrElse m_Position >= Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property EditMode As EditModeEnum
            Get
                Return m_EditMode
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' The count covers every loaded row whatever the CursorType, where ADO gives -1
                ' for a forward-only cursor.
                Return Table.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' The current row's position, from 1; setting it moves there.
        ''' </summary>
        Public Property Bookmark As Object
            Get
                CurrentRow()
                Return m_Position + 1
            End Get
            Set(ByVal value As Object)
                MoveTo(CInt(value) - 1, EventReasonEnum.adRsnMove)
            End Set
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Public Function Supports(ByVal CursorOptions As CursorOptionEnum) As Boolean
            ' CursorType is not consulted, so a forward-only recordset reports adMovePrevious and
            ' adBookmark as supported, which ADO does not.
            If LockType = LockTypeEnum.adLockReadOnly AndAlso (CursorOptions And (CursorOptionEnum.adAddNew Or CursorOptionEnum.adUpdate Or CursorOptionEnum.adDelete)) = CursorOptions Then Return False
            Return True
        End Function

        Friend Function CurrentRow() As DataRow
            If BOF OrElse EOF Then Err.Raise(3021, "ADODB.Recordset", "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return Table.Rows(m_Position)
        End Function

        ''' <summary>
        ''' Opens the rows of a query, a table name or a Command, over a Connection or a connection string.
        ''' </summary>
        Public Sub Open(Optional ByVal Source As Object = Nothing, Optional ByVal ActiveConnection As Object = Nothing, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As Integer = -1)
            If m_Table IsNot Nothing Then Err.Raise(3705, "ADODB.Recordset", "Operation is not allowed when the object is open.")
            If Source IsNot Nothing Then m_Source = Source
            If TypeOf ActiveConnection Is String Then
                let_ActiveConnection(CStr(ActiveConnection))
            ElseIf ActiveConnection IsNot Nothing Then
                m_ActiveConnection = ActiveConnection
            End If
            If CursorType <> CursorTypeEnum.adOpenUnspecified Then Me.CursorType = CursorType
            If LockType <> LockTypeEnum.adLockUnspecified Then Me.LockType = LockType

            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            ' Setting adStatusCancel here is ignored, as it also is in the WillChangeRecord of
            ' AddNew and Update, where ADO would cancel the operation. Only WillMove and
            ' WillChangeField honour it.
            RaiseEvent WillChangeRecordset(EventReasonEnum.adRsnRequery, status, Me)
            Dim cmd As DbCommand
            Dim adoCommand As Command = TryCast(m_Source, Command)
            If adoCommand IsNot Nothing Then
                If adoCommand.ActiveConnection Is Nothing Then adoCommand.ActiveConnection = TryCast(m_ActiveConnection, Connection)
                m_ActiveConnection = adoCommand.ActiveConnection
                cmd = adoCommand.CreateDbCommand()
            Else
                Dim conn As Connection = TryCast(m_ActiveConnection, Connection)
                If conn Is Nothing Then Err.Raise(3709, "ADODB.Recordset", "The connection cannot be used to perform this operation.")
                Dim text As String = CStr(m_Source).Trim()
                ' A source without a space is taken as a table name whatever Options says.
                ' Options, CursorLocation and CacheSize are ignored, and every row is read into
                ' memory at once.
                If Not text.Contains(" ") Then text = "SELECT * FROM " & text
                cmd = conn.CreateCommand(text)
            End If
            Dim table As New DataTable()
            m_Adapter = New SqliteDataAdapter(CType(cmd, SqliteCommand))
            Dim builder As New SqliteCommandBuilder(CType(m_Adapter, SqliteDataAdapter))
            m_Adapter.Fill(table)
            If MaxRecords > 0 Then
                Do While table.Rows.Count > MaxRecords
                    table.Rows.RemoveAt(table.Rows.Count - 1)
                Loop
                table.AcceptChanges()
            End If
            m_Table = table
            m_Position = 0
            m_EditMode = EditModeEnum.adEditNone
            RaiseEvent RecordsetChangeComplete(EventReasonEnum.adRsnRequery, Nothing, status, Me)
            RaiseEvent MoveComplete(EventReasonEnum.adRsnMove, Nothing, status, Me)
        End Sub

        Public Sub Close()
            If m_Table Is Nothing Then Err.Raise(3704, "ADODB.Recordset", "Operation is not allowed when the object is closed.")
            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            RaiseEvent WillChangeRecordset(EventReasonEnum.adRsnClose, status, Me)
            ' Pending edits are dropped without an error, whereas ADO refuses to close a recordset
            ' while an edit is in progress.
            m_Table = Nothing
            m_Adapter = Nothing
            m_EditMode = EditModeEnum.adEditNone
            RaiseEvent RecordsetChangeComplete(EventReasonEnum.adRsnClose, Nothing, status, Me)
        End Sub

        ''' <summary>
        ''' Moves to a row: WillMove first, then the pending changes are saved, then MoveComplete.
        ''' Moving before the first row gives BOF and past the last gives EOF.
        ''' </summary>
        Private Sub MoveTo(ByVal position As Integer, ByVal reason As EventReasonEnum)
            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            RaiseEvent WillMove(reason, status, Me)
            If status = EventStatusEnum.adStatusCancel Then Return
            If m_EditMode <> EditModeEnum.adEditNone Then Update()
            m_Position = Math.Max(-1, Math.Min(position, Table.Rows.Count))
            If m_Position >= Table.Rows.Count Then
                Dim moreData As Boolean = False
                RaiseEvent EndOfRecordset(moreData, status, Me)
            End If
            RaiseEvent MoveComplete(reason, Nothing, status, Me)
        End Sub

        Public Sub MoveFirst()
            MoveTo(0, EventReasonEnum.adRsnMoveFirst)
        End Sub

        Public Sub MoveLast()
            MoveTo(Table.Rows.Count - 1, EventReasonEnum.adRsnMoveLast)
        End Sub

        Public Sub MoveNext()
            If EOF Then Err.Raise(3021, "ADODB.Recordset", "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            MoveTo(m_Position + 1, EventReasonEnum.adRsnMoveNext)
        End Sub

        Public Sub MovePrevious()
            If BOF Then Err.Raise(3021, "ADODB.Recordset", "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            MoveTo(m_Position - 1, EventReasonEnum.adRsnMovePrevious)
        End Sub

        Public Sub Move(ByVal NumRecords As Integer, Optional ByVal Start As Object = Nothing)
            ' Start is ignored, so the move always counts from the current row. ADO can count from
            ' a bookmark instead.
            MoveTo(m_Position + NumRecords, EventReasonEnum.adRsnMove)
        End Sub

        ''' <summary>
        ''' Adds an empty row at the end and makes it current; Update saves it.
        ''' </summary>
        Public Sub AddNew()
            ' LockType is not checked here, so a read-only recordset accepts AddNew, where ADO
            ' raises error 3251.
            If m_EditMode <> EditModeEnum.adEditNone Then Update()
            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            RaiseEvent WillChangeRecord(EventReasonEnum.adRsnAddNew, 1, status, Me)
            Table.Rows.Add(Table.NewRow())
            m_Position = Table.Rows.Count - 1
            m_EditMode = EditModeEnum.adEditAdd
            RaiseEvent RecordChangeComplete(EventReasonEnum.adRsnAddNew, 1, Nothing, status, Me)
            RaiseEvent MoveComplete(EventReasonEnum.adRsnMove, Nothing, status, Me)
        End Sub

        Friend Sub SetFieldValue(ByVal fld As Field, ByVal column As DataColumn, ByVal value As Object)
            If LockType = LockTypeEnum.adLockReadOnly Then Err.Raise(3251, "ADODB.Recordset", "Current Recordset does not support updating.")
            Dim row As DataRow = CurrentRow()
            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            RaiseEvent WillChangeField(1, New Field() {fld}, status, Me)
            If status = EventStatusEnum.adStatusCancel Then Return
            If m_EditMode = EditModeEnum.adEditNone Then m_EditMode = EditModeEnum.adEditInProgress
            row(column) = If(value, DBNull.Value)
            RaiseEvent FieldChangeComplete(1, New Field() {fld}, Nothing, status, Me)
        End Sub

        ''' <summary>
        ''' Saves the current row's changes to the database.
        ''' </summary>
        Public Sub Update()
            If m_EditMode = EditModeEnum.adEditNone Then Return
            Dim reason As EventReasonEnum = If(m_EditMode = EditModeEnum.adEditAdd, EventReasonEnum.adRsnAddNew, EventReasonEnum.adRsnUpdate)
            Dim status As EventStatusEnum = EventStatusEnum.adStatusOK
            RaiseEvent WillChangeRecord(reason, 1, status, Me)
            m_Adapter.Update(Table)
            m_EditMode = EditModeEnum.adEditNone
            RaiseEvent RecordChangeComplete(reason, 1, Nothing, status, Me)
        End Sub

        ''' <summary>
        ''' Drops the current row's changes; a row being added goes away.
        ''' </summary>
        Public Sub CancelUpdate()
            If m_EditMode = EditModeEnum.adEditNone Then Return
            Table.Rows(m_Position).RejectChanges()
            ' RejectChanges removes an added row, so the position ends at the new row count, which
            ' is EOF. ADO instead returns to the row that was current before AddNew.
            If m_EditMode = EditModeEnum.adEditAdd Then m_Position = Math.Min(m_Position, Table.Rows.Count)
            m_EditMode = EditModeEnum.adEditNone
        End Sub

    End Class

End Namespace
