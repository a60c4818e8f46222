' Wraps RDO as a VB6-style remote data control on a WinForms surface: its properties hold
' connection, query and cursor settings, and the first read of Resultset at run time calls
' CreateTheRecordset. That method builds an rdoEngine, takes its first environment, opens a
' connection, prepares a query, opens the resultset and pushes the current row into every bound
' control. Changing Connect, DataSourceName, SQL, Environment or Resultset closes the open
' resultset, so the next access reopens it with the new settings. The navigation buttons and form
' closing first go through CheckValidateError, which raises Validate and may write pending edits
' through UpdateRow. After a move, the buttons refresh the bound controls and raise Reposition.
' Errors in the opening and navigation paths go to ShowError, which raises Error and otherwise
' shows a message box.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Windows.Forms
Imports RDO
Imports DorteTia.VB6Library.Events
Imports System.Drawing

''' <summary>
''' The VB6Object attribute ties this class to MSRDC.MSRDC, skips QueryType, and maps the VB6 names
''' RecordSource and RecordsetType onto SQL and ResultsetType.
''' </summary>
<DefaultEvent("Validate"), _
VB6Object("MSRDC.MSRDC", DependsOnAssemblies:="RDO.dll", IgnoreMembers:="QueryType", _
          TranslateProperties:="RecordSource=SQL,RecordsetType=ResultsetType")> _
Public Class VB6RemoteData
    Inherits VB6DataControlBase

