''' <summary>
''' The name and parameters of an event that a VB6VBControlExtender raises as ObjectEvent.
''' </summary>
<VB6Object("VBRUN.EventInfo")> _
Public Class VB6EventInfo

    Private ReadOnly m_Name As String
    Private ReadOnly m_EventParameters As New VB6EventParameters()

    Friend Sub New(ByVal name As String)
        m_Name = name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property EventParameters() As VB6EventParameters
        Get
            Return m_EventParameters
        End Get
    End Property

End Class
