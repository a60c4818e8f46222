''' <summary>
''' A row of a DataCombo's or DataList's list: the ListField value it shows, the BoundColumn
''' value it stands for, and the row's bookmark.
''' </summary>
Public Class DataListItem

    Private ReadOnly m_DisplayValue As Object
    Private ReadOnly m_BoundValue As Object

    Public Property Bookmark As Object

    Public Sub New(ByVal displayValue As Object, ByVal boundValue As Object, ByVal bookmark As Object)
        m_DisplayValue = displayValue
        m_BoundValue = boundValue
        Me.Bookmark = bookmark
    End Sub

    Public ReadOnly Property DisplayValue As String
        Get
            Return VB6Utils.GetDisplayString(If(TypeOf m_DisplayValue Is DBNull, "", m_DisplayValue))
        End Get
    End Property

    Public ReadOnly Property BoundValue As Object
        Get
            Return m_BoundValue
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return DisplayValue
    End Function

End Class
