' Wraps an ADO Connection and Recordset in a WinForms control that emulates the VB6 ADO Data
' Control, with its VB6 property names, events and navigation buttons. Setters store settings in
' fields, and changing ConnectionString or RecordSource closes any open recordset. Reading
' Recordset opens a new one lazily from the current settings through CreateTheRecordset.
' WithEvents handlers forward Recordset events to this control's own events, first loading the
' current record into bound controls (MoveComplete) or writing control edits back into fields
' (WillMove, WillChangeRecord, WillChangeRecordset). Failures go to ShowError, and three boolean
' flags stop the transfers and event forwarding from re-entering each other.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DorteTia.VB6Library.Events
Imports VBADODB = ADODB
Imports VBADODC = DorteTia.VB6Library.MSAdodcLib


''' <summary>
''' A Microsoft ADO Data Control (ADODC) class.
''' </summary>
<DefaultEvent(NameOf(VB6Adodc.WillMove))>
<VB6Object("MSAdodcLib.Adodc", IgnoreMembers:="ConnectStringType|CursorOptions|DataSourceName|IsolationLevel|OLEDBFile|OLEDBString|OtherAttributes")>
Public Class VB6Adodc
    Inherits VB6DataControlBase

    ' Standard properties
    Private m_ConnectionString As String = ""
    ''' <summary>
    ''' Copied into the new Connection in CreateTheRecordset; the DefaultValue attribute of the
    ''' property matches this initializer, so the designer does not serialize an unchanged value.
    ''' </summary>
    Private m_ConnectionTimeout As Integer = 15
    Private m_CursorLocation As VBADODC.CursorLocationEnum = VBADODC.CursorLocationEnum.adUseClient
    ''' <summary>
    ''' When left unknown, CreateTheRecordset opens the connection read/write instead.
    ''' </summary>
    Private m_Mode As VBADODB.ConnectModeEnum = VBADODB.ConnectModeEnum.adModeUnknown
    ''' <summary>
    ''' Passed to Connection.Open together with ConnectionString and UserName.
    ''' </summary>
    Private m_Password As String = ""
    Private m_UserName As String = ""

    ' Extended properties
    Private m_BOFAction As VBADODC.BOFActionEnum = VBADODC.BOFActionEnum.adDoMoveFirst
    ''' <summary>
    ''' Applied to the Recordset before Open, like CursorType, LockType and MaxRecords below.
    ''' </summary>
    Private m_CacheSize As Integer = 50
    Private m_CommandTimeout As Integer = 30
    Private m_CommandType As VBADODC.CommandTypeEnum = VBADODC.CommandTypeEnum.adCmdUnknown
    Private m_CursorType As VBADODC.CursorTypeEnum = VBADODC.CursorTypeEnum.adOpenStatic
    Private m_EOFAction As VBADODC.EOFActionEnum = VBADODC.EOFActionEnum.adDoMoveLast
    Private m_LockType As VBADODB.LockTypeEnum = VBADODB.LockTypeEnum.adLockOptimistic
    Private m_MaxRecords As Integer = 0
    ''' <summary>
    ''' Both this and m_ConnectionString must be non-empty before CreateTheRecordset attempts to
    ''' open anything.
    ''' </summary>
    Private m_RecordSource As String = ""

    ' Adc properties
    Private WithEvents m_Recordset As VBADODB.Recordset
    ''' <summary>
    ''' True while the control itself opens the recordset or runs Move(0), so the handlers neither
    ''' forward those events nor move data between bound controls and fields.
    ''' </summary>
    Private IgnoreRecordsetEvents As Boolean

    ''' <summary>
    ''' One guard for both transfer directions: writing a value into a control cannot start a write
    ''' back into the recordset, and the reverse.
    ''' </summary>
    Private UpdatingBoundControls As Boolean = False
    ''' <summary>
    ''' Stops UpdateRecordsetFields from re-entering when its field writes or its Move(0) raise
    ''' further Will* events.
    ''' </summary>
    Private updatingRecordsetFields As Boolean


    ' VB6 compatibility (deprecated) property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Connect As String
        Get
            ' Alias of ConnectionString, so it shares that property's normalization and closing
            ' behaviour.
            Return ConnectionString
        End Get
        Set
            ConnectionString = Value
        End Set
    End Property


    ' Standard properties

    <DefaultValue("")>
    <Category("Data")>
    Public Property ConnectionString As String
        Get
            Return m_ConnectionString
        End Get
        Set
            ' Normalized before the comparison so the change test and the stored value both use
            ' the FixNullString result.
            Value = Functions.FixNullString(Value)
            ' Only a real change closes the recordset; the next read of Recordset reopens it with
            ' the new string. Assigning the same string keeps the open recordset and its position.
            If m_ConnectionString <> Value Then CloseTheRecordset()
            m_ConnectionString = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(15)>
    <Localizable(True)>
    Public Property ConnectionTimeout As Integer
        Get
            Return m_ConnectionTimeout
        End Get
        Set
            ' Only stored; it takes effect when the next Connection is created, not on one that is
            ' already open.
            m_ConnectionTimeout = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property ConnectMode As VBADODB.ConnectModeEnum
        Get
            ' Hidden alias of Mode, so only Mode is serialized by the designer.
            Return Me.Mode
        End Get
        Set
            Me.Mode = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(GetType(VBADODC.CursorLocationEnum), "3")>
    Public Property CursorLocation As VBADODC.CursorLocationEnum
        Get
            Return m_CursorLocation
        End Get
        Set
            ' Used for both the Connection and the Recordset when they are created.
            m_CursorLocation = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(GetType(VBADODB.ConnectModeEnum), "0")>
    Public Property Mode As VBADODB.ConnectModeEnum
        Get
            Return m_Mode
        End Get
        Set
            ' Applied before Connection.Open, because Mode cannot be changed on an open
            ' connection.
            m_Mode = Value
        End Set
    End Property

    <DefaultValue("")>
    <Category("Data")>
    <Localizable(True)>
    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set
            m_Password = Functions.FixNullString(Value)
        End Set
    End Property

    <DefaultValue("")>
    <Category("Data")>
    <Localizable(True)>
    Public Property UserName As String
        Get
            Return m_UserName
        End Get
        Set
            m_UserName = Functions.FixNullString(Value)
        End Set
    End Property


    ' Extended properties

    <DefaultValue(GetType(VBADODC.BOFActionEnum), "0")>
    <Category("Data")>
    Public Property BOFAction As VBADODC.BOFActionEnum
        Get
            Return m_BOFAction
        End Get
        Set
            ' Read only by Button_Click after MovePrevious.
            m_BOFAction = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(50)>
    Public Property CacheSize As Integer
        Get
            Return m_CacheSize
        End Get
        Set
            m_CacheSize = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(30)>
    Public Property CommandTimeout As Integer
        Get
            Return m_CommandTimeout
        End Get
        Set
            ' Applied to the Connection, not to the Recordset.
            m_CommandTimeout = Value
        End Set
    End Property

    <DefaultValue(GetType(VBADODC.CommandTypeEnum), "8")>
    <Category("Data")>
    Public Property CommandType As VBADODC.CommandTypeEnum
        Get
            Return m_CommandType
        End Get
        Set
            m_CommandType = Value
        End Set
    End Property

    <DefaultValue(GetType(VBADODC.CursorTypeEnum), "3")>
    <Category("Data")>
    Public Property CursorType As VBADODC.CursorTypeEnum
        Get
            Return m_CursorType
        End Get
        Set
            m_CursorType = Value
        End Set
    End Property

    <DefaultValue(GetType(VBADODC.EOFActionEnum), "0")>
    <Category("Data")>
    Public Property EOFAction As VBADODC.EOFActionEnum
        Get
            Return m_EOFAction
        End Get
        Set
            ' Read only by Button_Click after MoveNext reaches EOF.
            m_EOFAction = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(GetType(VBADODB.LockTypeEnum), "3")>
    Public Property LockType As VBADODB.LockTypeEnum
        Get
            Return m_LockType
        End Get
        Set
            m_LockType = Value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(0)>
    Public Property MaxRecords As Integer
        Get
            Return m_MaxRecords
        End Get
        Set
            m_MaxRecords = Value
        End Set
    End Property

    <DefaultValue("")>
    <Category("Data")>
    <Localizable(True)>
    Public Property RecordSource As String
        Get
            Return m_RecordSource
        End Get
        Set
            Value = Functions.FixNullString(Value)
            ' Same rule as ConnectionString: only an actual change closes the current recordset.
            If m_RecordSource <> Value Then CloseTheRecordset()
            m_RecordSource = Value
        End Set
    End Property


    ' Adc properties

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset As VBADODB.Recordset
        ' Sets and gets the ADC's underlying ADO Recordset object.
        Get
            ' Lazy open on first read. The result can still be Nothing in design mode, during
            ' initialization, when either required setting is empty, or when opening failed.
            If m_Recordset Is Nothing Then CreateTheRecordset()
            Return m_Recordset
        End Get
        Set
            ' WithEvents rebinds the handlers to the new object; the previous recordset is not
            ' closed here.
            m_Recordset = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new Connection and Recordset from the stored settings, opens them, moves to the
    ''' first record if there is one, and then notifies the base class.
    ''' </summary>
    Protected Overrides Sub CreateTheRecordset()
        ' Creates the underlying Recordset object, if possible
        If DesignMode OrElse ObjectIsInitializing() Then Exit Sub

        ' Do nothing if the ConnectionString and RecordSource settings are incomplete
        If ConnectionString.Length = 0 OrElse RecordSource.Length = 0 Then Exit Sub

        ' Any failure from Connection.Open or Recordset.Open jumps to ErrHandler. A bad connection
        ' string therefore raises the Error event or shows a message, not an exception to the
        ' caller.
        On Error GoTo ErrHandler

        ' Reset this flag, to consider a failures in the recordset creation as an error
        RefreshPending = False

        ' Clear the DataChanged flag of the bound controls
        For Each ctrl As IVB6BoundControl In BoundControls
            ' Bound controls start unchanged for the new recordset, so no earlier edit is taken as
            ' pending.
            ctrl.DataChanged = False
        Next

        ' Create and open the underlying connection and recordset
        Dim conn As VBADODB.Connection = New VBADODB.Connection()
        ' CursorLocation is set on the Connection here and on the Recordset below.
        conn.CursorLocation = CursorLocation
        conn.CommandTimeout = CommandTimeout
        conn.ConnectionTimeout = ConnectionTimeout
        ' Note: setting the Mode property on an opened connection is not allowed
        conn.Mode = Mode
        ' Example: with the default Mode (adModeUnknown) the connection is opened as
        ' adModeReadWrite; any other Mode is used unchanged.
        If conn.Mode = VBADODB.ConnectModeEnum.adModeUnknown Then conn.Mode = VBADODB.ConnectModeEnum.adModeReadWrite
        conn.Open(ConnectionString, UserName, Password)
        ' Then, open the underlying recordset
        IgnoreRecordsetEvents = True
        ' Assigned through the property so WithEvents binds the handlers. IgnoreRecordsetEvents is
        ' already True, so events raised during Open are dropped.
        Recordset = New VBADODB.Recordset()
        Recordset.CacheSize = CacheSize
        Recordset.CursorLocation = CursorLocation
        Recordset.CursorType = CursorType
        Recordset.LockType = LockType
        Recordset.MaxRecords = MaxRecords
        ' NOTE: calling the 5-parameter overload, assuming Default values for CursorType and LockType parameters
        Recordset.Open(RecordSource, conn)
        IgnoreRecordsetEvents = False
        ' An empty recordset is at both BOF and EOF, where MoveFirst would fail. Events are
        ' re-enabled by now, so the MoveComplete from MoveFirst loads the first record into the
        ' bound controls.
        If Not (Recordset.BOF AndAlso Recordset.EOF) Then
            Recordset.MoveFirst()
        End If

        ' Reached only after a successful open; the error path skips this notification.
        OnDataSourceOpen()

        Exit Sub
    ErrHandler:
        'NOTE: the ConnectionString or RecordSource properties can't raise a trappable error.
        ' Therefore, we must show the error message here instead of letting the runtime system deal with it (the error 40000 in VB6).
        IgnoreRecordsetEvents = False
        ' Runs while Err still describes the failure, which ShowError depends on.
        ShowError()
    End Sub

    ''' <summary>
    ''' Closes and releases the Recordset and its Connection, then notifies the base class. Reading
    ''' Recordset afterwards creates a fresh pair.
    ''' </summary>
    Protected Overrides Sub CloseTheRecordset()
        ' Close and release the underlying Recordset and Connection objects, if possible
        If m_Recordset Is Nothing Then Exit Sub

        ' The connection is captured before the recordset is released, because afterwards it is no
        ' longer reachable. If ActiveConnection holds no Connection object, the connection step is
        ' skipped.
        Dim conn As VBADODB.Connection = TryCast(Recordset.ActiveConnection, VBADODB.Connection)
        ' State is a bit mask, so the open bit is tested rather than compared for equality.
        If (CType(Recordset.State, VBADODB.ObjectStateEnum) And VBADODB.ObjectStateEnum.adStateOpen) <> 0 Then
            ' A pending edit on a current record is cancelled, not saved, so Close does not fail
            ' over it.
            If Not Recordset.BOF AndAlso Not Recordset.EOF AndAlso Recordset.EditMode <> VBADODB.EditModeEnum.adEditNone Then
                Recordset.CancelUpdate()
            End If
            Recordset.Close()
        End If
        ' Drops the COM reference at once instead of waiting for garbage collection. Clearing the
        ' field lets the next Recordset read create a new one.
        If Marshal.IsComObject(Recordset) Then Marshal.ReleaseComObject(Recordset)
        m_Recordset = Nothing

        If Not conn Is Nothing Then
            If (CType(conn.State, VBADODB.ObjectStateEnum) And VBADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                ' The connection is closed only if it is still open, and its COM reference is
                ' released the same way.
                conn.Close()
            End If
            If Marshal.IsComObject(conn) Then Marshal.ReleaseComObject(conn)
        End If

        ' Raised only when a recordset existed, because the method returns early otherwise.
        OnDataSourceClose()
    End Sub

    Protected Overrides Property UnderlyingRecordset As Object
        Get
            ' Goes through Recordset, so the base class reading it also triggers the lazy open.
            Return Recordset
        End Get
        Set
            ' A value that is not an ADO Recordset becomes Nothing.
            Recordset = TryCast(Value, VBADODB.Recordset)
        End Set
    End Property


    ' Adc events

    Public Event [Error] As VB6AdoDataErrorEventHandler

    Private Sub ShowError()
        ' Simulates a basic error trapping of the Data Control.
        Dim handled As Boolean = False
        ' Raises Error with details from the global Err object, so callers must invoke this while
        ' Err still holds the failure. Handlers set handled ByRef to suppress the message box.
        VB6AdoDataErrorEventDispatcher.Raise(Me, "Error", Err.Number, Err.Description, Err.Number, Err.Source, Err.HelpFile, Err.HelpContext, handled)
        ' Without a handler that marks the error as handled, the description is shown as a
        ' critical message box.
        If Not handled Then
            ' Simulates the basic error handling.
            VB6Methods.MsgBox6(Err.Description, vbCritical, "ADODC ERROR")
        End If
    End Sub

    Public Event EndOfRecordset As VB6EndOfRecordsetEventHandler

    ''' <summary>
    ''' Each handler below follows the same pattern: it drops the event while IgnoreRecordsetEvents
    ''' is set and otherwise re-raises it under the matching public event name, passing the ADO
    ''' arguments through.
    ''' </summary>
    Private Sub Recordset_EndOfRecordset(ByRef fMoreData As Boolean, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.EndOfRecordset
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        VB6EndOfRecordsetEventDispatcher.Raise(Me, NameOf(EndOfRecordset), fMoreData, adStatus, pRecordset)
    End Sub

    Public Event FieldChangeComplete As VB6FieldChangeCompleteEventHandler

    Private Sub Recordset_FieldChangeComplete(cFields As Integer, Fields As Object, pError As VBADODB.Error, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.FieldChangeComplete
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        VB6FieldChangeCompleteEventDispatcher.Raise(Me, NameOf(FieldChangeComplete), cFields, Fields, pError, adStatus, pRecordset)
    End Sub

    Public Event MoveComplete As VB6RecordsetChangeCompleteEventHandler

    Private Sub Recordset_MoveComplete(adReason As VBADODB.EventReasonEnum, pError As VBADODB.Error, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.MoveComplete
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        ' Controls are refreshed before the public MoveComplete runs, so its handlers already see
        ' the new record in the controls.
        UpdateBoundControls(adStatus, adReason)
        VB6RecordsetChangeCompleteEventDispatcher.Raise(Me, NameOf(MoveComplete), adReason, pError, adStatus, pRecordset)
    End Sub

    Public Event RecordChangeComplete As VB6RecordChangeCompleteEventHandler

    Private Sub Recordset_RecordChangeComplete(adReason As VBADODB.EventReasonEnum, cRecords As Integer, pError As VBADODB.Error, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.RecordChangeComplete
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        VB6RecordChangeCompleteEventDispatcher.Raise(Me, NameOf(RecordChangeComplete), adReason, cRecords, pError, adStatus, pRecordset)
    End Sub

    Public Event RecordsetChangeComplete As VB6RecordsetChangeCompleteEventHandler

    Private Sub Recordset_RecordsetChangeComplete(adReason As VBADODB.EventReasonEnum, pError As VBADODB.Error, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.RecordsetChangeComplete
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        VB6RecordsetChangeCompleteEventDispatcher.Raise(Me, NameOf(RecordsetChangeComplete), adReason, pError, adStatus, pRecordset)
    End Sub

    Public Event WillChangeField As VB6WillChangeFieldEventHandler

    Private Sub Recordset_WillChangeField(cFields As Integer, Fields As Object, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.WillChangeField
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        VB6WillChangeFieldEventDispatcher.Raise(Me, NameOf(WillChangeField), cFields, Fields, adStatus, pRecordset)
    End Sub

    Public Event WillChangeRecord As VB6WillChangeRecordEventHandler

    Private Sub Recordset_WillChangeRecord(adReason As VBADODB.EventReasonEnum, cRecords As Integer, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.WillChangeRecord
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        ' Control edits are written into the fields before the record changes and before user
        ' handlers run.
        UpdateRecordsetFields(adStatus, adReason)
        VB6WillChangeRecordEventDispatcher.Raise(Me, NameOf(WillChangeRecord), adReason, cRecords, adStatus, pRecordset)
    End Sub

    Public Event WillChangeRecordset As VB6WillChangeRecordsetEventHandler

    Private Sub Recordset_WillChangeRecordset(adReason As VBADODB.EventReasonEnum, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.WillChangeRecordset
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        ' The same transfer runs before a recordset-wide change, except on requery, which
        ' UpdateRecordsetFields skips.
        UpdateRecordsetFields(adStatus, adReason)
        VB6WillChangeRecordsetEventDispatcher.Raise(Me, NameOf(WillChangeRecordset), adReason, adStatus, pRecordset)
    End Sub

    Public Event WillMove As VB6WillChangeRecordsetEventHandler

    Private Sub Recordset_WillMove(adReason As VBADODB.EventReasonEnum, ByRef adStatus As VBADODB.EventStatusEnum, pRecordset As VBADODB.Recordset) Handles m_Recordset.WillMove
        ' Forwards the event, unless ignored
        If IgnoreRecordsetEvents Then Exit Sub
        ' Leaving a record first carries any control edits into its fields, so navigation does not
        ' lose them.
        UpdateRecordsetFields(adStatus, adReason)
        VB6WillChangeRecordsetEventDispatcher.Raise(Me, NameOf(WillMove), adReason, adStatus, pRecordset)
    End Sub

    ''' <summary>
    ''' Handles the four navigation buttons: each moves the recordset, applies BOFAction or
    ''' EOFAction at the ends, then enables or disables Previous and Next.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles btnMoveFirst.Click, btnMoveNext.Click, btnMovePrevious.Click, btnMoveLast.Click
        ' Do nothing if the recordset is missing or closed
        If Recordset Is Nothing OrElse Recordset.State = VBADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        ' A failing move, such as one rejected by a handler cancelling WillMove, is reported
        ' through ShowError.
        On Error GoTo ErrHandler

        ' Emulate the traversal behavior
        If sender Is btnMoveFirst Then
            Recordset.MoveFirst()
        ElseIf sender Is btnMovePrevious Then
            Recordset.MovePrevious()
            ' Example: on the first record, MovePrevious lands on BOF; with adDoMoveFirst the
            ' first record becomes current again, and any other BOFAction stays on BOF.
            If Recordset.BOF AndAlso BOFAction = VBADODC.BOFActionEnum.adDoMoveFirst Then Recordset.MoveFirst()
        ElseIf sender Is btnMoveNext Then
            Recordset.MoveNext()
            ' Example with three records: MoveNext from the third reaches EOF. adDoMoveLast
            ' returns to the third record, adDoAddNew starts a new record, and any other setting
            ' stays on EOF.
            If Recordset.EOF Then
                If EOFAction = VBADODC.EOFActionEnum.adDoMoveLast Then
                    Recordset.MoveLast()
                ElseIf EOFAction = VBADODC.EOFActionEnum.adDoAddNew Then
                    Recordset.AddNew()
                End If
            End If
        ElseIf sender Is btnMoveLast Then
            Recordset.MoveLast()
        End If

        ' Button states follow the final position. After an adDoMoveLast correction EOF is False,
        ' so Next stays enabled.
        btnMovePrevious.Enabled = Not Recordset.BOF
        btnMoveNext.Enabled = Not Recordset.EOF

        Exit Sub
    ErrHandler:
        'NOTE: the button navigation properties can't raises an trappable error. Therefore, we must show the error here instead of letting the runtime system deal with it.
        ShowError()
    End Sub

    ''' <summary>
    ''' Both overrides delegate to the Core methods, which hold the re-entry guard.
    ''' </summary>
    Protected Overrides Sub UpdateBoundControl(ctrl As IVB6BoundControl)
        ' Assigns a DataSource's field to to the ctrl Data Bound Control
        UpdateBoundControl_Core(ctrl)
    End Sub

    Protected Overrides Sub UpdateDataSource(ctrl As IVB6BoundControl)
        ' Read back from ctrl to the DataSource
        UpdateDataSource_Core(ctrl, BoundControls)
    End Sub

    ''' <summary>
    ''' The guard is cleared in Finally, so an exception from the transfer leaves later updates
    ''' possible and still reaches the caller.
    ''' </summary>
    Private Sub UpdateBoundControl_Core(ctrl As IVB6BoundControl)
        ' Assigns a DataSource's field to to the ctrl Data Bound Control
        If UpdatingBoundControls Then Exit Sub

        Try
            UpdatingBoundControls = True
            VB6Utils.UpdateBoundControl(Recordset, ctrl)
        Finally
            UpdatingBoundControls = False
        End Try
    End Sub

    ''' <summary>
    ''' otherBoundControls is passed through unchanged: the full list from UpdateDataSource, and
    ''' Nothing from UpdateRecordsetFields.
    ''' </summary>
    Private Sub UpdateDataSource_Core(ctrl As IVB6BoundControl, otherBoundControls As List(Of IVB6BoundControl))
        ' Read back from ctrl to the DataSource
        If UpdatingBoundControls Then Exit Sub

        Try
            UpdatingBoundControls = True
            ' Failures are caught and reported through the Error event or message box, so one
            ' control writing a value its field rejects does not throw into the caller.
            VB6Utils.UpdateDataSource(Recordset, ctrl, otherBoundControls)
        Catch ex As Exception
            ' A value the field can't take raises the Error event, as the other update errors do.
            ShowError()
        Finally
            UpdatingBoundControls = False
        End Try
    End Sub

    ''' <summary>
    ''' Each control is updated separately. A failure in one does not stop the rest; it turns the
    ''' ByRef status into adStatusErrorsOccurred, which the caller then forwards with MoveComplete.
    ''' </summary>
    Private Sub UpdateBoundControls(ByRef adStatus As VBADODB.EventStatusEnum, adReason As VBADODB.EventReasonEnum)
        ' Update each bound control from the DataSource
        For Each ctrl As IVB6BoundControl In BoundControls
            Try
                UpdateBoundControl_Core(ctrl)
            Catch ex As Exception
                adStatus = VBADODB.EventStatusEnum.adStatusErrorsOccurred
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes every bound control's value into the current record's fields and clears their
    ''' DataChanged flags. If the record was not already being edited, the writes are committed with
    ''' Move(0).
    ''' </summary>
    Private Sub UpdateRecordsetFields(ByRef adStatus As VBADODB.EventStatusEnum, adReason As VBADODB.EventReasonEnum)
        ' Update the Recordset fields from the bound controls
        If adReason = VBADODB.EventReasonEnum.adRsnRequery Then Exit Sub
        If updatingRecordsetFields Then Exit Sub
        updatingRecordsetFields = True
        ' Captured before any field writes, since writing fields starts an edit on a record that
        ' had none.
        Dim oldEditMode As VBADODB.EditModeEnum = Recordset.EditMode

        ' Send data from each bound control to the Recordset Fields
        For Each ctrl As IVB6BoundControl In BoundControls
            ' Nothing is passed as the other-controls list here.
            UpdateDataSource_Core(ctrl, Nothing)
            ' Reset the DataChanged flag for this control
            ctrl.DataChanged = False
        Next

        ' Was the record not being edited?
        If oldEditMode = VBADODB.EditModeEnum.adEditNone Then
            Try
                ' Ignore the events raised by the Move method
                IgnoreRecordsetEvents = True
                ' Events are ignored so this Move cannot re-enter the transfer or reach user
                ' handlers.
                Recordset.Move(0)
            Finally
                IgnoreRecordsetEvents = False
                updatingRecordsetFields = False
            End Try
        End If
        updatingRecordsetFields = False
    End Sub

    <DefaultValue(0)>
    <Obsolete("The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Orientation)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Orientation As Integer
        ' Indicates whether the control is horizontal or vertical.
        Get
            ' Always horizontal; only 0 can be assigned without error.
            Return 0
        End Get
        Set
            If Value <> 0 Then
                ' Non-zero assignments are reported as unsupported through VB6Errors.
                VB6Errors.UnsupportedMember(Me, "The Orientation property isn't supported. This property always returns 0-Horizontal. Assigning a non-zero value throws an exception.")
            End If
        End Set
    End Property

    <Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    <VB6Annotation(WarningID:=VB6WarningID.Object)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property [Object] As Object
        ' Provides access to the control's specific (native) members.
        ' This is a no-op. Its presence is for compatibility with VB6
        Get
            ' Returns the control itself, so code written against the VB6 Object property keeps
            ' working.
            Return Me
        End Get
    End Property

    <Obsolete("The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception")>
    <VB6Annotation(WarningID:=VB6WarningID.ProgressBar_Negotiate)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Negotiate As Boolean
        Get
            ' Always False; only False can be assigned without error.
            Return False
        End Get
        Set
            If Value Then
                VB6Errors.UnsupportedMember(Me, "The Negotiate property isn't supported. This property always returns False. Assigning a True value throws an exception")
            End If
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property Appearance As VBADODC.AppearanceEnum
        Get
            ' Always ad3DBevel; any other value is reported as unsupported.
            Return VBADODC.AppearanceEnum.ad3DBevel
        End Get
        Set
            If Value <> VBADODC.AppearanceEnum.ad3DBevel Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
            End If
        End Set
    End Property


    ' Drag&drop events

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    ''' <summary>
    ''' Kept separately from AllowDrop so the VB6 constant can be read back exactly as it was
    ''' assigned.
    ''' </summary>
    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone

    <Category("Behavior")>
    <Localizable(True)>
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    Public Property OLEDropMode As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than vbOLEDropNone turns on WinForms dropping, which is what makes
            ' the drag overrides below fire.
            AllowDrop = CBool(value <> VBRUN.OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Public Sub OLEDrag()
        ' Hands the control to the shared helper that starts a VB6-style OLE drag.
        VB6Utils.StartOLEDragDrop(CType(Me, IVB6Control))
    End Sub

#Region "Drag&drop overrides"
    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        ' Each drag override calls the base first, then translates the WinForms event into a VB6
        ' OLEDragOver with the matching state: enter, over or leave.
        VB6Utils.DispatchOLEDragOverEvent(CType(Me, IVB6Control), e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(CType(Me, IVB6Control), e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' NOTE: this event provides no DragEventArgs, so we must synthesise one just for the DispatchOLEDragOverEvent method
        Dim args As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ' The synthesized arguments carry no data, zero key state and a zero position, with all
        ' effects allowed.
        VB6Utils.DispatchOLEDragOverEvent(CType(Me, IVB6Control), args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ' A drop becomes the VB6 OLEDragDrop event through the shared dispatcher.
        VB6Utils.DispatchOLEDragDropEvent(CType(Me, IVB6Control), e)
    End Sub

#End Region

End Class
