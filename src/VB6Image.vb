' Provides a VB6-style image control built on PictureBox. It shows Picture, converts Left, Top,
' Width and Height to and from pixels through VB6Utils, and re-raises mouse input as VB6 events by
' name. It also binds Picture to a data source and can drag and drop bitmaps automatically. The
' requested visibility lives in m_Visible while the base Visible holds the effective one; the
' constructor and the Picture, Visible and BorderStyle setters all route through
' SetControlVisibility, which hides the window whenever the control is visible but has neither
' picture nor border. DataSource and DataMember together resolve m_RealDataSource, and BoundValue
' reads and writes Picture.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports DorteTia.VB6Library.Events
Imports VBRUN

''' <summary>Represents an inherited image in Visual Basic 6.0 replacement behavior.</summary>
<VB6Object("VB.Image", DefaultMember:="Picture")>
<DefaultEvent("Click")>
Public Class VB6Image
    Inherits PictureBox
    Implements IVB6Control, IVB6BoundControl, IVB6TransparentControl

    ''' <summary>
    ''' Only stored and reported through IVB6TransparentControl; nothing else in this class reads
    ''' it.
    ''' </summary>
    Private m_IsBackgroundControl As Boolean = False
    ''' <summary>
    ''' Requested visibility, kept apart from MyBase.Visible, which SetControlVisibility sets to the
    ''' effective value, so Visible reads back what was assigned even while the window is hidden.
    ''' </summary>
    Private m_Visible As Boolean = True
    ''' <summary>
    ''' Together with m_BorderStyle, this chooses the Windows Forms border in SetBorderStyle.
    ''' </summary>
    Private m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Private m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.None
    Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
    ''' <summary>
    ''' Held so that MousePointer and MouseIcon can each pass the other's current value to
    ''' VB6Utils.SetMouseCursor.
    ''' </summary>
    Private m_MouseIcon As Bitmap

    Public Sub New()
        ' False selects PictureBoxSizeMode.AutoSize; the visibility call then hides the window at
        ' run time, because a new control has no picture and no border.
        Stretch = False
        SetControlVisibility()
    End Sub

    ''' <summary>
    ''' Shadows the base Name only to implement IVB6Component.Name; reads and writes go straight to
    ''' the base property.
    ''' </summary>
    Public Shadows Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(value As String)
            MyBase.Name = value
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            ' Worked out by VB6Utils on each read; this class keeps no field for it.
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Container As Object Implements IVB6Control.Container
        Get
            ' SetControlVisibility casts this value to IVB6ControlContainer, so the container
            ' returned here is the one whose TransparentControls gets cleared.
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            ' A change of container is handed to VB6Utils.ChangeContainer instead of setting the
            ' base Parent directly.
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    <Category("Behavior")>
    <Description("True if this control is part of the background and is willing to forward mouse events to transparent controls above it.")>
    <DefaultValue(False)>
    Public Property IsBackgroundControl As Boolean Implements IVB6TransparentControl.IsBackgroundControl
        Get
            Return m_IsBackgroundControl
        End Get
        Set(value As Boolean)
            m_IsBackgroundControl = value
        End Set
    End Property

    Private Function IsTransparent() As Boolean Implements IVB6TransparentControl.IsTransparent
        ' Transparent means visible with no picture and no border: Visible True, Picture Nothing,
        ' BorderStyle None gives True, while adding a picture or FixedSingle gives False. It reads
        ' the shadowed Visible, so the requested value counts, not the base one.
        If Not Visible OrElse Picture IsNot Nothing OrElse BorderStyle <> VB6BorderStyleConstants.None Then Return False
        Return True
    End Function

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Stretch As Boolean
        Get
            ' Only StretchImage reads as True; any other SizeMode, including one set on the base
            ' directly, reads as False.
            Return SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage
        End Get
        Set(value As Boolean)
            If value Then
                SizeMode = Windows.Forms.PictureBoxSizeMode.StretchImage
            Else
                SizeMode = Windows.Forms.PictureBoxSizeMode.AutoSize
            End If
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    Public Shadows Property Picture As Image
        Get
            Return Image
        End Get
        Set(value As Image)
            Image = value
            ' Reapplies the current size mode after the image changes, then recomputes visibility,
            ' since a picture makes the control non-transparent; setting Picture to Nothing on a
            ' borderless control hides its window again.
            Stretch = Stretch
            SetControlVisibility()
        End Set
    End Property

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(True)>
    Public Shadows Property Visible As Boolean
        Get
            Return m_Visible
        End Get
        Set(value As Boolean)
            m_Visible = value
            ' Only the requested value is stored; SetControlVisibility decides whether the window
            ' actually shows.
            SetControlVisibility()
        End Set
    End Property

    Private Sub SetControlVisibility()
        ' At design time MyBase.Visible is left untouched, so empty borderless controls are not
        ' hidden there.
        If VB6Utils.IsDesignMode Then Return
        ' Example: Visible True with a picture gives True; Visible True with no picture and no
        ' border gives False; Visible False gives False in every case.
        Dim visibility = If(Visible AndAlso Not IsTransparent(), True, False)
        ' The base getter reads False while the parent is hidden, so the value is always
        ' assigned.
        Dim changed = MyBase.Visible <> visibility
        MyBase.Visible = visibility
        If changed Then
            ' The container's TransparentControls is cleared only when the effective visibility
            ' flips, so it keeps no value worked out for the old state; containers not
            ' implementing IVB6ControlContainer are skipped.
            Dim container = TryCast(Me.Container, IVB6ControlContainer)
            If container IsNot Nothing Then container.TransparentControls = Nothing
        End If
    End Sub

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(VB6AppearanceConstants), "1")>
    Public Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            ' Only Flat and ThreeD pass without a call to VB6Errors.InvalidPropertyValue; this
            ' check runs before the change test below.
            Select Case value
                Case VB6AppearanceConstants.Flat, VB6AppearanceConstants.ThreeD
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            ' Appearance alters only how the border is drawn, not transparency, so unlike
            ' BorderStyle it does not call SetControlVisibility.
            If m_Appearance <> value Then
                m_Appearance = value
                SetBorderStyle()
            End If
        End Set
    End Property

    <Localizable(True)>
    <Category("Appearance")>
    <DefaultValue(GetType(VB6BorderStyleConstants), "0")>
    Public Shadows Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            ' Only None and FixedSingle pass without a call to VB6Errors.InvalidPropertyValue.
            Select Case value
                Case VB6BorderStyleConstants.None, VB6BorderStyleConstants.FixedSingle
                Case Else : VB6Errors.InvalidPropertyValue(Nothing)
            End Select
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
                ' A border makes the control non-transparent, so switching between None and
                ' FixedSingle can show or hide the window.
                SetControlVisibility()
            End If
        End Set
    End Property

    Private Sub SetBorderStyle()
        ' Maps the VB6 pair onto the base border: None gives no border whatever the Appearance;
        ' FixedSingle gives FixedSingle when Flat and Fixed3D when ThreeD, the default.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Left() As Single
        Get
            ' Positions pass False and sizes pass True as the third argument to the VB6Utils pixel
            ' conversions; the Y versions used by Top and Height take an extra False.
            Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
        End Set
    End Property

    Public Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
        ' Single.MinValue marks an omitted argument and is replaced by the current Top, Width or
        ' Height, already in VB6 units; all four are then converted and applied in one SetBounds
        ' call. Example: Move(120) changes only the left edge. An explicit Single.MinValue is
        ' treated as omitted.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
    End Sub

    Public Overloads Sub ZOrder(Optional ByVal position As Integer = 0)
        ' 0 brings the control to the front; any other value, such as 1, sends it to the back.
        If position = 0 Then BringToFront() Else SendToBack()
    End Sub

    <DefaultValue(GetType(MousePointerConstants), "0")>
    <Browsable(False)>
    Public Shadows Property MousePointer As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            ' The cursor depends on pointer and icon together, so the new pointer is combined with
            ' the stored icon before the field is updated.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, MyBase.Cursor)
            m_MousePointer = value
        End Set
    End Property

    <DefaultValue(GetType(Bitmap), Nothing)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
    <Browsable(False)>
    Public Shadows Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            ' Likewise the new icon is paired with the stored pointer before being stored.
            VB6Utils.SetMouseCursor(m_MousePointer, value, MyBase.Cursor)
            m_MouseIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the base Click so VB6 code gets the VB6EventHandler signature; OnMouseClick raises it
    ''' by name through VB6EventDispatcher after the base handler runs.
    ''' </summary>
    Public Shadows Event Click As VB6EventHandler

    Protected Overrides Sub OnMouseClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Public Event DblClick As VB6EventHandler

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Public Shadows Event MouseDown As VB6MouseEventHandler

    ''' <summary>
    ''' Each mouse override runs the base handler first, then hands the Windows Forms arguments to
    ''' VB6Utils.DispatchMouseEvent with the VB6 event name.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Public Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Public Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        ' MyBase.OnMouseMove raises the base MouseMove that Control_MouseMove handles, so the
        ' automatic drag check runs before the VB6 MouseMove is dispatched.
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property ToolTipText As String
        Get
            ' Read and written entirely through VB6Utils; this class keeps no field for the text.
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' Binding state; m_RealDataSource is resolved from DataSource and DataMember by
    ''' VB6Utils.SetRealDataSource.
    ''' </summary>
    Private m_DataChanged As Boolean = False
    Private m_DataField As String = ""
    Private m_DataFormat As VB6StdDataFormat
    Private m_DataMember As String = ""
    Private m_DataSource As Object = Nothing
    Private m_DataFormatValues As String = ""
    Private m_RealDataSource As IVB6DataSource = Nothing

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataChanged As Boolean Implements IVB6BoundControl.DataChanged
        Get
            Return m_DataChanged
        End Get
        Set(value As Boolean)
            m_DataChanged = value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue("")>
    Public Property DataField As String Implements IVB6BoundControl.DataField
        Get
            Return m_DataField
        End Get
        Set(value As String)
            ' The value passes through Functions.FixNullString before it is stored, then
            ' VB6Utils.SetDataField is told of the new field.
            m_DataField = Functions.FixNullString(value)
            VB6Utils.SetDataField(Me)
        End Set
    End Property

    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataFormat As VB6StdDataFormat Implements IVB6BoundControl.DataFormat
        Get
            ' Created on first read, so the getter never returns Nothing, even after Nothing was
            ' assigned.
            If m_DataFormat Is Nothing Then m_DataFormat = New VB6StdDataFormat
            Return m_DataFormat
        End Get
        Set(value As VB6StdDataFormat)
            m_DataFormat = value
        End Set
    End Property

    <Category("Data")>
    <DefaultValue("")>
    Public Property DataMember As String Implements IVB6BoundControl.DataMember
        Get
            Return m_DataMember
        End Get
        Set(value As String)
            m_DataMember = Functions.FixNullString(value)
            ' Both DataMember and DataSource re-resolve the real source from the current pair, so
            ' either may be set first.
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Category("Data")>
    <DefaultValue(GetType(Object), Nothing)>
    <TypeConverter(GetType(DataSourceConverter))>
    <Editor(GetType(DataSourceEditor), GetType(UITypeEditor))>
    Public Property DataSource As Object Implements IVB6BoundControl.DataSource
        Get
            Return m_DataSource
        End Get
        Set(value As Object)
            m_DataSource = value
            VB6Utils.SetRealDataSource(Me, m_RealDataSource, DataSource, DataMember)
        End Set
    End Property

    <Browsable(False)>
    <DefaultValue("")>
    Public Property DataFormatValues As String Implements IVB6BoundControl.DataFormatValues
        Get
            Return m_DataFormatValues
        End Get
        Set(value As String)
            ' Stores whatever VB6Utils.SetDataFormatValues returns, not the raw argument.
            m_DataFormatValues = VB6Utils.SetDataFormatValues(Me, value)
        End Set
    End Property

    Private Property RealDataSource() As IVB6DataSource Implements IVB6BoundControl.RealDataSource
        Get
            Return m_RealDataSource
        End Get
        Set(value As IVB6DataSource)
            m_RealDataSource = value
        End Set
    End Property

    Private Property BoundValue As Object Implements IVB6BoundControl.BoundValue
        Get
            ' Binding reads and writes Picture; writes convert the value to Image via
            ' ValueToBoundProperty and go through the Picture setter, so size mode and visibility
            ' update as well.
            Return Picture
        End Get
        Set(value As Object)
            Picture = VB6Utils.ValueToBoundProperty(Of Image)(value)
        End Set
    End Property

    Private m_HelpContextID As Integer
    Private m_WhatsThisHelpID As Integer

    <Localizable(True)>
    <Category("Help")>
    <DefaultValue(0)>
    Public Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    <Localizable(True)>
    <Category("Help")>
    <DefaultValue(0)>
    Public Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        ' The help file comes from App6.HelpFile; the window handle and both help IDs are passed
        ' to VB6Utils.
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(e As HelpEventArgs)
        ' Base handling, and with it the HelpRequested event, runs only when VB6Utils.ShowHelp
        ' returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Handle, HelpContextID, WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

    Private Sub AutomaticDragStart(data As DataObject)
        ' With no picture the data object stays empty, which makes Control_MouseMove abandon the
        ' drag.
        If Me.Picture IsNot Nothing Then
            data.SetData(DataFormats.Bitmap, Me.Picture)
        End If
    End Sub

    Private Sub AutomaticDragEnd(effect As DragDropEffects)
        ' A Move completed by the target takes the picture away from this control; Copy, None or
        ' other effects keep it.
        If effect = DragDropEffects.Move Then Me.Picture = Nothing
    End Sub

    Private Sub AutomaticDragOver(e As DragEventArgs, state As DragOverConstants)
        ' OnDragLeave passes arguments with no data, so a leave ends here without changing the
        ' effect.
        If VB6Utils.IsDesignMode OrElse e.Data Is Nothing Then Return
        ' Only bitmap data from a source offering Copy or Move is accepted; otherwise Effect is
        ' not touched here.
        If e.Data.GetDataPresent(DataFormats.Bitmap, True) AndAlso (e.AllowedEffect And (DragDropEffects.Copy Or DragDropEffects.Move)) <> 0 Then
            ' KeyState bit 8 is the Ctrl key; Ctrl selects Copy when the source allows it, as
            ' does a source not allowing Move; otherwise the effect is Move.
            If ((e.KeyState And 8) <> 0 AndAlso (e.AllowedEffect And DragDropEffects.Copy) <> 0) OrElse (e.AllowedEffect And DragDropEffects.Move) = 0 Then
                ' Example: AllowedEffect Copy or Move with Ctrl held gives Copy, without Ctrl
                ' gives Move; AllowedEffect Copy alone gives Copy.
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub

    Private Sub AutomaticDragDrop(e As DragEventArgs)
        If VB6Utils.IsDesignMode Then Return
        If e.Data.GetDataPresent(DataFormats.Bitmap, True) Then
            ' A bitmap that cannot be converted to Image is ignored and Picture stays as it was; a
            ' successful assignment goes through the Picture setter.
            Try
                Me.Picture = CType(e.Data.GetData(DataFormats.Bitmap, True), Image)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Event OLESetData As VB6OLESetDataEventHandler

    Private m_OLEDragMode As OLEDragConstants = OLEDragConstants.vbOLEDragManual

    <Localizable(True)>
    <Category("Behavior")>
    <DefaultValue(GetType(OLEDragConstants), "0")>
    Public Property OLEDragMode As OLEDragConstants
        Get
            Return m_OLEDragMode
        End Get
        Set(value As OLEDragConstants)
            m_OLEDragMode = value
        End Set
    End Property

    Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

    <DefaultValue(GetType(OLEDropConstants), "0")>
    <Localizable(True)>
    <Category("Behavior")>
    Public Overloads Property OLEDropMode As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than none turns on AllowDrop, so both manual and automatic modes
            ' receive the drag overrides below.
            AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    Private Sub Control_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        If OLEDragMode = OLEDragConstants.vbOLEDragAutomatic Then
            ' An automatic drag starts only when a button is held and the pointer has left the
            ' client area, e.g. pressing inside the image and dragging out of it.
            If Not Me.ClientRectangle.Contains(e.Location) AndAlso e.Button <> Windows.Forms.MouseButtons.None Then
                Dim data = New DataObject
                AutomaticDragStart(data)
                If data.GetFormats.Length = 0 Then Return
                ' AllowDrop is switched off during DoDragDrop, which blocks until the drop ends,
                ' so the control cannot take its own picture as a drop; the old value is restored
                ' afterwards.
                Dim oldAllowDrop = Me.AllowDrop : Me.AllowDrop = False
                Dim effect = Me.DoDragDrop(data, DragDropEffects.Copy Or DragDropEffects.Move)
                Me.AllowDrop = oldAllowDrop
                AutomaticDragEnd(effect)
            End If
        End If
    End Sub

    ''' <summary>Initiates a manual Ole Drag.</summary>
    Public Sub OLEDrag()
        ' Manual drags go to VB6Utils.StartOLEDragDrop whatever OLEDragMode holds.
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        ProcessDragOver(e, DragOverConstants.vbEnter)
    End Sub

    Protected Overrides Sub OnDragOver(e As DragEventArgs)
        MyBase.OnDragOver(e)
        ProcessDragOver(e, DragOverConstants.vbOver)
    End Sub

    Protected Overrides Sub OnDragLeave(e As EventArgs)
        MyBase.OnDragLeave(e)
        ' Leave supplies no DragEventArgs, so one with no data and all effects allowed is built
        ' for the vbLeave state.
        Dim args = New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        ProcessDragOver(args, DragOverConstants.vbLeave)
    End Sub

    Private Sub ProcessDragOver(e As DragEventArgs, state As DragOverConstants)
        ' Automatic mode handles the drag here and does not dispatch the VB6 OLEDragOver event;
        ' other modes dispatch it with the state.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragOver(e, state)
        Else
            VB6Utils.DispatchOLEDragOverEvent(Me, e, state)
        End If
    End Sub

    Protected Overrides Sub OnDragDrop(e As DragEventArgs)
        ' In automatic mode the base OnDragDrop is skipped too, so base DragDrop handlers are not
        ' raised.
        If OLEDropMode = OLEDropConstants.vbOLEDropAutomatic Then
            AutomaticDragDrop(e)
        Else
            MyBase.OnDragDrop(e)
            VB6Utils.DispatchOLEDragDropEvent(Me, e)
        End If
    End Sub

    <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    Public Shadows Property DragIcon As Image
        Get
            ' Always Nothing, since the setter stores nothing.
            Return Nothing
        End Get
        Set(value As Image)
            ' The DragIcon property is not supported. Assigning a non-Nothing value to this property throws an exception.
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Shadows Property DragMode As DragModeConstants
        Get
            ' Always reports vbManual, the only value the setter accepts without an error call.
            Return DragModeConstants.vbManual
        End Get
        Set(value As DragModeConstants)
            ' The DragMode property is not supported. Assigning a non-zero value to this property throws an exception.
            If value <> DragModeConstants.vbManual Then
                VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
            End If
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag)>
    <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        ' The Drag method is not supported. Invoking this method throws an exception.
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Obsolete("DragDrop event isn't supported.")>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Obsolete("DragOver event isn't supported.")>
    <Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
    Public Shadows Event DragOver As VB6DragOverEventHandler

End Class
