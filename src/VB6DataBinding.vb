''' <summary>
''' Holds the settings of one data binding as plain stored values. Every setter just replaces the
''' backing field, with no validation and no events. DataField is the default member, and
''' PropertyName is the key that VB6DataBindings matches when looked up by string.
''' </summary>
<VB6Object("VBRUN.DataBinding", DefaultMember:="DataField")>
Public Class VB6DataBinding

    Private m_DataChanged As Boolean
    Private m_DataField As String
    Private m_DataFormat As VB6StdDataFormat
    Private m_DataMember As String
    ''' <summary>
    ''' Typed as Object, so any source reference is accepted, and setting it replaces the reference.
    ''' </summary>
    Private m_DataSource As Object
    ''' <summary>
    ''' Declared ReadOnly, so this flag and m_IsDataSource can only be assigned in a constructor or
    ''' field initializer, and callers see them through getters only.
    ''' </summary>
    Private ReadOnly m_IsBindable As Boolean
    Private ReadOnly m_IsDataSource As Boolean
    Private m_PropertyName As String

    Public Property DataChanged As Boolean
        Get
            Return m_DataChanged
        End Get
        Set(ByVal value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    Public Property DataField As String
        Get
            Return m_DataField
        End Get
        Set(ByVal value As String)
            m_DataField = value
        End Set
    End Property

    Public Property DataFormat As VB6StdDataFormat
        Get
            Return m_DataFormat
        End Get
        Set(ByVal value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    Public Property DataMember As String
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = value
        End Set
    End Property

    Public Property DataSource As Object
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value
        End Set
    End Property

    Public ReadOnly Property IsBindable As Boolean
        Get
            Return m_IsBindable
        End Get
    End Property

    Public ReadOnly Property IsDataSource As Boolean
        Get
            Return m_IsDataSource
        End Get
    End Property

    ''' <summary>
    ''' VB6DataBindings calls ToLower on this value during string lookups, so it must be non-Nothing
    ''' for a binding to be found by name.
    ''' </summary>
    Public Property PropertyName As String
        Get
            Return m_PropertyName
        End Get
        Set(ByVal value As String)
            m_PropertyName = value
        End Set
    End Property

End Class
