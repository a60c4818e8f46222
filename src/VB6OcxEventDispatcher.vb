Imports System.Runtime.InteropServices

''' <summary>
''' Dispatches events on behalf of a VB6 component
''' </summary>
<ComVisible(True)> _
Public Class VB6OcxEventDispatcher

    ''' <summary>
    ''' Stays Nothing when built through the parameterless constructor that COM activation uses.
    ''' </summary>
    Private m_Component As IVB6Component

    Sub New(ByVal component As IVB6Component)
        m_Component = component
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Forwards to VB6Utils with the component given at construction.
    ''' </summary>
    Public Sub DispatchEvent(ByVal eventName As String, ByVal ParamArray args As Object())
        VB6Utils.DispatchEvent(m_Component, eventName, args)
    End Sub

End Class
