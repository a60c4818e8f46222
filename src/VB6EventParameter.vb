''' <summary>
''' Represents named parameters in a collection.
''' </summary>
''' <seealso cref="VB6EventParameters"/>
<VB6Object("VBRUN.EventParameter", DefaultMember:="Value")> _
Public Class VB6EventParameter
    ''' <summary>
    ''' Name is fixed at construction; only Value can change afterwards.
    ''' </summary>
    Private m_Name As String
    Private m_Value As Object

    ''' <summary>
    ''' Creates a new instance of the VB6EventParameter class.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="value"></param>
    ''' <remarks>This class should be used only internally.</remarks>
    Friend Sub New(ByVal name As String, ByVal value As Object)
        m_Name = name
        m_Value = value
    End Sub

    ''' <summary>
    ''' The name of this event parameter
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ''' <summary>
    ''' The value of this event parameter
    ''' </summary>
    Public Property Value() As Object
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Object)
            ' The stored value is replaced in place, so every holder of this instance sees the new
            ' value.
            m_Value = Value
        End Set
    End Property
End Class
