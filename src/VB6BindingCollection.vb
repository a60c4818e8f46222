' Keeps an ordered list of bindings, each tying a property of some object to a field of an ADO
' recordset, and moves values in both directions. Setting DataSource or DataMember resolves a real
' data source, and that source's underlying recordset is then watched. MoveComplete pushes the
' current row into every bound property. WillMove writes changed properties back into the fields
' before the row changes. Opening or closing the real source re-runs the same setter so the
' recordset reference follows it, and failures in either direction go through the Error event.
Imports System.Collections.Generic
Imports DorteTia.VB6Library.MSBind
Imports ADODB
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Emulates the behavior of MSBind.BindingCollection
''' </summary>
<VB6Object("MSBind.BindingCollection")> Public Class VB6BindingCollection : Implements System.Collections.IEnumerable

    ''' <summary>
    ''' Kept in insertion order, while the public indexers are 1-based, so Item(1) and Remove(1)
    ''' reach element 0.
    ''' </summary>
    Private bindings As New Generic.List(Of VB6Binding)

    Public Function Add(ByVal obj As Object, Optional ByVal propertyName As String = Nothing, Optional ByVal dataField As String = Nothing, _
            Optional ByVal dataFormat As Object = Nothing, Optional ByVal Key As String = Nothing) As VB6Binding

        ' The binding is stored before its first fill, so UpdateControl can copy the current field
        ' value into the object at once when a recordset is already attached; unlike
        ' UpdateControls it does not check BOF or EOF first, so a failed read there goes to the
        ' Error event.
        Dim bind As New VB6Binding
        bind.BindingCollection = Me
        bind.Object = obj
        bind.PropertyName = propertyName
        bind.DataField = dataField
        bind.DataFormat = dataFormat
        bind.Key = Key
        bindings.Add(bind)

        UpdateControl(bind)

        Return bind
    End Function
    Public Sub Clear()
        bindings.Clear()
    End Sub
    Public Sub Remove(ByVal index As Integer)
        bindings.RemoveAt(index - 1)
    End Sub
    Public Sub Remove(ByVal key As String)
        ' Key lookup raises error 5 when no binding has the key, so removing a missing key fails
        ' instead of doing nothing.
        bindings.RemoveAt(GetItemIndex(key, True))
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return bindings.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal index As Integer) As VB6Binding
        Get
            Return bindings.Item(index - 1)
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal key As String) As VB6Binding
        Get
            Return bindings.Item(GetItemIndex(key, True))
        End Get
    End Property

    Private Function GetItemIndex(ByVal key As String, ByVal throwIfNotFound As Boolean) As Integer
        For i As Integer = 0 To bindings.Count - 1
            ' The comparison ignores case, and since Add never checks keys, the first of several
            ' bindings sharing a key is the one found.
            If String.Compare(bindings(i).Key, key, True) = 0 Then Return i
        Next

        If throwIfNotFound Then Err.Raise(5)

        ' Reached only when throwIfNotFound is False, because Err.Raise leaves the function.
        Return -1
    End Function

    'DataMember
    Private m_DataMember As String = ""
    Public Property DataMember() As String
        Get
            Return m_DataMember
        End Get
        Set(ByVal value As String)
            m_DataMember = FixNullString(value)

            ' DataMember and DataSource both recompute the real source from the pair, so setting
            ' them in either order ends with the source for the final combination.
            Me.RealDataSource = VB6Utils.GetRealDataSource(Me.DataSource, Me.DataMember)
        End Set
    End Property

    'DataSource
    Private m_DataSource As Object = Nothing
    Public Property DataSource() As Object
        Get
            Return m_DataSource
        End Get
        Set(ByVal value As Object)
            m_DataSource = value

            Me.RealDataSource = VB6Utils.GetRealDataSource(Me.DataSource, Me.DataMember)
        End Set
    End Property

    ''' <summary>
    ''' WithEvents makes the Handles clauses below follow these fields, hooking the new object and
    ''' unhooking the old one on each assignment.
    ''' </summary>
    Private WithEvents m_RealDataSource As IVB6DataSource = Nothing
    Private WithEvents Recordset As ADODB.Recordset
    Private Property RealDataSource() As IVB6DataSource
        Get
            Return m_RealDataSource
        End Get
        Set(ByVal value As IVB6DataSource)
            m_RealDataSource = value

            ' In design mode the source is stored but no recordset is attached, so no recordset
            ' events fire and no controls are filled.
            If VB6Utils.IsDesignMode Then Return

            If value Is Nothing Then
                Me.Recordset = Nothing
                Return
            End If
            ' TryCast leaves Recordset Nothing when the source exposes something other than an
            ' ADODB recordset, which turns the update methods into no-ops.
            Me.Recordset = TryCast(value.UnderlyingRecordset, ADODB.Recordset)

            UpdateControls()
        End Set
    End Property
    Private Sub RealDataSource_DataSourceOpen(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_RealDataSource.DataSourceClose, m_RealDataSource.DataSourceOpen
        ' Assigning the property to itself re-runs its setter, which reads UnderlyingRecordset
        ' again and refills the controls.
        Me.RealDataSource = Me.RealDataSource
    End Sub

    'UpdateMode
    Private m_UpdateMode As MSBind.UpdateMode
    Public Property UpdateMode() As MSBind.UpdateMode
        Get
            Return m_UpdateMode
        End Get
        Set(ByVal value As MSBind.UpdateMode)
            m_UpdateMode = value
        End Set
    End Property

    '--------------------------------------------------------------------------
    ' Update Data <-> Controls
    '--------------------------------------------------------------------------
    Public Sub UpdateControls()
        ' Nothing is copied unless the recordset is open and on a row; at BOF or EOF the bound
        ' properties keep their old values.
        If Recordset Is Nothing Then Return
        If Recordset.State = ADODB.ObjectStateEnum.adStateClosed Then Return
        If Recordset.BOF Then Return
        If Recordset.EOF Then Return

        For Each bind As VB6Binding In bindings
            UpdateControl(bind)
        Next
    End Sub
    Public Sub UpdateControl(ByVal bind As VB6Binding)
        If Me.Recordset Is Nothing Then Return
        If bind.Object Is Nothing Then Return
        If String.IsNullOrEmpty(bind.DataField) Then Return

        Try
            ' The raw field value is turned into its display form by an attached VB6StdDataFormat
            ' before it is set on the named property.
            Dim value As Object = Me.Recordset.Fields(bind.DataField).Value
            Dim format As VB6StdDataFormat = TryCast(bind.DataFormat, VB6StdDataFormat)
            If format IsNot Nothing Then
                value = format.FormatValue(bind.Object, value)
            End If

            SetProperty(bind.Object, bind.PropertyName, value)
            ' Clearing DataChanged marks the object as matching the field, so UpdateRecordsetField
            ' skips simple bound classes until a change is flagged.
            bind.DataChanged = False
        Catch ex As Exception
            OnErrorEvent(Err.Number, Err.Description, bind)
        End Try
    End Sub

    Public Sub UpdateRecordset()
        If Recordset Is Nothing Then Return
        If Recordset.State = ADODB.ObjectStateEnum.adStateClosed Then Return
        If Recordset.BOF Then Return
        If Recordset.EOF Then Return

        For Each bind As VB6Binding In bindings
            UpdateRecordsetField(bind)
        Next
    End Sub
    Public Sub UpdateRecordsetField(ByVal bind As VB6Binding)
        If bind.Object Is Nothing Then Return
        If String.IsNullOrEmpty(bind.DataField) Then Return
        ' IVB6SimpleBoundClass objects are written back only when flagged as changed; other
        ' objects are read every time and pass through the empty check below.
        If TypeOf bind.Object Is IVB6SimpleBoundClass Then
            If Not bind.DataChanged Then Return
        End If

        Try
            Dim value As Object = GetProperty(bind.Object, bind.PropertyName)

            ' Example: the property reads "" and the field holds Null, so nothing is written and
            ' the record is not dirtied; if the field held "abc", the empty value would be
            ' written.
            If Not bind.DataChanged Then
                If VB6VariantMethods.IsNull6(value) OrElse value.Equals("") Then
                    Dim oldValue As Object = Me.Recordset.Fields(bind.DataField).Value
                    If VB6VariantMethods.IsNull6(oldValue) OrElse oldValue.Equals("") Then
                        Return
                    End If
                End If
            End If

            bind.DataChanged = True

            Dim format As VB6StdDataFormat = TryCast(bind.DataFormat, VB6StdDataFormat)
            If format IsNot Nothing Then
                value = format.UnformatValue(bind.Object, value)
            End If

            ' After unformatting, the value is converted to the field's own type before
            ' assignment.
            value = VB6StdDataFormat.ConvertToFieldType(value, Me.Recordset.Fields(bind.DataField))

            Me.Recordset.Fields(bind.DataField).Value = value

        Catch ex As Exception
            OnErrorEvent(Err.Number, Err.Description, bind)
        Finally
            ' Finally resets the flag whether the write succeeded, failed or stopped at the early
            ' Return.
            bind.DataChanged = False
        End Try
    End Sub

    Public Event [Error] As DorteTia.VB6Library.Events.VB6BindingCollectionErrorEventHandler
    ''' <summary>
    ''' Cancel is passed ByRef, so any handler setting it to True suppresses the critical message
    ''' box.
    ''' </summary>
    Protected Sub OnErrorEvent(ByVal errNumber As Integer, ByVal description As String, ByVal bind As VB6Binding)
        Dim cancel As Boolean = False
        RaiseEvent [Error](errNumber, description, bind, cancel)

        If Not cancel Then _
                MsgBox6(Err.Description, MsgBoxStyle.Critical, "Binding Error")
    End Sub

    ' Bind UnderlyingRecordset events
    Private Sub Recordset_MoveComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles Recordset.MoveComplete
        ' Fires after the recordset lands on a new row, refilling every bound property.
        UpdateControls()

    End Sub
    Private Sub Recordset_WillMove(ByVal adReason As ADODB.EventReasonEnum, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles Recordset.WillMove
        ' Fires before the move, so edits in bound objects reach the fields of the row being left.
        UpdateRecordset()
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.bindings.GetEnumerator
    End Function
End Class
