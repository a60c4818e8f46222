' Stand-in for DAO, whose database engine can't be had here: a Database is a SQLite file, and a
' Recordset hands on to the ADODB stand-in's Recordset (see EditingCursor.vb). Changes need Edit
' or AddNew first and reach the file on Update; a move without Update drops them, as in DAO.
Namespace DAO

    Public Enum EditModeEnum
        dbEditNone = 0
        dbEditInProgress = 1
        dbEditAdd = 2
    End Enum

    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
        dbOpenDynamic = 16
    End Enum

    Public Class DBEngine
        Public Property DefaultUser As String = "admin"
        Public Property DefaultPassword As String = ""

        ''' <summary>
        ''' Opens the database file; Options and Connect are not used by SQLite.
        ''' </summary>
        Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Connect As Object = Nothing) As Database
            If Not IO.File.Exists(Name) Then Err.Raise(3024, "DAO.DBEngine", "Could not find file '" & Name & "'.")
            Dim conn As New ADODB.Connection()
            conn.Open("Data Source=" & Name)
            Return New Database(conn, TypeOf [ReadOnly] Is Boolean AndAlso CBool([ReadOnly]))
        End Function
    End Class

    Public Class Database
        Private ReadOnly m_Connection As ADODB.Connection
        Private ReadOnly m_ReadOnly As Boolean

        Friend Sub New(ByVal connection As ADODB.Connection, ByVal [readOnly] As Boolean)
            m_Connection = connection
            m_ReadOnly = [readOnly]
        End Sub

        Public ReadOnly Property Updatable As Boolean
            Get
                Return Not m_ReadOnly
            End Get
        End Property

        ''' <summary>
        ''' The rows of a table name or a query; a snapshot and a read-only database can't be changed.
        ''' </summary>
        Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing, Optional ByVal Options As Object = Nothing, Optional ByVal LockEdit As Object = Nothing) As Recordset
            Dim rs As New ADODB.Recordset()
            Dim snapshot As Boolean = TypeOf Type Is RecordsetTypeEnum AndAlso CType(Type, RecordsetTypeEnum) = RecordsetTypeEnum.dbOpenSnapshot
            rs.Open(Name, m_Connection, ADODB.CursorTypeEnum.adOpenStatic, If(m_ReadOnly OrElse snapshot, ADODB.LockTypeEnum.adLockReadOnly, ADODB.LockTypeEnum.adLockOptimistic))
            Return New Recordset(rs)
        End Function

        Public Sub Close()
            m_Connection.Close()
        End Sub
    End Class

    ''' <summary>
    ''' A table's definition; the library names the type only.
    ''' </summary>
    Public Class TableDef
        Public Property Name As String
    End Class

    Public Class Field
        Inherits ADODB.CursorColumn

        Friend Sub New(ByVal rs As Recordset, ByVal name As String)
            MyBase.New(rs, name)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return ColumnName
            End Get
        End Property
    End Class

    Public Class Fields
        Private ReadOnly m_Recordset As Recordset

        Friend Sub New(ByVal rs As Recordset)
            m_Recordset = rs
        End Sub

        ''' <summary>
        ''' A field by name; an unknown name raises error 3265.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Return New Field(m_Recordset, m_Recordset.FieldName(name))
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Changes need Edit or AddNew (error 3027 on a read-only recordset) and Update (error 3020
    ''' without them).
    ''' </summary>
    Public Class Recordset
        Inherits ADODB.EditingCursor

        Friend Sub New(ByVal inner As ADODB.Recordset)
            MyBase.New(inner, "DAO.Recordset", 3027, 3020, 3265)
        End Sub

        Public ReadOnly Property EditMode As EditModeEnum
            Get
                Return CType(EditState, EditModeEnum)
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property
    End Class

End Namespace