#Region "Fields"

    ''' <summary>
    ''' BatchSize, UpdateCriteria and UpdateOperation are cached here while no resultset is open and
    ''' copied onto it in CreateTheRecordset; the other settings are only read when a resultset is
    ''' opened.
    ''' </summary>
    Private m_BatchSize As Integer = 15
    Private m_Connect As String = ""
    Private m_DataSourceName As String = ""
    Private m_CursorDriver As MSRDC.CursorDriverConstants = MSRDC.CursorDriverConstants.rdUseIfNeeded
    Private m_Password As String = ""
    Private m_UserName As String = ""
    Private m_BOFAction As MSRDC.BOFActionConstants = MSRDC.BOFActionConstants.rdMoveFirst
    Private m_EOFAction As MSRDC.EOFActionConstants = MSRDC.EOFActionConstants.rdMoveLast
    Private m_Options As Short = 0
    Private m_ReadOnly As Boolean = False
    Private m_ResultsetType As MSRDC.ResultsetTypeConstants = MSRDC.ResultsetTypeConstants.rdOpenKeyset
    Private m_SQL As String = ""
    Private m_QueryTimeout As Integer = 30
    Private m_LoginTimeout As Integer = 15
    Private m_Prompt As MSRDC.PromptConstants = MSRDC.PromptConstants.rdDriverCompleteRequired
    Private m_ErrorThreshold As Integer = -1
    Private m_KeysetSize As Integer = 0
    Private m_LockType As MSRDC.LockTypeConstants = MSRDC.LockTypeConstants.rdConcurRowver
    Private m_LogMessages As String = ""
    Private m_MaxRows As Integer = 0
    Private m_RowsetSize As Integer = 100
    ''' <summary>
    ''' Both COM objects are owned by this control: CreateTheRecordset fills them and
    ''' CloseTheRecordset closes and releases them and sets them to Nothing.
    ''' </summary>
    Private m_Environment As rdoEnvironment
    Private m_Resultset As rdoResultset
    Private m_UpdateCriteria As Short = 0
    Private m_UpdateOperation As Short = 0
    Private m_Version As String = ""

#End Region 'Fields

#Region "Overrides"

#Region "Properties"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property BatchCollisionCount As Integer
        Get
            ' Reading Resultset can itself open the resultset, so this raises only when opening is
            ' skipped or fails.
            If Resultset Is Nothing Then
                Err.Raise(&H80004005, , "Resultset not available.")
            End If
            Return Resultset.BatchCollisionCount
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property BatchCollisionRows As Object
        Get
            If Resultset Is Nothing Then
                Err.Raise(&H80004005, , "Resultset not available.")
            End If
            Return Resultset.BatchCollisionRows
        End Get
    End Property

    ''' <summary>
    ''' Reading this at run time goes through Resultset and so may open the connection; with an open
    ''' resultset the live value wins over the cached one.
    ''' </summary>
    <Category("Data"), _
    DefaultValue(15)> _
    Public Property BatchSize As Integer
        Get
            If Resultset Is Nothing Then Return m_BatchSize
            Return Resultset.BatchSize
        End Get
        Set(ByVal value As Integer)
            ' Writing to both keeps the cache in step, so a later reopen reapplies the same value;
            ' e.g. setting 50 with no resultset stores 50 and CreateTheRecordset later copies it
            ' on.
            If Not Resultset Is Nothing Then Resultset.BatchSize = value
            m_BatchSize = value
        End Set
    End Property

    Public Sub BeginTrans()
        ' Transactions run on whatever environment is current, which is normally the one
        ' CreateTheRecordset took from the engine.
        CType(Environment, _rdoEnvironment).BeginTrans()
    End Sub

    Public Sub CommitTrans()
        CType(Environment, _rdoEnvironment).CommitTrans()
    End Sub

    Public Sub RollbackTrans()
        CType(Environment, _rdoEnvironment).RollbackTrans()
    End Sub

    Public Sub Cancel()
        If Not Resultset Is Nothing Then Resultset.Cancel()
    End Sub

    <Category("Data"), _
    DefaultValue("")> _
    Public Property Connect As String
        Get
            Return m_Connect
        End Get
        Set(ByVal value As String)
            value = FixNullString(value)
            ' A changed value closes the resultset so the next Resultset read reconnects with it;
            ' assigning the same string keeps the current connection.
            If m_Connect <> value Then CloseTheRecordset()
            m_Connect = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue("")> _
    Public Property DataSourceName As String
        Get
            Return m_DataSourceName
        End Get
        Set(ByVal value As String)
            value = FixNullString(value)
            If m_DataSourceName <> value Then CloseTheRecordset()
            m_DataSourceName = value
        End Set
    End Property

    <DefaultValue(MSRDC.CursorDriverConstants.rdUseIfNeeded), _
    Category("Data")> _
    Public Property CursorDriver As MSRDC.CursorDriverConstants
        Get
            Return m_CursorDriver
        End Get
        Set(ByVal value As MSRDC.CursorDriverConstants)
            m_CursorDriver = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue("")> _
    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = FixNullString(value)
        End Set
    End Property

    <Category("Data"), _
    DefaultValue("")> _
    Public Property UserName As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = FixNullString(value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property Connection As rdoConnection
        Get
            ' Only the environment's first connection is reported, which is the one
            ' CreateTheRecordset opens; with no environment or no connections this returns
            ' Nothing.
            If Not Environment Is Nothing AndAlso _
                Environment.rdoConnections.Count > 0 Then
                Return Environment.rdoConnections.Item(0)
            End If
            Return Nothing
        End Get
    End Property


    <Category("Behavior"), _
    DefaultValue(GetType(MSRDC.BOFActionConstants), "0")> _
    Public Property BOFAction As MSRDC.BOFActionConstants
        Get
            Return m_BOFAction
        End Get
        Set(ByVal value As MSRDC.BOFActionConstants)
            m_BOFAction = value
        End Set
    End Property


    <Category("Behavior"), _
    DefaultValue(GetType(MSRDC.EOFActionConstants), "0")> _
    Public Property EOFAction As MSRDC.EOFActionConstants
        Get
            Return m_EOFAction
        End Get
        Set(ByVal value As MSRDC.EOFActionConstants)
            m_EOFAction = value
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(CShort(0))> _
    Public Property Options As Short
        Get
            Return m_Options
        End Get
        Set(ByVal value As Short)
            m_Options = value
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(False)> _
    Public Property [ReadOnly] As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue(GetType(MSRDC.ResultsetTypeConstants), "1")> _
    Public Property ResultsetType As MSRDC.ResultsetTypeConstants
        Get
            Return m_ResultsetType
        End Get
        Set(ByVal value As MSRDC.ResultsetTypeConstants)
            m_ResultsetType = value
        End Set
    End Property

    ''' <summary>
    ''' SQL is required: CreateTheRecordset exits without opening anything while it is empty.
    ''' </summary>
    <Category("Data"), _
    DefaultValue("")> _
    Public Property SQL As String
        Get
            Return m_SQL
        End Get
        Set(ByVal value As String)
            value = FixNullString(value)
            If m_SQL <> value Then CloseTheRecordset()
            m_SQL = value
        End Set
    End Property



    ''' <summary>
    ''' Only values above zero are applied to the connection in CreateTheRecordset; zero or less
    ''' leaves the driver's own timeout.
    ''' </summary>
    <Category("Behavior"), _
    DefaultValue(30)> _
    Public Property QueryTimeout As Integer
        Get
            Return m_QueryTimeout
        End Get
        Set(ByVal value As Integer)
            m_QueryTimeout = value
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(15)> _
    Public Property LoginTimeout As Integer
        Get
            Return m_LoginTimeout
        End Get
        Set(ByVal value As Integer)
            m_LoginTimeout = value
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(MSRDC.PromptConstants.rdDriverCompleteRequired)> _
    Public Property Prompt As MSRDC.PromptConstants
        Get
            Return m_Prompt
        End Get
        Set(ByVal value As MSRDC.PromptConstants)
            m_Prompt = value
        End Set
    End Property

    <Category("Behavior"), _
    DefaultValue(-1)> _
    Public Property ErrorThreshold As Integer
        Get
            Return m_ErrorThreshold
        End Get
        Set(ByVal value As Integer)
            m_ErrorThreshold = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue(0)> _
    Public Property KeysetSize As Integer
        Get
            Return m_KeysetSize
        End Get
        Set(ByVal value As Integer)
            m_KeysetSize = value
        End Set
    End Property

    <Category("Data"), DefaultValue(MSRDC.LockTypeConstants.rdConcurRowver)> _
    Public Property LockType As MSRDC.LockTypeConstants
        Get
            Return m_LockType
        End Get
        Set(ByVal value As MSRDC.LockTypeConstants)
            m_LockType = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue("")> _
    Public Property LogMessages As String
        Get
            Return m_LogMessages
        End Get
        Set(ByVal value As String)
            m_LogMessages = value
        End Set
    End Property


    ''' <summary>
    ''' MaxRows and RowsetSize are only passed to the query when above zero, so 0 means the query's
    ''' default.
    ''' </summary>
    <Category("Data"), _
    DefaultValue(0)> _
    Public Property MaxRows As Integer
        Get
            Return m_MaxRows
        End Get
        Set(ByVal value As Integer)
            m_MaxRows = value
        End Set
    End Property

    <Category("Data"), _
    DefaultValue(100)> _
    Public Property RowsetSize As Integer
        Get
            Return m_RowsetSize
        End Get
        Set(ByVal value As Integer)
            m_RowsetSize = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property Environment As rdoEnvironment
        Get
            Return m_Environment
        End Get
        Set(ByVal value As rdoEnvironment)
            ' Setting a different environment closes the current resultset first;
            ' CloseTheRecordset clears m_Environment, and the new value is stored right after.
            If m_Environment IsNot value Then CloseTheRecordset()
            m_Environment = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property EditMode As Integer
        Get
            ' Unlike most getters here this still goes through Resultset, so it can open the
            ' resultset; 0 is returned when none is available.
            If Not Resultset Is Nothing Then
                Return Resultset.EditMode
            End If
            Return 0
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property Resultset As rdoResultset
        Get
            ' Lazy open: any read of this property, including the many Is Nothing checks in this
            ' class, can trigger CreateTheRecordset and with it a connection attempt.
            If m_Resultset Is Nothing Then CreateTheRecordset()
            Return m_Resultset
        End Get
        Set(ByVal value As rdoResultset)
            ' Assigning the same object does nothing; a different one closes the old resultset and
            ' environment, then Reposition is raised only for a non-Nothing value before the bound
            ' controls are refreshed.
            If m_Resultset IsNot value Then
                CloseTheRecordset()
                m_Resultset = value
                If Not value Is Nothing Then _
                    VB6EventDispatcher.Raise(Me, "Reposition")
                UpdateControls()
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property UpdateCriteria As Short
        Get
            ' Like BatchSize, reads prefer the live resultset and writes go to both the resultset
            ' and the cache.
            If Resultset Is Nothing Then Return m_UpdateCriteria
            Return Resultset.UpdateCriteria
        End Get
        Set(ByVal value As Short)
            If Not Resultset Is Nothing Then Resultset.UpdateCriteria = value
            m_UpdateCriteria = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Property UpdateOperation As Short
        Get
            If Resultset Is Nothing Then Return m_UpdateOperation
            Return Resultset.UpdateOperation
        End Get
        Set(ByVal value As Short)
            If Not Resultset Is Nothing Then Resultset.UpdateOperation = value
            m_UpdateOperation = value
        End Set
    End Property


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public ReadOnly Property Version As String
        Get
            ' Stays empty until CreateTheRecordset has read the engine's version.
            Return m_Version
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

    Protected Overrides Sub CreateTheRecordset()
        ' Opening is skipped in the designer, during initialization, without a DSN and connect
        ' string (both empty), or without SQL; in those cases Resultset stays Nothing.
        If DesignMode OrElse ObjectIsInitializing() Then Exit Sub
        If DataSourceName.Length = 0 AndAlso _
            Connect.Length = 0 Then
            Exit Sub
        End If
        If SQL.Length = 0 Then Exit Sub
        RefreshPending = False
        ' The parent form is kept so its FormClosing can be routed through Validate.
        MyParentForm = TryCast(ParentForm, VB6Form)
        On Error GoTo Overflow
        'Set data changed false
        Dim ctrl As IVB6BoundControl
        ' Bound controls start clean so that values about to be loaded are not seen as user edits
        ' by CheckPendingChanges.
        For Each ctrl In BoundControls
            ctrl.DataChanged = False
        Next

        ' Engine defaults are set before taking the first environment, and the environment gets
        ' the cursor driver and login timeout again directly.
        Dim oEng As New rdoEngine
        oEng.rdoDefaultCursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        oEng.rdoDefaultErrorThreshold = ErrorThreshold
        oEng.rdoDefaultLoginTimeout = LoginTimeout
        m_Version = oEng.rdoVersion
        m_Environment = oEng.rdoEnvironments.Item(0)
        m_Environment.CursorDriver = CType(CursorDriver, RDO.CursorDriverConstants)
        m_Environment.LoginTimeout = LoginTimeout
        ' Empty user name or password leaves the environment's own value unchanged.
        If UserName.Length > 0 Then m_Environment.UserName = UserName
        If Password.Length > 0 Then m_Environment.Password = Password

        Dim oCn As rdoConnection = CType(m_Environment, _rdoEnvironment).OpenConnection(CStr(DataSourceName), Prompt, [ReadOnly], Connect, Options)
        If QueryTimeout > 0 Then CType(oCn, _rdoConnection).QueryTimeout = CInt(QueryTimeout)
        oCn.LogMessages = LogMessages

        ' The query is prepared on the new connection so KeysetSize, LockType, MaxRows and
        ' RowsetSize can be set before the resultset opens.
        Dim ps As rdoQuery = oCn.CreateQuery("q1", SQL)
        ps.KeysetSize = KeysetSize
        ps.LockType = CType(LockType, RDO.LockTypeConstants)
        If MaxRows > 0 Then ps.MaxRows = MaxRows
        If RowsetSize > 0 Then ps.RowsetSize = RowsetSize
        m_Resultset = CType(ps, rdoPreparedStatement).OpenResultset(ResultsetType, LockType, Options)
        ' m_Resultset is already set here, so QueryCompleted handlers reading Resultset get it
        ' without reopening.
        VB6EventDispatcher.Raise(Me, "QueryCompleted")
        'manage not implemented properties
        On Error Resume Next
        m_Resultset.BatchSize = m_BatchSize
        m_Resultset.UpdateCriteria = m_UpdateCriteria
        m_Resultset.UpdateOperation = m_UpdateOperation
        On Error GoTo Overflow
        ' A resultset that opens before its first row but has rows is moved onto the first row so
        ' bound controls show data.
        If Resultset.BOF AndAlso Not Resultset.EOF Then Resultset.MoveFirst()
        UpdateControls()
        OnDataSourceOpen()
        Exit Sub
