' Stand-in for RDO, which works over ODBC that isn't here: a connection opens the SQLite file
' that its Connect string (Data Source, Database or DBQ) or its data source name gives, and a
' resultset hands on to the ADODB stand-in's Recordset. Changes need Edit or AddNew first and
' reach the file on Update (see EditingCursor.vb).
Imports System.Data.Common

Namespace RDO

    Public Enum CursorDriverConstants
        rdUseIfNeeded = 0
        rdUseOdbc = 1
        rdUseServer = 2
        rdUseClientBatch = 3
        rdUseNone = 4
    End Enum

    Public Enum LockTypeConstants
        rdConcurReadOnly = 1
        rdConcurLock = 2
        rdConcurRowVer = 3
        rdConcurValues = 4
        rdConcurBatch = 5
    End Enum

    Public Class rdoEngine
        Private Shared ReadOnly m_Environments As New rdoEnvironments()

        Public Property rdoDefaultCursorDriver As CursorDriverConstants
        Public Property rdoDefaultErrorThreshold As Integer
        Public Property rdoDefaultLoginTimeout As Integer = 15

        Public ReadOnly Property rdoVersion As String
            Get
                Return "2.0"
            End Get
        End Property

        Public ReadOnly Property rdoEnvironments As rdoEnvironments
            Get
                Return m_Environments
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The engine's environments; the default one, 0, always exists.
    ''' </summary>
    Public Class rdoEnvironments
        Private ReadOnly m_Items As New List(Of rdoEnvironment) From {New rdoEnvironment()}

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As rdoEnvironment
            Get
                Return m_Items(index)
            End Get
        End Property
    End Class

    Public Interface _rdoEnvironment
        Function OpenConnection(ByVal dsName As String, Optional ByVal Prompt As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing, Optional ByVal Options As Object = Nothing) As rdoConnection
        Sub BeginTrans()
        Sub CommitTrans()
        Sub RollbackTrans()
    End Interface

    Public Class rdoEnvironment
        Implements _rdoEnvironment

        Private ReadOnly m_Connections As New rdoConnections()

        Public Property CursorDriver As CursorDriverConstants
        Public Property LoginTimeout As Integer
        Public Property UserName As String
        Public Property Password As String

        Public ReadOnly Property rdoConnections As rdoConnections
            Get
                Return m_Connections
            End Get
        End Property

        ''' <summary>
        ''' Prompt and Options are ignored, and no dialog is ever shown. The environment's
        ''' LoginTimeout, UserName and Password play no part. In RDO, Prompt decides whether the
        ''' ODBC driver asks for missing connection details.
        ''' </summary>
        Public Function OpenConnection(ByVal dsName As String, Optional ByVal Prompt As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing, Optional ByVal Options As Object = Nothing) As rdoConnection Implements _rdoEnvironment.OpenConnection
            Dim file As String = dsName
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = If(TryCast(Connect, String), "")
            For Each key As String In {"Data Source", "Database", "DBQ"}
                Dim value As Object = Nothing
                If builder.TryGetValue(key, value) Then file = CStr(value)
            Next
            If String.IsNullOrEmpty(file) OrElse Not IO.File.Exists(file) Then Err.Raise(40002, "RDO", "IM002: [Microsoft][ODBC Driver Manager] Data source name not found and no default driver specified")
            Dim conn As New ADODB.Connection()
            conn.Open("Data Source=" & file)
            Dim rdoConn As New rdoConnection(conn, TypeOf [ReadOnly] Is Boolean AndAlso CBool([ReadOnly]))
            m_Connections.Add(rdoConn)
            Return rdoConn
        End Function

        Public Sub BeginTrans() Implements _rdoEnvironment.BeginTrans
            RunOnConnections("BEGIN")
        End Sub

        Public Sub CommitTrans() Implements _rdoEnvironment.CommitTrans
            RunOnConnections("COMMIT")
        End Sub

        Public Sub RollbackTrans() Implements _rdoEnvironment.RollbackTrans
            RunOnConnections("ROLLBACK")
        End Sub

        Private Sub RunOnConnections(ByVal statement As String)
            For Each conn As rdoConnection In m_Connections
                conn.Execute(statement)
            Next
        End Sub

        Public Sub Close()
            For Each conn As rdoConnection In m_Connections.ToList()
                conn.Close()
            Next
            m_Connections.Clear()
        End Sub
    End Class

    Public Class rdoConnections
        Inherits List(Of rdoConnection)

        Default Public Shadows ReadOnly Property Item(ByVal index As Integer) As rdoConnection
            Get
                Return MyBase.Item(index)
            End Get
        End Property
    End Class

    Public Interface _rdoConnection
        Property QueryTimeout As Integer
    End Interface

    Public Class rdoConnection
        Implements _rdoConnection

        Private ReadOnly m_Connection As ADODB.Connection
        Private ReadOnly m_ReadOnly As Boolean

        Friend Sub New(ByVal connection As ADODB.Connection, ByVal [readOnly] As Boolean)
            m_Connection = connection
            m_ReadOnly = [readOnly]
        End Sub

        ''' <summary>
        ''' This is kept but never applied to a command here. In RDO it is the number of seconds a
        ''' query may run before it is given up.
        ''' </summary>
        Public Property QueryTimeout As Integer = 30 Implements _rdoConnection.QueryTimeout
        Public Property LogMessages As String

        Friend ReadOnly Property Connection As ADODB.Connection
            Get
                Return m_Connection
            End Get
        End Property

        Friend ReadOnly Property [ReadOnly] As Boolean
            Get
                Return m_ReadOnly
            End Get
        End Property

        Public Function CreateQuery(ByVal name As String, ByVal sqlString As String) As rdoQuery
            Return New rdoQuery(Me, name, sqlString)
        End Function

        Friend Sub Execute(ByVal statement As String)
            Using cmd As DbCommand = m_Connection.CreateCommand(statement)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If m_Connection.State <> ADODB.ObjectStateEnum.adStateClosed Then m_Connection.Close()
        End Sub
    End Class

    Public Class rdoPreparedStatement
        Private ReadOnly m_Connection As rdoConnection
        Private ReadOnly m_Name As String

        Public Property SQL As String
        Public Property LockType As LockTypeConstants = LockTypeConstants.rdConcurReadOnly
        Public Property MaxRows As Integer
        ''' <summary>
        ''' KeysetSize and RowsetSize are only stored, and nothing here reads them. In RDO they
        ''' shape the cursor.
        ''' </summary>
        Public Property KeysetSize As Integer
        Public Property RowsetSize As Integer = 100

        Friend Sub New(ByVal connection As rdoConnection, ByVal name As String, ByVal sqlString As String)
            m_Connection = connection
            m_Name = name
            SQL = sqlString
        End Sub

        ''' <summary>
        ''' Runs the query; its rows can be changed unless the lock type or the connection is read-only.
        ''' </summary>
        Public Function OpenResultset(Optional ByVal Type As Object = Nothing, Optional ByVal LockType As Object = Nothing, Optional ByVal Options As Object = Nothing) As rdoResultset
            ' Type and Options are ignored, so every resultset is a static cursor whatever type is
            ' asked for. In RDO, Type chooses forward-only, keyset, dynamic or static.
            Dim lock As LockTypeConstants = If(LockType Is Nothing, Me.LockType, CType(CInt(LockType), LockTypeConstants))
            Dim rs As New ADODB.Recordset()
            rs.MaxRecords = MaxRows
            rs.Open(SQL, m_Connection.Connection, ADODB.CursorTypeEnum.adOpenStatic, If(lock = LockTypeConstants.rdConcurReadOnly OrElse m_Connection.ReadOnly, ADODB.LockTypeEnum.adLockReadOnly, ADODB.LockTypeEnum.adLockOptimistic))
            Return New rdoResultset(rs)
        End Function
    End Class

    Public Class rdoQuery
        Inherits rdoPreparedStatement

        Friend Sub New(ByVal connection As rdoConnection, ByVal name As String, ByVal sqlString As String)
            MyBase.New(connection, name, sqlString)
        End Sub
    End Class

    Public Class rdoColumn
        Inherits ADODB.CursorColumn

        Friend Sub New(ByVal rs As rdoResultset, ByVal name As String)
            MyBase.New(rs, name)
        End Sub
    End Class

    Public Class rdoColumns
        Private ReadOnly m_Resultset As rdoResultset

        Friend Sub New(ByVal rs As rdoResultset)
            m_Resultset = rs
        End Sub

        ''' <summary>
        ''' A column by name; an unknown name raises error 40002.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As rdoColumn
            Get
                ' Only a name is accepted here. RDO's rdoColumns also takes an ordinal position.
                Return New rdoColumn(m_Resultset, m_Resultset.FieldName(name))
            End Get
        End Property
    End Class

    Public Interface _rdoResultset
        Sub MoveLast(Optional ByVal Options As Object = Nothing)
    End Interface

    ''' <summary>
    ''' Changes need Edit or AddNew and Update; both mistakes raise error 40060.
    ''' </summary>
    Public Class rdoResultset
        Inherits ADODB.EditingCursor
        Implements _rdoResultset

        ''' <summary>
        ''' BatchSize, UpdateCriteria and UpdateOperation are only stored and change nothing here.
        ''' </summary>
        Public Property BatchSize As Integer = 15
        Public Property UpdateCriteria As Short
        Public Property UpdateOperation As Short

        Friend Sub New(ByVal inner As ADODB.Recordset)
            MyBase.New(inner, "RDO", 40060, 40060, 40002)
        End Sub

        Public ReadOnly Property EditMode As Integer
            Get
                Return EditState
            End Get
        End Property

        ''' <summary>
        ''' Batch updates aren't kept apart here, so no row ever collides.
        ''' </summary>
        Public ReadOnly Property BatchCollisionCount As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property BatchCollisionRows As Object
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property rdoColumns As rdoColumns
            Get
                Return New rdoColumns(Me)
            End Get
        End Property

        Public Overrides Sub MoveLast(Optional ByVal Options As Object = Nothing) Implements _rdoResultset.MoveLast
            MyBase.MoveLast(Options)
        End Sub

        ''' <summary>
        ''' Drops the change in progress.
        ''' </summary>
        Public Sub Cancel()
            ' Cancel abandons the edit here, as CancelUpdate would. RDO's Cancel stops an
            ' asynchronous query or drops pending results.
            If EditState <> 0 Then Inner.CancelUpdate()
            EditState = 0
        End Sub
    End Class

End Namespace
