Imports DorteTia.VB6Library.Events

''' <summary> 
''' Common base for all data-bound intrisic controls
''' </summary> 
Partial Public Class VB6DataControlBase
    Inherits UserControl
    Implements IVB6Control, IVB6DataSource

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reports True only while the control is not yet on a form; otherwise the function falls
    ''' through and returns the default False.
    ''' </summary>
    Protected Function ObjectIsInitializing() As Boolean
        ' control is in initialization of designer
        If Me.FindForm Is Nothing Then Return True
    End Function

    ' Causes the Data control to refresh. This is done by re-binding (closing and then reopening) the record source.
    Public Overrides Sub Refresh()
        MyBase.Refresh()

        ' The flag is cleared before the recordset is built, so it stays False even if
        ' CreateTheRecordset throws.
        Me.RefreshPending = False
        Me.CreateTheRecordset()

        ' Re-runs the inner layout after the recordset is rebuilt, without a real size change.
        Me.OnResize(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Starts True because Refresh has not yet run for a new instance.
    ''' </summary>
    Private m_RefreshPending As Boolean = True

    ' True if Refresh() method must still be invoked
    Public Property RefreshPending() As Boolean
        Get
            Return m_RefreshPending
        End Get
        Protected Set(ByVal value As Boolean)
            m_RefreshPending = value
        End Set
    End Property

    ' Derived classes must override this to create the underlying recordset
    Protected Overridable Sub CreateTheRecordset()
    End Sub

    ' Derived classes must override this to close the underlying recordset
    Protected Overridable Sub CloseTheRecordset()
    End Sub

    ' Derived classes must provide a type-specific recordset property
    Protected Overridable Property UnderlyingRecordset() As Object Implements IVB6DataSource.UnderlyingRecordset
        Get
            ' The base class has no recordset, so this returns Nothing and the setter discards
            ' the value unless a derived class overrides it.
            Return Nothing
        End Get
        Set(ByVal value As Object)
            ' do nothing
        End Set
    End Property

    ' Generic properties
    Public Overloads Property Name() As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property
    ' the position in a control array (-1 if not part of one)
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ' the container for this control
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Property Container() As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ' the parent container for this control
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ' the position relative to the container's left edge
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property
    ' the control's width
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    ' Moves a control to a new location.
    Public Sub Move(ByVal left As Single, _
                    Optional ByVal top As Single = Single.MinValue, _
                    Optional ByVal width As Single = Single.MinValue, _
                    Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument and keeps the current value in the old
        ' units, so passing Single.MinValue explicitly also keeps it.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        ' One SetBounds applies all four values at once, so the control is resized once
        ' instead of once per property.
        Me.SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), _
                     VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    ' Places the control at the front or back of the z-order.
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only 0 brings the control to the front; any other value sends it to the back.
        If position = 0 Then
            Me.BringToFront()
        Else
            Me.SendToBack()
        End If
    End Sub

    ''' <summary>
    ''' The shadowed color is kept here and forwarded only to the caption label; the base
    ''' control's own BackColor is not changed by this property.
    ''' </summary>
    Private m_BackColor As Color = SystemColors.Window

    <System.ComponentModel.Category("Appearance")> _
    <System.ComponentModel.Localizable(True)> _
    Public Shadows Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
            Me.lblPosition.BackColor = value
        End Set
    End Property

    Private m_ForeColor As Color = SystemColors.ControlText

    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Color)
            m_ForeColor = value
            Me.lblPosition.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Captured once from the base font when the instance is constructed; later changes to the
    ''' inherited font do not update this field.
    ''' </summary>
    Private m_Font As Font = MyBase.Font

    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.Category("Appearance")> _
    Public Shadows Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Font)
            m_Font = value
            Me.lblPosition.Font = value
        End Set
    End Property

    ' the text shown between the navigation buttons
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.DefaultValue("")> _
    <System.ComponentModel.Category("Appearance")> _
    Public Property Caption() As String
        Get
            ' The caption is the label's text, so it is lost to the getter only if the label
            ' text is changed elsewhere.
            Return Me.lblPosition.Text
        End Get
        Set(ByVal value As String)
            Me.lblPosition.Text = value
        End Set
    End Property

    Shadows Event DblClick As VB6EventHandler

    ' raise the event, with the specified arguments
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        ' Runs after the base handler, so standard MouseDoubleClick subscribers are notified
        ' before DblClick.
        VB6EventDispatcher.Raise(Me, NameOf(DblClick))
    End Sub

    Event MouseDown As VB6MouseEventHandler

    ' raise the event, with the specified arguments
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' The base MouseDown handlers run first; the old-style event is raised after them.
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseDown))
    End Sub

    Event MouseUp As VB6MouseEventHandler

    ' raise the event, with the specified arguments
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseUp))
    End Sub

    Event MouseMove As VB6MouseEventHandler

    ' raise the event, with the specified arguments
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, NameOf(MouseMove))
    End Sub

    ' move/resize inner controls
    Protected Overrides Sub OnResize(ByVal e As System.EventArgs)
        MyBase.OnResize(e)

        ' Each of the four buttons gets a quarter of MinimumSize.Width, so the buttons
        ' together take exactly that width and the caption gets the rest. With the 100 x 24
        ' minimum and a client width of 291, buttons are 25 wide at 0, 25, 241 and 266, and
        ' the caption runs from 50 with width 191, ending at 241.
        Dim buttonWidth As Integer = MyBase.MinimumSize.Width \ 4
        Dim clientHeight As Integer = MyBase.ClientSize.Height
        Me.btnMoveFirst.SetBounds(0, 0, buttonWidth, clientHeight)
        Me.btnMovePrevious.SetBounds(Me.btnMoveFirst.Right, 0, buttonWidth, clientHeight)
        Me.btnMoveNext.SetBounds(MyBase.ClientSize.Width - buttonWidth * 2, 0, buttonWidth, clientHeight)
        Me.btnMoveLast.SetBounds(Me.btnMoveNext.Right, 0, buttonWidth, clientHeight)
        ' At or below the minimum width the caption would have zero or negative width, so it
        ' is hidden instead and the buttons from each side may meet or overlap.
        If MyBase.ClientSize.Width > MyBase.MinimumSize.Width Then
            Me.lblPosition.SetBounds(Me.btnMovePrevious.Right, 0, MyBase.ClientSize.Width - MyBase.MinimumSize.Width, clientHeight)
            Me.lblPosition.Visible = True
        Else
            Me.lblPosition.Visible = False
        End If
    End Sub

    ' close the recordset when the object is destroyed
    Protected Overrides Sub OnHandleDestroyed(ByVal e As System.EventArgs)
        MyBase.OnHandleDestroyed(e)
        ' This also runs when Windows Forms recreates the handle, so the recordset is closed
        ' then too and is not reopened here.
        Me.CloseTheRecordset()
    End Sub

    ''' <summary>
    ''' Created once per instance and exposed only as a read-only reference; derived classes add
    ''' and remove entries in place.
    ''' </summary>
    Private m_BoundControls As New List(Of IVB6BoundControl)

    ' All bound controls must be added to this list
    Protected ReadOnly Property BoundControls() As List(Of IVB6BoundControl) Implements IVB6DataSource.BoundControls
        Get
            Return m_BoundControls
        End Get
    End Property

    ' Occurs when a connection is established with a data source and it is ready to be used.
    Event DataSourceOpen As EventHandler Implements IVB6DataSource.DataSourceOpen

    ' raise the event, with the specified arguments
    Protected Overridable Sub OnDataSourceOpen()
        RaiseEvent DataSourceOpen(Me, EventArgs.Empty)
    End Sub

    ' Occurs when a connection to the data source is terminated.
    Event DataSourceClose As EventHandler Implements IVB6DataSource.DataSourceClose

    ' raise the event, with the specified arguments
    Protected Overridable Sub OnDataSourceClose()
        RaiseEvent DataSourceClose(Me, EventArgs.Empty)
    End Sub

    ' Update the bound control's value
    Protected Overridable Sub UpdateBoundControl(ByVal ctrl As IVB6BoundControl)
        ' this should be implemented by derived classes
    End Sub

    ' Update the bound control's value
    Private Sub IVB6DataSource_UpdateBoundControl(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateBoundControl
        ' The interface member is implemented privately and forwards to the overridable
        ' method, so derived classes override UpdateBoundControl rather than the interface
        ' member.
        Me.UpdateBoundControl(ctrl)
    End Sub

    ' Update the data source value
    Protected Overridable Sub UpdateDataSource(ByVal ctrl As IVB6BoundControl)
        ' this should be implemented by derived classes
    End Sub

    ' Update the data source value
    Private Sub IVB6DataSource_UpdateDataSource(ByVal ctrl As IVB6BoundControl) Implements IVB6DataSource.UpdateDataSource
        ' Same forwarding as above, for writes from a bound control back to the data source.
        Me.UpdateDataSource(ctrl)
    End Sub

    ' Determines if an object is fixed to the top, bottom, left, or right of its parent's client area, or not fixed at all.
    Public Shadows Property Align() As VBRUN.AlignConstants
        Get
            ' DockStyle.Fill has no matching constant and reads back as vbAlignNone, so
            ' reading and writing Align back turns Fill into DockStyle.None.
            Select Case MyBase.Dock
                Case DockStyle.Top
                    Return VBRUN.AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return VBRUN.AlignConstants.vbAlignBottom
                Case DockStyle.Left
                    Return VBRUN.AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return VBRUN.AlignConstants.vbAlignRight
                Case Else
                    Return VBRUN.AlignConstants.vbAlignNone
            End Select
        End Get
        Set(ByVal value As VBRUN.AlignConstants)
            Select Case value
                Case VBRUN.AlignConstants.vbAlignNone : MyBase.Dock = DockStyle.None
                Case VBRUN.AlignConstants.vbAlignTop : MyBase.Dock = DockStyle.Top
                Case VBRUN.AlignConstants.vbAlignBottom : MyBase.Dock = DockStyle.Bottom
                Case VBRUN.AlignConstants.vbAlignLeft : MyBase.Dock = DockStyle.Left
                Case VBRUN.AlignConstants.vbAlignRight : MyBase.Dock = DockStyle.Right
                Case Else
                    ' Values outside the five constants go to InvalidPropertyValue, and Dock
                    ' is not changed by this branch.
                    Call VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
    Public Property ToolTipText() As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ' Stores a context number.
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Help")> _
    <System.ComponentModel.Localizable(True)> _
    Public Property HelpContextID() As Integer

    ' Displays context-sensitive Help for WHATSTHIS objects.
    <System.ComponentModel.Localizable(True)> _
    <System.ComponentModel.DefaultValue(0)> _
    <System.ComponentModel.Category("Help")> _
    Public Property WhatsThisHelpID() As Integer

    ' displays the WhatsThis help for this control or form, as if the user clicked on it 
    ' (it's ignored if the control or its parent form haven't the correct style)
    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
        ' HelpRequested subscribers and the base behavior are reached only when ShowHelp
        ' returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    ' Returns or sets the icon to be used as the mouse pointer in a drag-and-drop operation.
    <System.ComponentModel.Browsable(False)> _
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)> _
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")> _
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DragIcon() As System.Drawing.Image
        Get
            ' Always Nothing; assigning Nothing is accepted and has no effect.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' throw when it's modified
            If value IsNot Nothing Then
                ' Only a non-Nothing value reaches the unsupported-member error.
                VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
            End If
        End Set
    End Property

    ' Determines whether the drag action will be automatic or manual.
    <System.ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.DragMode)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Property DragMode() As VBRUN.DragModeConstants
        Get
            ' Always vbManual; assigning vbManual is accepted and has no effect.
            Return VBRUN.DragModeConstants.vbManual
        End Get
        Set(ByVal value As VBRUN.DragModeConstants)
            ' throw when it's modified
            If value <> VBRUN.DragModeConstants.vbManual Then
                ' Only a value other than vbManual reaches the unsupported-member error.
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    ' Begins, ends, or cancels a drag-and-drop operation of any object except Line, Menu, Shape, and Timer.
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")> _
    <VB6Annotation(WarningID:=VB6WarningID.Drag)> _
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        ' if we're here, the method is invoked and must throw an exception
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    ' Occurs when a drag-and-drop operation is completed.
    <Obsolete("DragDrop event isn't supported.")> _
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)> _
    <System.ComponentModel.Browsable(False)> _
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    ' Occurs when a drag-and-drop operation is in progress.
    ' (This event is never raised)
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)> _
    <System.ComponentModel.Browsable(False)> _
    <Obsolete("DragOver event isn't supported.")> _
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
