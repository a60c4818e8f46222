' Support helpers for migrated VB6 code: OLE colour conversion, VB6 string and byte-array rules,
' array and font re-creation, tab order, bound-control refresh and Null-aware comparison. All the
' colour helpers route through VB6Utils, so the FromOleColor6 overloads only normalise their input
' to an Integer. The comparison functions share DefaultNullValue6, which they return for Null
' operands, and send the other operands to Compare6. Several Subs take a ByRef argument and
' replace it with a new object.
Imports System.Drawing
Imports System.Text
Imports System.Collections
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module VBMigrationStudio_SupportMethods
    ' code placed into this module is code that VBMigrationStudio
    ' cannot automatically upgrade
    Public Const ADODB_DataTypeEnum_adDBFileTime As Short = 135
    ''' <summary>
    ''' A time-only literal, so its date part is the first day of year 1.
    ''' </summary>
    Public Const VB6EmptyDate As Date = #12:00:00 AM#
    Public Const VB6DTPicker_MinDate As Date = #1/1/1753#
    Public Const VB6DTPicker_MaxDate As Date = #12/31/9998#

    ''' <summary>
    ''' Always False, so any branch guarded by it never runs.
    ''' </summary>
    Public Function IsRunningVB6() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' ByRef, so a Nothing argument is turned into a zero-length string in the caller's own
    ''' variable as well as being returned.
    ''' </summary>
    Public Function FixNullString6(ByRef value As String) As String
        If value Is Nothing Then value = ""
        FixNullString6 = value
    End Function

    ''' <summary>
    ''' Changes the array in place and returns the same instance, so the caller's array is altered
    ''' too; a Nothing array throws on its Length.
    ''' </summary>
    Public Function FixNullStringArray6(ByVal array() As String) As String()
        For index As Integer = 0 To array.Length - 1
            If array(index) Is Nothing Then
                array(index) = ""
            End If
        Next
        Return array
    End Function

    Public Function FromOleColor6(ByVal value As Integer) As Color
        Return VB6Utils.FromOleColor(value)
    End Function

    Public Function FromOleColor6(ByVal value As Long) As Color
        ' Keeps the low 32 bits, then the Xor and the subtraction turn bit 31 into a sign, so CInt
        ' cannot overflow. &H80000005L becomes -2147483643, the Integer &H80000005 that names
        ' system colour 5, while 255 stays 255.
        Return FromOleColor6(CInt(((value And &HFFFFFFFFL) Xor &H80000000L) - &H80000000L))
    End Function

    ''' <summary>
    ''' A Color passes through unchanged. Short, Integer and any enum go to the Integer overload,
    ''' and Long goes to the Long one. Anything else, Nothing included, raises ArgumentException.
    ''' </summary>
    Public Function FromOleColor6(ByVal value As Object) As Color
        If TypeOf value Is Color Then
            Return CType(value, Color)
        ElseIf TypeOf value Is Short Or _
               TypeOf value Is Integer Or _
               (value IsNot Nothing AndAlso value.GetType.IsEnum) Then
            Return FromOleColor6(CInt(value))
        ElseIf TypeOf value Is Long Then
            Return FromOleColor6(CLng(value))
        End If
        Throw New ArgumentException("Invalid color value")
    End Function

    Public Function ToOleColor6(ByVal value As Color) As Integer
        Return VB6Utils.ToOleColor(value)
    End Function

    ''' <summary>
    ''' RGB packs the channels as an OLE &amp;H00BBGGRR Integer and FromOleColor swaps them back, so
    ''' RGB6(255, 0, 128) gives an opaque Color with R=255, G=0, B=128.
    ''' </summary>
    Public Function RGB6(ByVal red As Integer, ByVal green As Integer, ByVal blue As Integer) As Color
        Return FromOleColor6(RGB(red, green, blue))
    End Function

    Public Function QBColor6(ByVal colorNumber As Integer) As Color
        Return FromOleColor6(QBColor(colorNumber))
    End Function

    ''' <summary>
    ''' These are OLE Automation dates: the whole part counts days and the fraction is the time of
    ''' day. DoubleToDate6 is the inverse, and a value ending in .5 falls at noon.
    ''' </summary>
    Public Function DateToDouble6(ByVal value As DateTime) As Double
        Return value.ToOADate()
    End Function

    Public Function DoubleToDate6(ByVal value As Double) As DateTime
        Return DateTime.FromOADate(value)
    End Function

    Public Function CStr6(ByVal value As Object) As String
        ' Nothing and the Empty marker give a zero-length string and the Null marker raises VB
        ' error 94. A Byte() is decoded by ByteArrayToString6.
        If value Is Nothing OrElse VB6Empty.Equals(value) Then
            Return ""
        ElseIf VB6Null.Equals(value) Then
            Err.Raise(94, , "Invalid use of Null")
            Return Nothing
        ElseIf TypeOf value Is String Then
            Return value.ToString
        ElseIf TypeOf value Is Byte() Then
            Return ByteArrayToString6(CType(value, Byte()))
        Else
            ' A number or a date without the leading space that Str gives it.
            Return VB6Methods.Str6(value).TrimStart()
        End If
    End Function

    ''' <summary>
    ''' Decodes UTF-16 little-endian, two bytes per character, the inverse of StringToByteArray6:
    ''' "AB" becomes 65, 0, 66, 0 and back.
    ''' </summary>
    Public Function ByteArrayToString6(ByVal bytes() As Byte) As String
        Return UnicodeEncoding.Unicode.GetString(bytes)
    End Function
    Public Function ByteArrayToString6(ByVal bytes As VB6Array(Of Byte)) As String
        Return ByteArrayToString6(bytes.Items)
    End Function

    Public Function StringToByteArray6(ByVal str As String) As Byte()
        Return UnicodeEncoding.Unicode.GetBytes(str)
    End Function

    ''' <summary>
    ''' Takes a shallow snapshot: each element is added as it is, so reference-type items stay
    ''' shared with the source. Later additions to or removals from the source do not reach the
    ''' copy.
    ''' </summary>
    Public Function CloneCollection6(ByVal enumerator As IEnumerable) As IEnumerable
        Dim array As New List(Of Object)
        For Each value As Object In enumerator
            ' non chiamare VB6Methods.CopyValue6 perchè può 
            ' fare side effect sui valori di tipo primitivi
            array.Add(value)
        Next
        Return array
    End Function

    ''' <summary>
    ''' Replaces the caller's array with a new one from CreateArray6 whose bounds run from 0 to the
    ''' given upper bounds; nothing from the old array is passed along.
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T, ByVal ubound As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound)
    End Sub
    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T, ByVal ubound As Integer, ByVal ubound2 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, 0, ubound2)
    End Sub
    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T, ByVal ubound As Integer, ByVal ubound2 As Integer, ByVal ubound3 As Integer)
        array = VB6ArrayMethods.CreateArray6(Of T)(0, ubound, 0, ubound2, 0, ubound3)
    End Sub

    ''' <summary>
    ''' Reads the upper bounds from the existing array, so it must already be allocated; the result
    ''' has the same shape but is a fresh array.
    ''' </summary>
    Public Sub InitializeArray6(Of T As New)(ByRef array() As T)
        InitializeArray6(Of T)(array, array.GetUpperBound(0))
    End Sub
    Public Sub InitializeArray6(Of T As New)(ByRef array(,) As T)
        InitializeArray6(Of T)(array, array.GetUpperBound(0), array.GetUpperBound(1))
    End Sub
    Public Sub InitializeArray6(Of T As New)(ByRef array(,,) As T)
        InitializeArray6(Of T)(array, array.GetUpperBound(0), array.GetUpperBound(1), array.GetUpperBound(2))
    End Sub

    ''' <summary>
    ''' Moves the siblings between the old and new positions by one. Moving from 5 to 2 bumps 2, 3,
    ''' 4 to 3, 4, 5, and moving from 2 to 5 lowers 3, 4, 5 to 2, 3, 4. The moved control falls in
    ''' neither range, so it is set last, and it must have a Parent.
    ''' </summary>
    Public Sub SetTabIndex6(ByVal control As Control, ByVal newTabIndex As Integer, Optional ByVal setFocusNow As Boolean = False)
        Dim oldTabIndex As Integer = control.TabIndex
        If oldTabIndex = newTabIndex Then Exit Sub
        Dim ctrl As Control
        For Each ctrl In control.Parent.Controls
            If newTabIndex < oldTabIndex Then
                If ctrl.TabIndex >= newTabIndex AndAlso _
                   ctrl.TabIndex < control.TabIndex Then
                    ctrl.TabIndex += 1
                End If
            Else
                If ctrl.TabIndex > oldTabIndex AndAlso _
                   ctrl.TabIndex <= newTabIndex Then
                    ctrl.TabIndex -= 1
                End If
            End If
        Next
        control.TabIndex = newTabIndex
        If setFocusNow Then control.Focus()
    End Sub

    Public Sub FontChangeName6(ByRef font As Font, ByVal name As String)
        ' A Font cannot be changed, so each of these helpers gets a new Font from the
        ' compatibility library and stores it in the caller's ByRef variable.
        font = VB6.FontChangeName(font, name)
    End Sub
    Public Sub FontChangeSize6(ByRef font As Font, ByVal size As Single)
        font = VB6.FontChangeSize(font, size)
    End Sub
    Public Sub FontChangeBold6(ByRef font As Font, ByVal value As Boolean)
        font = VB6.FontChangeBold(font, value)
    End Sub
    Public Sub FontChangeItalic6(ByRef font As Font, ByVal value As Boolean)
        font = VB6.FontChangeItalic(font, value)
    End Sub
    Public Sub FontChangeStrikeout6(ByRef font As Font, ByVal value As Boolean)
        font = VB6.FontChangeStrikeout(font, value)
    End Sub
    Public Sub FontChangeUnderline6(ByRef font As Font, ByVal value As Boolean)
        font = VB6.FontChangeUnderline(font, value)
    End Sub
    Public Sub FontChangeGdiCharSet6(ByRef font As Font, ByVal charset As Byte)
        font = VB6.FontChangeGdiCharSet(font, charset)
    End Sub

    <Obsolete("The Font.Weight property isn't supported. This method affects sets Bold property to False if value is 400 or lower, or sets the Bold property to True if value is 700 or higher.")> _
    Public Sub SetFontWeight6(ByRef font As Font, ByVal value As Short)
        ' Only a mismatch changes the font: weights from 401 to 699 leave it as it is, so 600 on a
        ' regular font stays regular.
        If font.Bold AndAlso value <= 400 Then
            FontChangeBold6(font, False)
        ElseIf Not font.Bold AndAlso value >= 700 Then
            FontChangeBold6(font, True)
        End If
    End Sub

    <Obsolete("The Font.Weight property isn't supported. This method always returns 400 for regular fonts or 700 for bold fonts.")> _
    Public Function GetFontWeight6(ByVal font As Font) As Short
        Return Functions.IIF(Of Short)(Not (font.Style And FontStyle.Bold) = 0, CShort(700), CShort(400))
    End Function

    ''' <summary>
    ''' Compares by reference: a control that shares its container's Font object gets its own clone.
    ''' The walk then recurses into controls with children, each acting as the container in turn.
    ''' </summary>
    Public Sub FreezeControlsFont6(ByVal container As Control)
        Dim control As Control
        For Each control In container.Controls
            If control.Font Is container.Font Then
                ' use a different Font object so changes to container didn't affect
                ' this control (not a perfect solution, but a good approximation)
                control.Font = CType(container.Font.Clone, Font)
            End If
            If control.HasChildren Then
                FreezeControlsFont6(control)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Either raises the data control's reposition event or only refreshes its bound controls; the
    ''' VB6RemoteData overload below does the same.
    ''' </summary>
    Public Sub UpdateBoundControls6(ByVal data As VB6Data, Optional ByVal raiseRepositionEvent As Boolean = False)
        If raiseRepositionEvent Then
            data.RaiseRepositionEvent()
        Else
            data.UpdateControls()
        End If
    End Sub
    Public Sub UpdateBoundControls6(ByVal data As VB6RemoteData, Optional ByVal raiseRepositionEvent As Boolean = False)
        If raiseRepositionEvent Then
            data.RaiseRepositionEvent()
        Else
            data.UpdateControls()
        End If
    End Sub

    Public Sub SetRecordsetActiveConnection6(ByVal rs As ADODB.Recordset, ByVal connectionValue As Object)
        ' A string goes through let_ActiveConnection, and any other value, Nothing included, is
        ' assigned as an object. SetRecordsetSource6 splits Source the same way.
        If connectionValue IsNot Nothing AndAlso TypeOf connectionValue Is String Then
            rs.let_ActiveConnection(connectionValue.ToString)
        Else
            rs.ActiveConnection = connectionValue
        End If
    End Sub

    Public Sub SetRecordsetSource6(ByVal rs As ADODB.Recordset, ByVal sourceValue As Object)
        If sourceValue IsNot Nothing AndAlso TypeOf sourceValue Is String Then
            rs.let_Source(sourceValue.ToString)
        Else
            rs.Source = sourceValue
        End If
    End Sub

    ''' <summary>
    ''' Module-wide state that starts as False. Every comparison below returns it for a Null
    ''' operand, so setting it changes all later comparisons.
    ''' </summary>
    Private m_DefaultNullValue6 As Object = False
    Public Property DefaultNullValue6() As Object
        Get
            Return m_DefaultNullValue6
        End Get
        Set(ByVal value As Object)
            m_DefaultNullValue6 = value
        End Set
    End Property

    ''' <summary>
    ''' args(0) seeds the result, and later Null or Empty arguments are skipped. A Null or Empty
    ''' seed becomes a zero-length string once a real value arrives. Concat6(Nothing, "a", VB6Empty,
    ''' 1) gives "a1", while Concat6(Nothing, VB6Empty) returns Nothing. A call with no arguments
    ''' fails on args(0).
    ''' </summary>
    Public Function Concat6(ByVal ParamArray args() As Object) As Object
        Dim value1 As Object = args(0)
        Dim index As Integer
        For index = 1 To UBound(args)
            If Not (IsNull6(args(index)) Or IsEmpty6(args(index))) Then
                If (IsNull6(value1) Or IsEmpty6(value1)) Then
                    value1 = ""
                End If
                value1 = CStr(value1) & CStr(args(index))
            End If
        Next
        Return value1
    End Function

    Public Function Equal6(ByVal value1 As Object, ByVal value2 As Object) As Object
        ' The Null test runs first and IsNull6 counts Nothing as Null, so Nothing never reaches
        ' the reference test. Two objects are equal only when they are the same instance.
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        ElseIf IsObject6(value1) OrElse IsObject6(value2) Then
            Return (value1 Is value2)
        Else
            Return (Compare6(value1, value2) = 0)
        End If
    End Function

    Public Function NotEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        ElseIf IsObject6(value1) OrElse IsObject6(value2) Then
            Return Not (value1 Is value2)
        Else
            Return (Compare6(value1, value2) <> 0)
        End If
    End Function

    ''' <summary>
    ''' There is no object branch here, unlike in Equal6, so objects and arrays reach Compare6 and
    ''' raise error 13.
    ''' </summary>
    Public Function LessThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) < 0)
        End If
    End Function

    Public Function LessEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) <= 0)
        End If
    End Function

    Public Function GreaterThan6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) > 0)
        End If
    End Function

    Public Function GreaterEqual6(ByVal value1 As Object, ByVal value2 As Object) As Object
        If (IsNull6(value1) OrElse IsNull6(value2)) Then
            Return DefaultNullValue6
        Else
            Return (Compare6(value1, value2) >= 0)
        End If
    End Function

    ''' <summary>
    ''' Empty on the left is handled by swapping the operands and negating; Empty on the right acts
    ''' as zero-length text against a string and as 0 otherwise. Objects and arrays raise error 13.
    ''' If either side passes IsNumeric6, both become Double and a failed conversion raises 13;
    ''' otherwise the ToString forms are compared with culture-sensitive String.CompareTo. For
    ''' example, Empty against 5 becomes -Compare6(5, Empty), which compares 5 with 0 and returns
    ''' -1.
    ''' </summary>
    Private Function Compare6(ByVal value1 As Object, ByVal value2 As Object) As Integer
        If IsEmpty6(value1) Then
            If IsEmpty6(value2) Then Return 0
            Return -Compare6(value2, value1)
        ElseIf IsEmpty6(value2) Then
            ' Empty compares as "" with a string and as 0 with any other value.
            If VB6Methods.VarType6(value1) = VariantType.String Then Return value1.ToString.CompareTo("")
            value2 = 0
        End If
        If IsObject6(value1) OrElse IsObject6(value2) Then
            Err.Raise(13)
        ElseIf VB6Methods.IsArray6(value1) OrElse _
               VB6Methods.IsArray6(value2) Then
            Err.Raise(13)
        Else
            Dim numeric As Boolean = VB6Methods.IsNumeric6(value1)
            If numeric OrElse VB6Methods.IsNumeric6(value2) Then
                Try
                    Return GetNumericValue(value1).CompareTo(GetNumericValue(value2))
                Catch ex As Exception
                    Err.Raise(13)
                End Try
            Else
                Return value1.ToString.CompareTo(value2.ToString)
            End If
        End If
    End Function

    ''' <summary>
    ''' Unwraps one level of VB6Variant and then applies CDbl; a value CDbl rejects throws, which
    ''' Compare6 turns into error 13.
    ''' </summary>
    Private Function GetNumericValue(ByVal value As Object) As Double
        If TypeOf value Is VB6Variant Then
            value = DirectCast(value, VB6Variant).Value
        End If
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' Round-trips ForeColor and BackColor through OLE integers. System colours in the table come
    ''' back as the same KnownColor; any other colour is rebuilt from its R, G and B as an opaque
    ''' colour with no name. Recurses into all child controls.
    ''' </summary>
    Public Sub ConvertSystemColors6(ByVal container As Control)
        Dim numericValue As Integer = VB6Utils.ToOleColor(container.ForeColor)
        container.ForeColor = VB6Utils.FromOleColor(numericValue)
        numericValue = VB6Utils.ToOleColor(container.BackColor)
        container.BackColor = VB6Utils.FromOleColor(numericValue)

        Dim ctrl As Control
        For Each ctrl In container.Controls
            ConvertSystemColors6(ctrl)
        Next ctrl
    End Sub

    ''' <summary>
    ''' GetHicon creates an unmanaged icon handle that Icon.FromHandle does not take over. A clone
    ''' is returned as an independent icon, and the Finally passes the handle to
    ''' APIWrappers.DestroyIconHandle even if cloning throws.
    ''' </summary>
    Public Function BitmapToIcon6(ByVal bmp As Bitmap) As Icon
        If bmp Is Nothing Then Return Nothing
        Dim getHicon As IntPtr = bmp.GetHicon()
        Try
            Using tmpIcon As Icon = Icon.FromHandle(getHicon)
                Return CType(tmpIcon.Clone(), Icon)
            End Using
        Finally
            APIWrappers.DestroyIconHandle(getHicon)
        End Try
    End Function
    Public Function IconToBitmap6(ByVal icon As Icon) As Bitmap
        If icon Is Nothing Then Return Nothing
        Return icon.ToBitmap()
    End Function

    Public Sub ReleaseHdc6(ByVal ParamArray controls() As Object)
        ' Each argument must be a VB6Form, VB6PictureBox or VB6UserControl. The first other value
        ' throws ArgumentException, after the earlier arguments have already been released.
        For Each obj As Object In controls
            If TypeOf obj Is VB6Form Then
                DirectCast(obj, VB6Form).ReleaseHdc()
            ElseIf TypeOf obj Is VB6PictureBox Then
                DirectCast(obj, VB6PictureBox).ReleaseHdc()
            ElseIf TypeOf obj Is VB6UserControl Then
                DirectCast(obj, VB6UserControl).ReleaseHdc()
            Else
                Throw New ArgumentException("Invalid control type")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wraps the COM object in a new VB6StdDataFormat through InnerComObject, and ToStdDataFormat6
    ''' hands back that same object.
    ''' </summary>
    Public Function FromStdDataFormat6(ByVal comFormat As StdFormat.StdDataFormatClass) As VB6StdDataFormat
        Dim netFormat As New VB6StdDataFormat
        netFormat.InnerComObject = comFormat
        Return netFormat
    End Function
    Public Function ToStdDataFormat6(ByVal netFormat As VB6StdDataFormat) As StdFormat.StdDataFormatClass
        Return netFormat.InnerComObject
    End Function

    ''' <summary>
    ''' Frame 0 is this function and frame 1 its caller. The caller counts as recursive if its
    ''' MethodBase appears again deeper in the stack: with A calling A before the check, the frames
    ''' are IsRecursiveMethodCall6, A, A, and the result is True.
    ''' </summary>
    Public Function IsRecursiveMethodCall6() As Boolean
        Dim trace As New StackTrace
        Dim sfr As System.Reflection.MethodBase = trace.GetFrame(1).GetMethod
        For index As Integer = 2 To trace.FrameCount - 1
            If sfr Is trace.GetFrame(index).GetMethod Then
                Return True
            End If
        Next
        Return False
    End Function
End Module
