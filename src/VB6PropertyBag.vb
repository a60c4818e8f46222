''' <summary>
''' The VB6 PropertyBag: the property values a user control saves in WriteProperties and reads
''' back in ReadProperties, by name.
''' </summary>
<VB6Object("VB.PropertyBag")> _
Public Class VB6PropertyBag

    Private ReadOnly m_Values As New StringDictionary(Of Object)

    ''' <summary>
    ''' The value saved under a name, or defaultValue when there is none.
    ''' </summary>
    Public Function ReadProperty(ByVal name As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Return m_Values.GetValue(name, defaultValue)
    End Function

    ''' <summary>
    ''' Saves a value; one equal to defaultValue is not kept, as in VB6.
    ''' </summary>
    Public Sub WriteProperty(ByVal name As String, ByVal value As Object, Optional ByVal defaultValue As Object = Nothing)
        If defaultValue IsNot Nothing AndAlso Object.Equals(value, defaultValue) Then
            m_Values.Remove(name)
        Else
            m_Values(name) = value
        End If
    End Sub

End Class