' Any error after the On Error line lands here and is reported through ShowError, leaving whatever
' part was already opened.
Overflow:
        ShowError()
    End Sub

    Protected Overrides Sub CloseTheRecordset()
        ' Every close and release step ignores errors so one failing COM call does not stop the
        ' rest of the cleanup.
        On Error Resume Next
        If Not m_Resultset Is Nothing Then
            Resultset.Close()
            ' Releasing the COM references frees the RDO objects now rather than at garbage
            ' collection.
            Runtime.InteropServices.Marshal.ReleaseComObject(Resultset)
            m_Resultset = Nothing
        End If
        If Not Environment Is Nothing Then
            Environment.Close()
            Runtime.InteropServices.Marshal.ReleaseComObject(Environment)
            m_Environment = Nothing
        End If

        If Not Connection Is Nothing Then
            Connection.Close()
            Runtime.InteropServices.Marshal.ReleaseComObject(Connection)
            Environment.rdoConnections.Remove(Connection)
        End If
        ' The base class is told the data source closed even when nothing was open.
        OnDataSourceClose()
    End Sub

    ''' <summary>
    ''' Gives the base class untyped access; a value that is not an rdoResultset becomes Nothing and
    ''' closes the current one.
    ''' </summary>
    Protected Overrides Property UnderlyingRecordset As Object
        Get
            Return Resultset
        End Get
        Set(ByVal value As Object)
            Resultset = TryCast(value, rdoResultset)
        End Set
    End Property

    Private Sub Button_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles btnMoveFirst.Click, btnMoveLast.Click, btnMoveNext.Click, btnMovePrevious.Click
        ' Each branch passes its action code to Validate (1 first, 2 previous, 3 next, 4 last, 5
        ' add new) and stops if the handler cancels.
        If Resultset Is Nothing Then Exit Sub
        On Error GoTo Overflow
        If sender Is btnMoveFirst Then
            If Not CheckValidateError(1) Then
                Exit Sub
            End If
            Resultset.MoveFirst()
        ElseIf sender Is btnMovePrevious Then
            If Not CheckValidateError(2) Then
                Exit Sub
            End If
            Resultset.MovePrevious()
            ' With BOFAction rdMoveFirst, stepping back past the first row lands on it again
            ' instead of staying before it.
            If Resultset.BOF AndAlso BOFAction = MSRDC.BOFActionConstants.rdMoveFirst _
            Then Resultset.MoveFirst()
        ElseIf sender Is btnMoveNext Then
            If Not CheckValidateError(3) Then
                Exit Sub
            End If
            Resultset.MoveNext()
            ' E.g. at the last row MoveNext reaches EOF; with rdMoveLast it returns to the last
            ' row, with rdAddNew it asks Validate again with code 5 before adding a new row.
            If Resultset.EOF Then
                If EOFAction = MSRDC.EOFActionConstants.rdMoveLast Then
                    CType(Resultset, _rdoResultset).MoveLast()
                ElseIf EOFAction = MSRDC.EOFActionConstants.rdAddNew Then
                    If Not CheckValidateError(5) Then
                        Exit Sub
                    End If
                    Resultset.AddNew()
                End If
            End If
        ElseIf sender Is btnMoveLast Then
            If Not CheckValidateError(4) Then
                Exit Sub
            End If
            CType(Resultset, _rdoResultset).MoveLast()
        End If
        UpdateControls()
        VB6EventDispatcher.Raise(Me, "Reposition")
        ' The buttons are enabled from the final position, so after a rdMoveLast bounce EOF is
        ' false and Next stays enabled.
        btnMovePrevious.Enabled = Not Resultset.BOF
        btnMoveNext.Enabled = Not Resultset.EOF
        Exit Sub
