' Stand-in for DAO, whose database engine can't be had here: a Database is a SQLite file, and a
' Recordset hands on to the ADODB stand-in's Recordset. Changes need Edit or AddNew first and
' reach the file on Update; a move without Update drops them, as in DAO.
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
        Private ReadOnly m_Recordset As Recordset
        Private ReadOnly m_Name As String

        Friend Sub New(ByVal rs As Recordset, ByVal name As String)
            m_Recordset = rs
            m_Name = name
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return m_Name
            End Get
        End Property

        Public Property Value As Object
            Get
                Return m_Recordset.Inner.Fields(m_Name).Value
            End Get
            Set(ByVal value As Object)
                If m_Recordset.EditMode = EditModeEnum.dbEditNone Then Err.Raise(3020, "DAO.Field", "Update or CancelUpdate without AddNew or Edit.")
                m_Recordset.Inner.Fields(m_Name).Value = value
            End Set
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
                Dim adoField As ADODB.Field = Nothing
                Try
                    adoField = m_Recordset.Inner.Fields(name)
                Catch ex As Exception
                    Err.Raise(3265, "DAO.Fields", "Item not found in this collection.")
                End Try
                Return New Field(m_Recordset, adoField.Name)
            End Get
        End Property
    End Class

    Public Class Recordset
        Private ReadOnly m_Inner As ADODB.Recordset
        Private m_EditMode As EditModeEnum = EditModeEnum.dbEditNone

        Friend Sub New(ByVal inner As ADODB.Recordset)
            m_Inner = inner
        End Sub

        Friend ReadOnly Property Inner As ADODB.Recordset
            Get
                Return m_Inner
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return m_Inner.BOF
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return m_Inner.EOF
            End Get
        End Property

        Public ReadOnly Property EditMode As EditModeEnum
            Get
                Return m_EditMode
            End Get
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Private Sub CancelEdit()
            If m_EditMode <> EditModeEnum.dbEditNone Then m_Inner.CancelUpdate()
            m_EditMode = EditModeEnum.dbEditNone
        End Sub

        Public Sub MoveFirst()
            CancelEdit()
            m_Inner.MoveFirst()
        End Sub

        Public Sub MoveLast()
            CancelEdit()
            m_Inner.MoveLast()
        End Sub

        Public Sub MoveNext()
            CancelEdit()
            m_Inner.MoveNext()
        End Sub

        Public Sub MovePrevious()
            CancelEdit()
            m_Inner.MovePrevious()
        End Sub

        ''' <summary>
        ''' Starts changing the current row; Update saves the change.
        ''' </summary>
        Public Sub Edit()
            If m_Inner.LockType = ADODB.LockTypeEnum.adLockReadOnly Then Err.Raise(3027, "DAO.Recordset", "Cannot update. Database or object is read-only.")
            m_EditMode = EditModeEnum.dbEditInProgress
        End Sub

        ''' <summary>
        ''' Starts a new row; Update adds it.
        ''' </summary>
        Public Sub AddNew()
            If m_Inner.LockType = ADODB.LockTypeEnum.adLockReadOnly Then Err.Raise(3027, "DAO.Recordset", "Cannot update. Database or object is read-only.")
            m_Inner.AddNew()
            m_EditMode = EditModeEnum.dbEditAdd
        End Sub

        Public Sub Update()
            If m_EditMode = EditModeEnum.dbEditNone Then Err.Raise(3020, "DAO.Recordset", "Update or CancelUpdate without AddNew or Edit.")
            m_Inner.Update()
            m_EditMode = EditModeEnum.dbEditNone
        End Sub

        Public Sub Close()
            CancelEdit()
            m_Inner.Close()
        End Sub
    End Class

End Namespace
