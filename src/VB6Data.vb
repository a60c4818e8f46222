' Emulates the VB6 Data control as a WinForms control over DAO. It opens a DAO database and
' recordset from its connection properties, copies the current record's field values into bound
' controls, writes changed values back, and moves the record pointer with four navigation buttons.
' Setting Connect, DatabaseName, RecordSource or Database to a new value closes the open
' recordset. The Recordset getter reopens it lazily through CreateTheRecordset, so a property
' change takes effect on the next access. Navigation and form closing first pass through
' CheckValidateError, which raises Validate and saves pending edits with UpdateRecord. DAO errors
' during opening and navigation go to CheckErrorEvent, which raises Error and can show a message
' box.
Imports DorteTia.VB6Library.Functions
Imports DorteTia.VB6Library.Events
Imports VB = Microsoft.VisualBasic
Imports DAO
Imports System.ComponentModel

<System.ComponentModel.DefaultEvent("Validate")>
<VB6Object("VB.Data", DependsOnAssemblies:="DAO.dll")>
Public Class VB6Data
    Inherits VB6DataControlBase

#Region "Properties"
    Private m_Connect As String = ""
    <Category("Data")>
    <DefaultValue("")>
    Public Property Connect() As String
        Get
            Return m_Connect
        End Get
        Set(ByVal value As String)
            ' A different connect string closes the current database and recordset, so the next
            ' Recordset read reopens them with the new value. Assigning the same value keeps what
            ' is open.
            If m_Connect <> value Then CloseTheRecordset()
            m_Connect = value
        End Set
    End Property

    Private m_DatabaseName As String = ""
    <Category("Data")>
    <DefaultValue("")>
    Public Property DatabaseName() As String
        Get
            Return m_DatabaseName
        End Get
        Set(ByVal value As String)
            ' As with Connect, a new file name forces a close, and the database is reopened lazily
            ' on the next Recordset read.
            If m_DatabaseName <> value Then CloseTheRecordset()
            m_DatabaseName = value
        End Set
    End Property

    Private m_DefaultCursorType As VBRUN.DefaultCursorTypeConstants = VBRUN.DefaultCursorTypeConstants.vbUseDefaultCursor
    <DefaultValue(GetType(VBRUN.DefaultCursorTypeConstants), "0")>
    <Category("Data")>
    Public Property DefaultCursorType() As VBRUN.DefaultCursorTypeConstants
        Get
            Return m_DefaultCursorType
        End Get
        Set(ByVal value As VBRUN.DefaultCursorTypeConstants)
            m_DefaultCursorType = value
        End Set
    End Property

    Private m_DefaultType As Short = 2
    <Category("Data")>
    <DefaultValue(2S)>
    Public Property DefaultType() As Short
        Get
            Return m_DefaultType
        End Get
        Set(ByVal value As Short)
            m_DefaultType = value
        End Set
    End Property

    ''' <summary>
    ''' This value is read only when CreateTheRecordset calls OpenDatabase. Changing it does not
    ''' affect a database that is already open until something closes it.
    ''' </summary>
    Private m_Exclusive As Boolean = False
    <Category("Data")>
    <DefaultValue(False)>
    Public Property Exclusive() As Boolean
        Get
            Return m_Exclusive
        End Get
        Set(ByVal value As Boolean)
            m_Exclusive = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer and not serialized. CreateTheRecordset applies it to
    ''' DBEngine.DefaultPassword only when it is non-empty.
    ''' </summary>
    Private m_Password As String = ""
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Password() As String
        Get
            Return m_Password
        End Get
        Set(ByVal value As String)
            m_Password = value
        End Set
    End Property

    Private m_UserName As String = ""
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Browsable(False)>
    Public Property UserName() As String
        Get
            Return m_UserName
        End Get
        Set(ByVal value As String)
            m_UserName = value
        End Set
    End Property

    ''' <summary>
    ''' Checked only by the Previous button. With vbMoveFirst, a MovePrevious that lands on BOF
    ''' steps back onto the first record. Any other value leaves the pointer at BOF.
    ''' </summary>
    Private m_BOFAction As VBRUN.DataBOFconstants = VBRUN.DataBOFconstants.vbMoveFirst
    <Category("Data")>
    <DefaultValue(GetType(VBRUN.DataBOFconstants), "0")>
    Public Property BOFAction() As VBRUN.DataBOFconstants
        Get
            Return m_BOFAction
        End Get
        Set(ByVal value As VBRUN.DataBOFconstants)
            m_BOFAction = value
        End Set
    End Property

    ''' <summary>
    ''' Checked only by the Next button when MoveNext lands on EOF. vbMoveLast steps back to the
    ''' last record. vbAddNew starts a new record after a Validate check. Any other value leaves the
    ''' pointer at EOF.
    ''' </summary>
    Private m_EOFAction As VBRUN.DataEOFConstants = VBRUN.DataEOFConstants.vbMoveLast
    <Category("Data")>
    <DefaultValue(GetType(VBRUN.DataEOFConstants), "0")>
    Public Property EOFAction() As VBRUN.DataEOFConstants
        Get
            Return m_EOFAction
        End Get
        Set(ByVal value As VBRUN.DataEOFConstants)
            m_EOFAction = value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing field shared with CreateTheRecordset and CloseTheRecordset. Nothing means no
    ''' recordset is open.
    ''' </summary>
    Private m_Recordset As DAO.Recordset
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Recordset() As DAO.Recordset
        Get
            ' Reading this property has a side effect: it tries to open a recordset when none is
            ' open. Every "Recordset Is Nothing" test in this class can therefore trigger an open.
            ' It still returns Nothing in design mode or when DatabaseName or RecordSource is
            ' empty.
            If m_Recordset Is Nothing Then CreateTheRecordset()
            Return m_Recordset
        End Get
        Set(ByVal value As DAO.Recordset)
            ' Assigning a different recordset closes the current recordset and database first.
            ' Reposition is raised only for a non-Nothing value. After assigning Nothing,
            ' UpdateControls reads the getter, which may immediately open a recordset from
            ' DatabaseName and RecordSource.
            If m_Recordset IsNot value Then
                CloseTheRecordset()
                m_Recordset = value
                If value IsNot Nothing Then Call VB6EventDispatcher.Raise(Me, "Reposition")
                UpdateControls()                    'Update the controls
            End If
        End Set
    End Property

    Private m_Options As Short = 0
    <Category("Data")>
    <DefaultValue(0S)>
    Public Property Options() As Short
        Get
            Return m_Options
        End Get
        Set(ByVal value As Short)
            m_Options = value
        End Set
    End Property

    Private m_ReadOnly As Boolean = False
    <DefaultValue(False)>
    <Category("Data")>
    Public Property [ReadOnly]() As Boolean
        Get
            Return m_ReadOnly
        End Get
        Set(ByVal value As Boolean)
            m_ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' CreateTheRecordset maps vbRSTypeTable to dbOpenTable and vbRSTypeSnapshot to dbOpenSnapshot.
    ''' Any other value opens a dynaset.
    ''' </summary>
    Private m_RecordsetType As Short = RecordsetTypeConstants.vbRSTypeDynaset
    <DefaultValue(1S)>
    <Category("Data")>
    Public Property RecordsetType() As Short
        Get
            Return m_RecordsetType
        End Get
        Set(ByVal value As Short)
            m_RecordsetType = value
        End Set
    End Property

    Private m_RecordSource As String = ""
    <Category("Data")>
    <DefaultValue("")>
    Public Property RecordSource() As String
        Get
            Return m_RecordSource
        End Get
        Set(ByVal value As String)
            If m_RecordSource <> value Then CloseTheRecordset()
            m_RecordSource = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Database() As DAO.Database
        Get
            Return m_Database
        End Get
        Set(ByVal value As DAO.Database)
            ' Assigning a different database object closes the open recordset and the current
            ' database before the new database is stored.
            If m_Database IsNot value Then CloseTheRecordset()
            m_Database = value
        End Set
    End Property
    Private m_Database As DAO.Database

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property EditMode() As Integer
        Get
            ' Reading EditMode may itself open the recordset. It reports dbEditNone when none can
            ' be opened.
            If Recordset IsNot Nothing Then
                Return Recordset.EditMode
            End If
            Return DAO.EditModeEnum.dbEditNone
        End Get
    End Property
#End Region

#Region "Inherited Methods"
    'Create the Recordset
    Protected Overrides Sub CreateTheRecordset()
        'Exit sub if in design mode
        If Me.DesignMode Then Exit Sub
        If ObjectIsInitializing() Then Exit Sub
        ' Both a database name and a record source are required. If either is empty, nothing is
        ' opened and m_Recordset stays Nothing.
        If String.IsNullOrEmpty(Me.DatabaseName) OrElse String.IsNullOrEmpty(Me.RecordSource) Then Exit Sub
        RefreshPending = False
        ' Captured so MyParentForm_FormClosing can raise Validate on unload. If the parent is not
        ' a VB6Form, TryCast yields Nothing and no unload validation happens.
        MyParentForm = TryCast(ParentForm, VB6Form)
        ' From here on, a failure in OpenDatabase, OpenRecordset or the first move jumps to
        ' ErrHandler, which raises the Error event. OnDataSourceOpen is then skipped.
        On Error GoTo ErrHandler
        'Clear any boundcontrol DataChanged flags
        For Each bndCtrl As IVB6BoundControl In BoundControls : bndCtrl.DataChanged = False : Next
        ' Example: RecordsetType = vbRSTypeSnapshot skips the Table branch, matches the Snapshot
        ' branch, and opens with dbOpenSnapshot.
        Dim RstType As DAO.RecordsetTypeEnum = DAO.RecordsetTypeEnum.dbOpenDynaset
        If Me.RecordsetType = RecordsetTypeConstants.vbRSTypeTable Then
            RstType = DAO.RecordsetTypeEnum.dbOpenTable
        ElseIf Me.RecordsetType = RecordsetTypeConstants.vbRSTypeSnapshot Then
            RstType = DAO.RecordsetTypeEnum.dbOpenSnapshot
        End If
        ' Each open uses a fresh DBEngine. Credentials are applied only when they are non-empty;
        ' otherwise the engine's defaults stay.
        Dim dbEngine As New DAO.DBEngine
        If Me.UserName.Length > 0 Then dbEngine.DefaultUser = Me.UserName
        If Me.Password.Length > 0 Then dbEngine.DefaultPassword = Me.Password
        m_Database = dbEngine.OpenDatabase(Me.DatabaseName, Me.Exclusive, Me.ReadOnly, Me.Connect)
        ' Options is passed as the DAO options argument. Missing.Value leaves the lock-edits
        ' argument unspecified.
        m_Recordset = m_Database.OpenRecordset(Me.RecordSource, RstType, Me.Options, System.Reflection.Missing.Value)
        'move to the first record
        If Recordset.BOF AndAlso Not Recordset.EOF Then Recordset.MoveFirst()
        'Update Controls
        UpdateControls()
        ' Raised only after the bound controls have been filled, so handlers see the first
        ' record's values.
        OnDataSourceOpen()
        Exit Sub
ErrHandler:
        ' CheckErrorEvent reads VB.Err, which On Error filled with the failing DAO call's error.
        CheckErrorEvent()
    End Sub

    'Close the Recordset
    Protected Overrides Sub CloseTheRecordset()
        ' Resume Next lets the cleanup continue past a failing Close or release. Each field is
        ' still set to Nothing and OnDataSourceClose is still raised.
        On Error Resume Next
        If m_Recordset IsNot Nothing Then
            ' m_Recordset is non-Nothing here, so this getter call does not trigger a reopen.
            Recordset.Close()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Recordset)
            m_Recordset = Nothing
        End If
        ' The database is closed and released together with the recordset, so the next open starts
        ' with a new DBEngine connection.
        If Database IsNot Nothing Then
            Database.Close()
            System.Runtime.InteropServices.Marshal.ReleaseComObject(Database)
            m_Database = Nothing
        End If
        OnDataSourceClose()
    End Sub

    ''' <summary>
    ''' Lets the base class reach the recordset untyped. Setting an object that is not a
    ''' DAO.Recordset becomes Nothing through TryCast.
    ''' </summary>
    Protected Overrides Property UnderlyingRecordset As Object
        Get
            Return Recordset
        End Get
        Set(ByVal value As Object)
            Recordset = TryCast(value, DAO.Recordset)
        End Set
    End Property

    ''' <summary>
    ''' One handler serves all four buttons, and the sender identifies the move. Each move first
    ''' passes CheckValidateError. A cancelled move exits before UpdateControls, Reposition and the
    ''' button-state update.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As EventArgs) Handles btnMovePrevious.Click, btnMoveNext.Click, btnMoveLast.Click, btnMoveFirst.Click
        ' The getter may open the recordset here. The click is ignored when no recordset can be
        ' opened.
        If Recordset Is Nothing Then Exit Sub
        On Error GoTo ErrHandler
        If sender Is btnMoveFirst Then
            'Move the record pointer to the first record
            If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionMoveFirst) Then Exit Sub
            Recordset.MoveFirst()
        ElseIf sender Is btnMovePrevious Then
            'Check the moveprevious request
            If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionMovePrevious) Then Exit Sub
            Recordset.MovePrevious()
            'If the recordset is BOF then handle the BOFaction
            If Recordset.BOF AndAlso BOFAction = VBRUN.DataBOFconstants.vbMoveFirst Then Recordset.MoveFirst()
        ElseIf sender Is btnMoveNext Then
            'Check the movenext request
            If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionMoveNext) Then Exit Sub
            Recordset.MoveNext()
            'If the recordset is EOF then handle the EOFaction
            If Recordset.EOF Then
                If EOFAction = VBRUN.DataEOFConstants.vbMoveLast Then
                    Recordset.MoveLast()
                ElseIf EOFAction = VBRUN.DataEOFConstants.vbAddNew Then
                    If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionAddNew) Then Exit Sub
                    Recordset.AddNew()
                End If
            End If
        ElseIf sender Is btnMoveLast Then
            'Move the record pointer to the last record
            If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionMoveLast) Then Exit Sub
            Recordset.MoveLast()
        End If
        'Update Controls, and raise event
        UpdateControls()
        VB6EventDispatcher.Raise(Me, "Reposition")
        ' Button states follow the final position. Example: on the first record, MovePrevious
        ' reaches BOF and BOFAction vbMoveFirst moves back to record 1. BOF is then false, so
        ' Previous stays enabled.
        btnMovePrevious.Enabled = Not Recordset.BOF
        btnMoveNext.Enabled = Not Recordset.EOF
        Exit Sub
ErrHandler:
        CheckErrorEvent()
    End Sub

    'Update the value of a BoundControl
    Protected Overrides Sub UpdateBoundControl(ctrl As IVB6BoundControl)
        ' Controls without a DataField are left untouched, even when a recordset is open.
        If Recordset Is Nothing Then Exit Sub
        If ctrl.DataField.Length = 0 Then Exit Sub
        Dim newvalue As Object = Nothing
        ' At BOF or EOF the control receives Nothing instead of a field value. An unknown field
        ' name throws here, and UpdateControls swallows the error.
        If Not Recordset.BOF AndAlso Not Recordset.EOF Then newvalue = Recordset.Fields(ctrl.DataField).Value
        ctrl.BoundValue = newvalue
        ' The flag is cleared so CheckPendingChanges does not treat the freshly loaded value as a
        ' user edit.
        ctrl.DataChanged = False
    End Sub

    'Update the value of the DataSource
    Protected Overrides Sub UpdateDataSource(ctrl As IVB6BoundControl)
        'Do nothing
    End Sub

    ''' <summary>
    ''' The base refresh runs first. Reposition is raised only if a recordset is open or can be
    ''' opened.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
        If Recordset Is Nothing Then Exit Sub
        'Raise the Reposition event 
        VB6EventDispatcher.Raise(Me, "Reposition")
    End Sub