' Navigation errors, including ones from Validate handlers, are reported here instead of escaping
' the click handler.
Overflow:
        ShowError()
    End Sub

    Protected Overrides Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
        If Resultset Is Nothing Then Exit Sub
        If ctrl.DataField.Length = 0 Then Exit Sub
        Dim value As Object = Nothing
        ' Before the first or past the last row each bound control receives Nothing.
        If Not Resultset.BOF AndAlso Not Resultset.EOF Then
            value = Resultset.rdoColumns.Item(ctrl.DataField).Value
        End If
        ctrl.BoundValue = value
        ' Loading a value resets DataChanged, so only later user edits count as pending changes.
        ctrl.DataChanged = False
    End Sub

    Protected Overrides Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)

    End Sub

    Public Overrides Sub Refresh()
        MyBase.Refresh()
        If Not Resultset Is Nothing Then _
            VB6EventDispatcher.Raise(Me, "Reposition")
    End Sub

    Public Sub UpdateControls()
        If Resultset Is Nothing Then Exit Sub
        ' One control failing, for example with a DataField not in the resultset, is skipped so
        ' the others still update.
        For Each ctrl In BoundControls
            Try
                UpdateBoundControl(ctrl)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub UpdateRow()
        If Resultset Is Nothing Then Exit Sub
        ' Nothing is written when the control is read-only, the resultset is not updatable, or the
        ' position is before the first row.
        If [ReadOnly] Then Exit Sub
        If Not Resultset Is Nothing AndAlso Not Resultset.Updatable Then Exit Sub
        If Not Resultset.BOF Then
            ' Past the last row writing only happens when an edit or AddNew is already in
            ' progress.
            If Resultset.EOF AndAlso Resultset.EditMode = 0 Then Exit Sub
            If Resultset.EditMode = 0 Then
                ' A fresh Edit is started only if some bound control has a changed value, so an
                ' untouched row is never put into edit mode.
                If Not CheckPendingChanges() Then Exit Sub
                Resultset.Edit()
            End If
            For Each ctrl In BoundControls
                If ctrl.DataField.Length = 0 Then Continue For
                ' Only changed, bound controls are copied; each one is marked clean once its
                ' column accepts the value, and a failing one keeps its flag.
                If Not ctrl.DataChanged Then Continue For
                Try
                    Dim v As Object = ctrl.BoundValue
                    Resultset.rdoColumns.Item(ctrl.DataField).Value = v
                    ctrl.DataChanged = False
                Catch ex As Exception
                End Try
            Next
            ' Update runs only when the resultset is in edit or add mode, which also covers a row
            ' started by AddNew in Button_Click.
            If Resultset.EditMode <> 0 Then Resultset.Update()
        End If
    End Sub

