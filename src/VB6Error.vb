''' <summary>
''' Implements a COM-style error that can be raised by VB6 Err.Raise method.
''' </summary>
Public Class VB6Error
    Inherits Exception

    Private ReadOnly m_Number As Int32

    ''' <summary>
    ''' Only the number is stored; no message is passed to Exception.
    ''' </summary>
    Public Sub New(ByVal errNumber As Int32)
        m_Number = errNumber
    End Sub

    Public ReadOnly Property Number() As Int32
        Get
            Return m_Number
        End Get
    End Property

End Class