#End Region

#Region "Public Methods"
    'Update all Controls
    Public Sub UpdateControls()
        ' Each control is refreshed in its own Try, so one bad DataField does not stop the other
        ' controls from updating.
        If Recordset Is Nothing Then Exit Sub
        For Each BoundCtrl As IVB6BoundControl In BoundControls
            Try
                UpdateBoundControl(BoundCtrl)
            Catch ex As Exception
                'Do nothing
            End Try
        Next
    End Sub

    'Update the record
    Public Sub UpdateRecord()
        ' Writes pending bound-control edits into the current record. It exits without writing
        ' when there is no recordset, when ReadOnly is set, or when the database reports it is not
        ' updatable.
        If Recordset Is Nothing Then Exit Sub
        If Me.ReadOnly Then Exit Sub
        If Database IsNot Nothing AndAlso Not Database.Updatable Then Exit Sub
        Dim newvalue As Object
        ' Nothing is written while the pointer is at BOF.
        If Not Recordset.BOF Then
            ' At EOF, writing happens only if an edit is already in progress, such as after AddNew
            ' from EOFAction.
            If Recordset.EOF AndAlso Recordset.EditMode = 0 Then Exit Sub
            ' With no edit in progress, Edit starts only if some control has a pending change.
            ' Example: one bound textbox was typed into, so Edit runs, one field is assigned, and
            ' Update commits it.
            If Recordset.EditMode = 0 Then
                If Not CheckPendingChanges() Then Exit Sub
                Recordset.Edit()
            End If
            For Each BoundCtrl As IVB6BoundControl In BoundControls
                ' Only changed controls with a DataField are written. If an assignment fails, the
                ' error is swallowed and that control keeps DataChanged set.
                If BoundCtrl.DataField.Length <> 0 AndAlso BoundCtrl.DataChanged Then
                    Try
                        newvalue = BoundCtrl.BoundValue
                        Recordset.Fields(BoundCtrl.DataField).Value = newvalue
                        BoundCtrl.DataChanged = False
                    Catch ex As Exception
                        'Do nothing
                    End Try
                End If
            Next
            ' Commits when an edit or add is active. If no control had a change during an active
            ' AddNew, this still commits the empty new record.
            If Recordset.EditMode <> 0 Then Recordset.Update()
        End If
    End Sub