#Region "Events"

    Public Event [Error] As VB6RemoteDataErrorEventHandler

    Public Event Reposition As VB6EventHandler

    Public Event QueryCompleted As VB6EventHandler

    Public Event Validate As VB6DataEventHandler

#End Region 'Events

#Region "Handlers"

    ''' <summary>
    ''' Set in CreateTheRecordset; WithEvents lets the FormClosing handler below run for the parent
    ''' form.
    ''' </summary>
    Private WithEvents MyParentForm As VB6Form

    Private Sub MyParentForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) _
    Handles MyParentForm.FormClosing
        ' Closing uses action code 11; if the Validate handler sets the action to 0 the form stays
        ' open.
        If Not CheckValidateError(11) Then
            e.Cancel = True
        End If
    End Sub

#End Region 'Handlers

#Region "Methosa"

    Private Sub ShowError()
        Dim Handled As Boolean
        ' Handlers get the error details and can set Handled to suppress the default message box.
        VB6RemoteDataErrorEventDispatcher.Raise(Me, "Error", Err.Number, Err.Description, Err.Number, Err.Source, Err.HelpFile, Err.HelpContext, Handled)
        If Handled Then Exit Sub
        VB6Methods.MsgBox6(Err.Description, MsgBoxStyle.Critical, "MSRDC ERROR")
    End Sub

    ''' <summary>
    ''' CancelChanges starts as -1 when a bound control has unsaved changes and 0 otherwise; the
    ''' values read back after Validate decide the outcome: a nonzero CancelChanges writes the row
    ''' through UpdateRow, and an action of 0 returns False to cancel the move.
    ''' </summary>
    Private Function CheckValidateError(ByVal action As Integer) As Boolean
        Dim shortAction As Short = CShort(action)
        Dim CancelChanges As Short = CShort(CheckPendingChanges())
        VB6DataEventDispatcher.Raise(Me, _
            "Validate", shortAction, CancelChanges)
        action = shortAction
        If CancelChanges <> 0 Then UpdateRow()
        Return action <> 0
    End Function

    Private Function CheckPendingChanges() As Boolean
        ' A control counts only if it is bound to a field and flagged as changed.
        For Each ctrl In BoundControls
            If ctrl.DataField.Length > 0 AndAlso _
            ctrl.DataChanged Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Unlike Button_Click, this raises Reposition before refreshing the bound controls.
    ''' </summary>
    Public Sub RaiseRepositionEvent()
        VB6EventDispatcher.Raise(Me, "Reposition")
        UpdateControls()
    End Sub

