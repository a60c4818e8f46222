' Part of the stand-ins for DAO and RDO (see DAO.vb and RDO.vb): the rows of an ADODB stand-in
' Recordset, changed the way DAO and RDO change them. Edit or AddNew comes first, Update saves,
' and a move without Update drops the change. The error numbers are each library's own.
Namespace ADODB

    Public MustInherit Class EditingCursor
        Private ReadOnly m_Inner As Recordset
        Private ReadOnly m_Source As String
        Private ReadOnly m_ReadOnlyError As Integer
        Private ReadOnly m_NotEditingError As Integer
        Private ReadOnly m_UnknownFieldError As Integer
        ''' <summary>
        ''' 0 while nothing changes, 1 while the current row is edited, 2 while a row is added.
        ''' </summary>
        Protected EditState As Integer

        Protected Sub New(ByVal inner As Recordset, ByVal source As String, ByVal readOnlyError As Integer, ByVal notEditingError As Integer, ByVal unknownFieldError As Integer)
            m_Inner = inner
            m_Source = source
            m_ReadOnlyError = readOnlyError
            m_NotEditingError = notEditingError
            m_UnknownFieldError = unknownFieldError
        End Sub

        Friend ReadOnly Property Inner As Recordset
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

        Public ReadOnly Property Updatable As Boolean
            Get
                Return m_Inner.LockType <> LockTypeEnum.adLockReadOnly
            End Get
        End Property

        Private Sub DropEdit()
            If EditState <> 0 Then m_Inner.CancelUpdate()
            EditState = 0
        End Sub

        Public Sub MoveFirst()
            DropEdit()
            m_Inner.MoveFirst()
        End Sub

        Public Overridable Sub MoveLast(Optional ByVal Options As Object = Nothing)
            DropEdit()
            m_Inner.MoveLast()
        End Sub

        Public Sub MoveNext()
            DropEdit()
            m_Inner.MoveNext()
        End Sub

        Public Sub MovePrevious()
            DropEdit()
            m_Inner.MovePrevious()
        End Sub

        ''' <summary>
        ''' Starts changing the current row.
        ''' </summary>
        Public Sub Edit()
            If Not Updatable Then Err.Raise(m_ReadOnlyError, m_Source, "Cannot update. Database or object is read-only.")
            EditState = 1
        End Sub

        ''' <summary>
        ''' Starts a new row at the end.
        ''' </summary>
        Public Sub AddNew()
            If Not Updatable Then Err.Raise(m_ReadOnlyError, m_Source, "Cannot update. Database or object is read-only.")
            m_Inner.AddNew()
            EditState = 2
        End Sub

        Public Sub Update()
            If EditState = 0 Then Err.Raise(m_NotEditingError, m_Source, "Update or CancelUpdate without AddNew or Edit.")
            m_Inner.Update()
            EditState = 0
        End Sub

        Public Sub Close()
            DropEdit()
            m_Inner.Close()
        End Sub

        ''' <summary>
        ''' A field's name as the recordset has it; an unknown one raises the library's error.
        ''' </summary>
        Friend Function FieldName(ByVal name As String) As String
            Try
                Return m_Inner.Fields(name).Name
            Catch ex As Exception
                Err.Raise(m_UnknownFieldError, m_Source, "Item not found in this collection.")
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' A field's value in the current row; changing it needs Edit or AddNew first.
        ''' </summary>
        Friend Property FieldValue(ByVal name As String) As Object
            Get
                Return m_Inner.Fields(name).Value
            End Get
            Set(ByVal value As Object)
                If EditState = 0 Then Err.Raise(m_NotEditingError, m_Source, "Update or CancelUpdate without AddNew or Edit.")
                m_Inner.Fields(name).Value = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A column of the current row, read and changed through its cursor: DAO's Field and RDO's
    ''' rdoColumn.
    ''' </summary>
    Public MustInherit Class CursorColumn
        Private ReadOnly m_Cursor As EditingCursor
        Protected ReadOnly ColumnName As String

        Protected Sub New(ByVal cursor As EditingCursor, ByVal name As String)
            m_Cursor = cursor
            ColumnName = name
        End Sub

        Public Property Value As Object
            Get
                Return m_Cursor.FieldValue(ColumnName)
            End Get
            Set(ByVal value As Object)
                m_Cursor.FieldValue(ColumnName) = value
            End Set
        End Property
    End Class

End Namespace