#End Region

#Region "Events"
    Public Event [Error] As VB6DataEventHandler
    Public Event Reposition As VB6EventHandler
    Public Event Validate As VB6DataEventHandler

    ''' <summary>
    ''' Declared WithEvents so FormClosing reaches MyParentForm_FormClosing. It is assigned in
    ''' CreateTheRecordset.
    ''' </summary>
    Private WithEvents MyParentForm As VB6Form
    Private Sub MyParentForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyParentForm.FormClosing
        ' If a Validate handler sets the action to vbDataActionCancel, the form stays open.
        If Not CheckValidateError(VBRUN.DataValidateConstants.vbDataActionUnload) Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' l_Cancel starts as vbDataErrDisplay and is checked after Error is raised. If a handler
    ''' changes it through the dispatcher, the message box with the DAO error description is
    ''' suppressed.
    ''' </summary>
    Private Sub CheckErrorEvent()
        'Run the Error event
        Dim l_Cancel As Short = VBRUN.DataErrorConstants.vbDataErrDisplay, l_ErrorNumber As Short = CShort(VB.Err.Number)
        VB6DataEventDispatcher.Raise(Me, "Error", l_ErrorNumber, l_Cancel)
        If l_Cancel = VBRUN.DataErrorConstants.vbDataErrDisplay Then VB6Methods.MsgBox6(VB.Err.Description, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "Microsoft Visual Basic")
    End Sub

    ''' <summary>
    ''' Raises Validate with the action and a save flag. CShort(True) is -1, so the flag is -1 when
    ''' changes are pending and 0 otherwise. Handlers may clear the flag to skip saving or set the
    ''' action to cancel. The record is saved whenever the flag stays nonzero, even for a cancelled
    ''' action. The function returns False only for a cancel.
    ''' </summary>
    Private Function CheckValidateError(action As Integer) As Boolean
        Dim l_Hasfocus As Short = CShort(CheckPendingChanges())
        Dim l_Action As Short = CShort(action)
        VB6DataEventDispatcher.Raise(Me, "Validate", l_Action, l_Hasfocus)
        ' Copies back the action as the handlers left it, so the cancel test below sees their
        ' choice.
        action = l_Action
        'If the Validate event doesn't cancel the changes, update the record
        If l_Hasfocus <> 0 Then UpdateRecord()
        Return action <> VBRUN.DataValidateConstants.vbDataActionCancel
    End Function

    ''' <summary>
    ''' Returns True as soon as any bound control that has a DataField reports DataChanged. Controls
    ''' without a DataField never count.
    ''' </summary>
    Private Function CheckPendingChanges() As Boolean
        For Each BoundCtrl As IVB6BoundControl In BoundControls
            If BoundCtrl.DataField.Length > 0 AndAlso BoundCtrl.DataChanged Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Reposition is raised before the controls are refreshed, so handlers still see the previous
    ''' values in bound controls.
    ''' </summary>
    Public Sub RaiseRepositionEvent()
        VB6EventDispatcher.Raise(Me, "Reposition")
        UpdateControls()
    End Sub
#End Region

#Region "Properties: Visual Properties"
    Private m_MousePointer As VBRUN.MousePointerConstants = VBRUN.MousePointerConstants.vbDefault
    <DefaultValue(GetType(VBRUN.MousePointerConstants), "0")>
    <Browsable(False)>
    Public Shadows Property MousePointer() As VBRUN.MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As VBRUN.MousePointerConstants)
            ' The cursor is recomputed from the new pointer and the current icon, so both
            ' properties stay in step.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    Private m_MouseIcon As System.Drawing.Bitmap
    <Browsable(False)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)>
    <DefaultValue(GetType(System.Drawing.Bitmap), Nothing)>
    Public Shadows Property MouseIcon() As System.Drawing.Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As System.Drawing.Bitmap)
            ' Mirrors MousePointer: the cursor is rebuilt from the stored pointer and the new
            ' icon.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property
    Public Shadows Event Resize As VB6EventHandler
    Protected Overrides Sub OnResize(eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        ' The VB6-style Resize fires after the base class has handled the resize.
        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub
#End Region

#Region "Properties: Irrelevant"
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            ' Maps the WinForms enum to a Boolean. Inherit and No both read as False.
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(value As Boolean)
            MyBase.RightToLeft = Functions.IIF(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontName As String
        Get
            Return Font.Name
        End Get
        Set(value As String)
            ' Font is immutable, so a whole new Font is built that keeps the size and style.
            ' Assigning the current name creates nothing.
            If value <> FontName Then Font = New System.Drawing.Font(value, Font.Size, Font.Style)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontSize As Single
        Get
            Return Font.Size
        End Get
        Set(value As Single)
            ' Same approach as FontName: the name and style are kept and only the size changes.
            If value <> FontSize Then Font = New System.Drawing.Font(Font.Name, value, Font.Style)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontBold As Boolean
        Get
            Return Font.Bold
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontItalic As Boolean
        Get
            Return Font.Italic
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontStrikethru As Boolean
        Get
            Return Font.Strikeout
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Strikeout, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property FontUnderline As Boolean
        Get
            Return Font.Underline
        End Get
        Set(value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, System.Drawing.FontStyle.Underline, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
    <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
    Public Shadows Property Appearance As VB6AppearanceConstants
        Get
            ' Always reports ThreeD. Assigning any other value is reported through
            ' UnsupportedMember.
            Return VB6AppearanceConstants.ThreeD
        End Get
        Set(value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.ThreeD Then VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
        End Set
    End Property
#End Region

#Region "Ole Drag And Drop Properties"
    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler
    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler
    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler
    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler
    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler
    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDropMode As VBRUN.OLEDropConstants = VBRUN.OLEDropConstants.vbOLEDropNone
    <DefaultValue(GetType(VBRUN.OLEDropConstants), "0")>
    <Category("Behavior")>
    <Localizable(True)>
    Public Shadows Property OLEDropMode() As VBRUN.OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(ByVal value As VBRUN.OLEDropConstants)
            m_OLEDropMode = value
            ' Drops are allowed for every mode except vbOLEDropNone.
            AllowDrop = value <> VBRUN.OLEDropConstants.vbOLEDropNone
        End Set
    End Property

    Public Shadows Sub OLEDrag()
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(e As DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, VBRUN.DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        'There is no available event args. Create a dummy one.
        Dim args As DragEventArgs = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, args, VBRUN.DragOverConstants.vbLeave)
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
#End Region

End Class