#End Region 'Methods

#End Region 'Methods

#End Region 'Overrides

#Region "Hide or update base class properties"

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Overloads Property RightToLeft As Boolean
        Get
            ' Maps the WinForms RightToLeft enum to the Boolean form: only Yes reads as True, and
            ' False sets No.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = IIf(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
Public Overloads Property FontName() As String
        Get
            Return Font.Name
        End Get
        Set(ByVal Value As String)
            ' A new Font is built only when the name differs, keeping the current size and style.
            If Not Value = FontName Then Font = New Font(Value, Font.Size, Font.Style)
        End Set
    End Property


    ''' <summary>
    ''' FontSize property of the Font layer
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Overloads Property FontSize() As Single
        Get
            Return Font.Size
        End Get
        Set(ByVal Value As Single)
            ' Setting an unchanged size keeps the existing Font object.
            If Not Value = FontSize Then Font = New Font(Font.Name, Value, Font.Style)
        End Set
    End Property


    ''' <summary>
    ''' FontBold property of the Font layer
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
        Public Overloads Property FontBold() As Boolean
        Get
            Return Font.Bold
        End Get
        Set(ByVal Value As Boolean)
            ' Turning one style flag on or off is left to SetVB6FontStyle.
            SetVB6FontStyle(Me, FontStyle.Bold, Value)
        End Set
    End Property


    ''' <summary>
    ''' FontItalic property of the Font layer
    ''' </summary>
    <Browsable(False), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property FontItalic() As Boolean
        Get
            Return Font.Italic
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Italic, Value)
        End Set
    End Property

    ''' <summary>
    ''' FontStrikethru property of the Font layer
    ''' </summary>
    <Browsable(False), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property FontStrikethru() As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Strikeout, Value)
        End Set
    End Property


    ''' <summary>
    ''' FontUnderline property of the Font layer
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    Browsable(False)> _
    Public Overloads Property FontUnderline() As Boolean
        Get
            Return Font.Underline
        End Get
        Set(ByVal Value As Boolean)
            SetVB6FontStyle(Me, FontStyle.Underline, Value)
        End Set
    End Property

    <Obsolete("The Appearance property isn't supported. " & _
        "Assignigning a zero value throws an exception."), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
    VB6Annotation(WarningID:=VB6WarningID.Appearance), _
    Browsable(False)> _
    Public Overloads Property Appearance As MSRDC.AppearanceConstants
        Get
            ' Always reports rd3DBevel; assigning that value is accepted silently and any other
            ' value is passed to VB6Errors.UnsupportedMember.
            Return MSRDC.AppearanceConstants.rd3DBevel
        End Get
        Set(ByVal value As MSRDC.AppearanceConstants)
            If value <> MSRDC.AppearanceConstants.rd3DBevel Then
                VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. " & _
                "Assignigning a zero value throws an exception.")
            End If
        End Set
    End Property
#End Region

#Region "Resize handling"
    Public Event Resize As VB6EventHandler

    ''' <summary>
    ''' The base resize handling runs first, then the VB6-style Resize event is raised through the
    ''' dispatcher.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub
#End Region

End Class
