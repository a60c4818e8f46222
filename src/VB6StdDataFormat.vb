Imports System.EnterpriseServices

''' <summary>
''' A standard data format VB6 event
''' </summary>
Public Delegate Sub VB6StdDataFormatEventHandler(ByVal DataValue As VB6StdDataValue)

''' <summary>
''' How a bound value is shown and read back: a Format string (fmtCustom), the True, False and
''' Null texts (fmtBoolean), a check box state (fmtCheckbox), or the value as it is (fmtGeneral).
''' The Formatting and UnFormat events let the program change the value first.
''' </summary>
<VB6Object("StdFormat.StdDataFormat")> _
Public Class VB6StdDataFormat

    Public Enum FormatType
        fmtGeneral = 0
        fmtCustom = 1
        fmtPicture = 2
        fmtObject = 3
        fmtCheckbox = 4
        fmtBoolean = 5
        fmtBytes = 6
    End Enum

    Public Property Type As FormatType = FormatType.fmtGeneral
    Public Property Format As String = ""
    Public Property TrueValue As Object = True
    Public Property FalseValue As Object = False
    Public Property NullValue As Object = ""

    Public Event Formatting As VB6StdDataFormatEventHandler
    Public Event UnFormat As VB6StdDataFormatEventHandler

    Friend Property InnerComObject As StdFormat.StdDataFormatClass

    ''' <summary>
    ''' The value of a field as the bound object shows it.
    ''' </summary>
    Public Function FormatValue(ByVal target As Object, ByVal value As Object) As Object
        Dim dataValue As New VB6StdDataValue(value, target)
        RaiseEvent Formatting(dataValue)
        value = dataValue.Value
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return If(Type = FormatType.fmtCheckbox, 2, NullValue)
        Select Case Type
            Case FormatType.fmtCustom : Return VB6Methods.Format6(value, Me.Format)
            Case FormatType.fmtBoolean : Return If(CBool(value), TrueValue, FalseValue)
            Case FormatType.fmtCheckbox : Return If(CBool(value), 1, 0)
            Case Else : Return value
        End Select
    End Function

    ''' <summary>
    ''' The value to store in a field for what the bound object shows.
    ''' </summary>
    Public Function UnformatValue(ByVal target As Object, ByVal value As Object) As Object
        Select Case Type
            Case FormatType.fmtBoolean
                If Object.Equals(CStr(value), CStr(TrueValue)) Then
                    value = True
                ElseIf Object.Equals(CStr(value), CStr(FalseValue)) Then
                    value = False
                Else
                    value = DBNull.Value
                End If
            Case FormatType.fmtCheckbox
                value = If(CInt(value) = 2, CObj(DBNull.Value), CInt(value) = 1)
            Case Else
                If NullValue IsNot Nothing AndAlso Object.Equals(value, NullValue) AndAlso Not Object.Equals(NullValue, "") Then value = DBNull.Value
        End Select
        Dim dataValue As New VB6StdDataValue(value, target)
        RaiseEvent UnFormat(dataValue)
        Return dataValue.Value
    End Function

    ''' <summary>
    ''' A value converted to the type of a recordset field; "" and Nothing become Null for any
    ''' field that isn't text.
    ''' </summary>
    Friend Shared Function ConvertToFieldType(ByVal value As Object, ByVal field As ADODB.Field) As Object
        If value Is Nothing OrElse TypeOf value Is DBNull Then Return DBNull.Value
        If field.Type Is GetType(String) Then Return CStr(value)
        If TypeOf value Is String AndAlso CStr(value) = "" Then Return DBNull.Value
        ' Text is read as VB reads a number, so "$2,600.00" gives 2600; text that isn't one raises 13.
        If TypeOf value Is String AndAlso System.Type.GetTypeCode(field.Type) >= TypeCode.SByte AndAlso System.Type.GetTypeCode(field.Type) <= TypeCode.Decimal Then value = CDec(value)
        Return Convert.ChangeType(value, field.Type)
    End Function

End Class

''' <summary>
''' The value a Format or UnFormat event handler can read and change.
''' </summary>
Public Class VB6StdDataValue
    Private ReadOnly m_TargetObject As Object

    Public Property Value As Object

    Friend Sub New(ByVal value As Object, ByVal targetObject As Object)
        Me.Value = value
        m_TargetObject = targetObject
    End Sub

    Public ReadOnly Property TargetObject As Object
        Get
            Return m_TargetObject
        End Get
    End Property
End Class
