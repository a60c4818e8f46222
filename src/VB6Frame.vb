Imports DorteTia.VB6Library.Events
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports VBRUN

''' <summary>
''' Represents a Visual Basic 6.0 Frame control
''' </summary>
<DefaultEvent("Click")>
<VB6Object("VB.Frame", DefaultMember:="Caption")>
Public Class VB6Frame
  Inherits System.Windows.Forms.GroupBox
  Implements IVB6Control
  Implements IVB6ControlContainer

#Region "Private Fields"
  ' Used to speed up the TransparentControls property
  Private m_TransparentControls As List(Of Control)

  ' Backing fields
  Private m_ScaleMode As ScaleModeConstants = ScaleModeConstants.vbTwips
  Private m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
  Private m_MouseIcon As Bitmap
  Private m_HelpContextID As Integer
  Private m_WhatsThisHelpID As Integer
  Private m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone

#End Region

#Region "Constructors"
  Public Sub New()
    MyBase.New()
    ' Setting the color explicitly stops the GroupBox from inheriting its parent's BackColor.
    BackColor = SystemColors.ButtonFace
  End Sub
#End Region

#Region "Graphics Methods"

  ''' <summary>
  ''' Returns a Graphics object for this control
  ''' </summary>
  Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics
    ' The defaultGraphics argument is ignored and a new Graphics is always created from this
    ' control. ReleaseGraphics disposes whatever it receives, so this method must hand back a
    ' Graphics the caller owns, never the one passed in.
    Return MyBase.CreateGraphics()
  End Function

  ''' <summary>
  ''' Releases a Graphics object previously created by AllocateGraphics
  ''' </summary>
  Protected Sub ReleaseGraphics(ByVal gr As Graphics)
    ' Only pass a Graphics obtained from AllocateGraphics. Disposing the Graphics from
    ' PaintEventArgs here would break the rest of the paint cycle.
    gr.Dispose()
  End Sub

#End Region

#Region "Public Properties"

  ''' <summary>
  ''' Gets or sets the name of the current instance
  ''' </summary>
  Public Overloads Property Name As String Implements IVB6Component.Name
    Get
      Return MyBase.Name
    End Get
    Set(ByVal value As String)
      MyBase.Name = value
    End Set
  End Property

  ''' <summary>
  ''' Gets the index of this control in the control array or -1 if this 
  ''' item is not a member of a control array
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public ReadOnly Property Index As Short Implements IVB6Component.Index
    Get
      Return VB6Utils.GetControlIndex(Me)
    End Get
  End Property

  ''' <summary>
  ''' Gets or sets the container for this item
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Container As Object Implements IVB6Control.Container
    Get
      Return VB6Utils.GetControlContainer(Me)
    End Get
    Set(value As Object)
      ' Assigning a container moves the frame under the new host.
      VB6Utils.ChangeContainer(Me, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets the parent for this item
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows ReadOnly Property Parent As Object Implements IVB6Component.Parent
    Get
      Return VB6Utils.GetControlParent(Me)
    End Get
  End Property


  Private Function IVB6ControlContainer_AllocateGraphics(Optional defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
    ' Interface calls are routed to the protected methods, so derived classes customize one
    ' place.
    Return Me.AllocateGraphics(defaultGraphics)
  End Function

  Private Sub IVB6ControlContainer_ReleaseGraphics(gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
    Me.ReleaseGraphics(gr)
  End Sub

  ''' <summary>
  ''' The VB6.AppearanceConstants enumeration the defines the appearance
  ''' of an object at run time.
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.Appearance)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The Appearance property isn't supported. Assignigning a zero value throws an exception.")>
  Public Property Appearance As VB6AppearanceConstants
    Get
      Return VB6AppearanceConstants.ThreeD
    End Get
    Set(ByVal Value As VB6AppearanceConstants)
      ' Assigning ThreeD, the only reported value, is accepted silently, so converted code that
      ' restores the default keeps running.
      If Value <> VB6AppearanceConstants.ThreeD Then
        VB6Errors.UnsupportedMember(Me, "The Appearance property isn't supported. Assignigning a zero value throws an exception.")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Enumeration of border styles
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.Frame_BorderStyle)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  <Obsolete("The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Any attempts to assign value other than 1 throws an exception")>
  Public Property BorderStyle As VB6BorderStyleConstants
    Get
      Return VB6BorderStyleConstants.FixedSingle
    End Get
    Set(ByVal Value As VB6BorderStyleConstants)
      ' Assigning FixedSingle, the only reported value, is a no-op. Any other value raises the
      ' unsupported-member error.
      If Value <> VB6BorderStyleConstants.FixedSingle Then
        VB6Errors.UnsupportedMember(Me, "The BorderStyle property isn't supported. This property always returns 1-FixedSingle. Any attempts to assign value other than 1 throws an exception")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets a string within a Windows Forms element caption
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Shadows Property Caption As String
    Get
      Return MyBase.Text
    End Get
    Set(ByVal value As String)
      ' The repaint only happens when the text actually changes, so assigning the same caption
      ' repeatedly costs nothing.
      If MyBase.Text <> value Then
        MyBase.Text = value
        ' Refresh repaints synchronously, so the new caption and the lightweight controls are
        ' redrawn before the setter returns.
        Refresh()
      End If
    End Set
  End Property

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
    ' The base GroupBox border and caption are painted first, so the lightweight controls drawn
    ' next appear on top of them.
    MyBase.OnPaint(e)

    Dim gr As Graphics = AllocateGraphics(e.Graphics)
    ' Labels and images are drawn onto the frame's surface rather than as windows, so they must
    ' be redrawn on every paint of the frame.
    VB6Utils.RefreshLightweightControls(Me, gr)
    ReleaseGraphics(gr)
  End Sub

  ''' <summary>
  ''' Used to speed up IVB6Containers interface methods
  ''' </summary>
  Protected Friend Property TransparentControls As List(Of Control) Implements IVB6ControlContainer.TransparentControls
    Get
      ' Use pretty fast algorithms for enlisting all the transparent controls (the ones that have 
      ' the Container property set to the form or its controls)
      Return VB6Utils.GetTransparentControls(m_TransparentControls, MyBase.Controls)
    End Get
    Set(ByVal value As List(Of Control))
      ' The getter passes this field to GetTransparentControls.
      m_TransparentControls = value
    End Set
  End Property

  ''' <summary>
  ''' This one handler covers both adding and removing controls, so the cached list never keeps a
  ''' control that has left the frame.
  ''' </summary>
  Private Sub ControlAdded_Handler(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
    ' Set a value to force a refresh
    If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then
      ' Only VB6Image and VB6Label change the transparent-control list. Adding or removing other
      ' control types keeps the cached list.
      m_TransparentControls = Nothing
    End If
  End Sub

  ''' <summary>
  ''' Determines whether a graphic will repaint when parts of the form are uncovered 
  ''' by the movement of other windows
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.ClipControls)>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Obsolete("The ClipControls property isn't supported. Writing a True value to this property throws an exception.")>
  Public Property ClipControls As Boolean
    Get
      Return False
    End Get
    Set(ByVal Value As Boolean)
      ' Writing False matches the fixed value and is ignored.
      If Value Then
        VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Writing a True value to this property throws an exception.")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Forces a complete repaint of a form, frame, or picture box by invoking the Paint event.
  ''' </summary>
  Public Shadows Sub Invalidate() Implements IVB6ControlContainer.Invalidate
    ' This only marks the frame invalid. Paint runs once messages are processed, not before this
    ' call returns.
    MyBase.Invalidate()
  End Sub


  ''' <summary>
  ''' Frame coordinates are always twips. Writes through the interface are discarded, so ScaleX
  ''' and ScaleY always resolve a default scale to twips.
  ''' </summary>
  Private Property ScaleMode As VBRUN.ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
    Get
      Return ScaleModeConstants.vbTwips
    End Get
    Set(ByVal value As VBRUN.ScaleModeConstants)
    End Set
  End Property

  Public Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
    ' design-time: return unmodified value
    If Me.DesignMode Then Return width

    ' A negative scale means the frame's own ScaleMode, which is always twips.
    If (fromScale < 0) Then fromScale = ScaleMode
    If (toScale < 0) Then toScale = ScaleMode

    ' The value is converted through pixels, using the horizontal ratio (True). For example,
    ' with a twips ratio of 15 and a pixel ratio of 1, 1500 twips becomes 1500 / 15 * 1 = 100
    ' pixels.
    Return width / VB6Utils.UnitToPixelRatio(fromScale, True) * VB6Utils.UnitToPixelRatio(toScale, True)
  End Function

  Public Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
    ' design-time: return unmodified value
    If Me.DesignMode Then Return height

    If (fromScale < 0) Then fromScale = ScaleMode
    If (toScale < 0) Then toScale = ScaleMode

    ' This mirrors ScaleX but passes False to use the vertical ratio.
    Return height / VB6Utils.UnitToPixelRatio(fromScale, False) * VB6Utils.UnitToPixelRatio(toScale, False)
  End Function


  Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
    ' The Single result is converted to Integer on return, so fractional pixels are rounded.
    Return ScaleX(x, -1, VBRUN.ScaleModeConstants.vbPixels)
  End Function

  Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
    Return ScaleY(y, -1, VBRUN.ScaleModeConstants.vbPixels)
  End Function

  Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
    ' A pixel count is converted to twips, the frame's fixed scale.
    Return ScaleX(x, VBRUN.ScaleModeConstants.vbPixels, -1)
  End Function

  Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
    Return ScaleY(y, VBRUN.ScaleModeConstants.vbPixels, -1)
  End Function

  ''' <summary>
  ''' Gets or sets the x-coordinate of a control's left edge, or a drawing object's current x position
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Left As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Left, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Left = VB6Utils.ToPixelX(Me, value, False)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the y-coordinate that specifies the top edge of a control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Top As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Top, False, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Top = VB6Utils.ToPixelY(Me, value, False, False)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the width of a form or control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Width As Single
    Get
      Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
    End Get
    Set(ByVal value As Single)
      MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the height of a form or control
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Public Overloads Property Height As Single
    Get
      Return VB6Utils.FromPixelY(Me, MyBase.Height, True, False)
    End Get
    Set(ByVal value As Single)
      MyBase.Height = VB6Utils.ToPixelY(Me, value, True, False)
    End Set
  End Property

  ''' <summary>
  ''' Moves a form or control
  ''' </summary>
  ''' <param name="left">Horizontal (x) coordinate for the left edge of the object</param>
  ''' <param name="top">Vertical (y) coordinate for the top edge of the object</param>
  ''' <param name="width">Value that indicates the new width of the object</param>
  ''' <param name="height">Value that indicates the new height of the object</param>
  Public Overloads Sub Move(ByVal left As Single, Optional ByVal top As Single = Single.MinValue, Optional ByVal width As Single = Single.MinValue, Optional ByVal height As Single = Single.MinValue)
    ' Single.MinValue marks an omitted argument, and that value keeps the current position or
    ' size. Passing Single.MinValue explicitly therefore cannot be told apart from leaving the
    ' argument out.
    If top = Single.MinValue Then top = Me.Top
    If width = Single.MinValue Then width = Me.Width
    If height = Single.MinValue Then height = Me.Height

    ' One SetBounds call applies position and size together, giving a single layout pass instead
    ' of four separate property changes.
    SetBounds(VB6Utils.ToPixelX(Me, left, False), VB6Utils.ToPixelY(Me, top, False, False), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True, False))
  End Sub

  ''' <summary>
  ''' Places a specified Msgbox, Pictureboxwindow, or control at the front or back of the 
  ''' z-order within its graphical level.
  ''' </summary>
  ''' <param name="position">Number that specifies the window position. If 0 (default), 
  ''' 			 the window brings to front. If 1, the window brings to back.</param>
  Public Sub ZOrder(Optional ByVal position As Integer = 0)
    ' Only 0 brings the frame to the front. Any other value, including negative ones, sends it
    ' to the back.
    If position = 0 Then
      Me.BringToFront()
    Else
      Me.SendToBack()
    End If
  End Sub

  ''' <summary>
  ''' Gets or sets the name of the Font object you want
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontName As String
    Get
      Return MyBase.Font.Name
    End Get
    Set(ByVal value As String)
      ' A Font is immutable, so a new one is built that keeps the current size and style. The
      ' comparison avoids creating a font when the name is unchanged.
      If value <> FontName Then MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the size of a font
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontSize As Single
    Get
      Return MyBase.Font.Size
    End Get
    Set(ByVal value As Single)
      ' This keeps the current name and style. The new size is in points, the Font default unit.
      If value <> FontSize Then MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets bold font styles
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontBold As Boolean
    Get
      Return MyBase.Font.Bold
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets italic font styles
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontItalic As Boolean
    Get
      Return MyBase.Font.Italic
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets strikethrough font styles
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontStrikethru As Boolean
    Get
      Return MyBase.Font.Strikeout
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets underline font styles
  ''' </summary>
  <Browsable(False)>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  Overloads Property FontUnderline As Boolean
    Get
      Return MyBase.Font.Underline
    End Get
    Set(ByVal value As Boolean)
      VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
    End Set
  End Property

  ''' <summary>
  ''' Returns or sets a value that determines the type of mouse pointer shown when over a user interface
  ''' </summary>
  <DefaultValue(GetType(MousePointerConstants), "0")>
  <Browsable(False)>
  Public Overloads Property MousePointer As MousePointerConstants
    Get
      Return m_MousePointer
    End Get
    Set(ByVal value As MousePointerConstants)
      ' The cursor is applied from the new pointer together with the current icon, and only then
      ' is the pointer stored.
      VB6Utils.SetMouseCursor(value, m_MouseIcon, Cursor)
      m_MousePointer = value
    End Set
  End Property

  ''' <summary>
  ''' Sets a custom mouse icon
  ''' </summary>
  <Browsable(False)>
  <DefaultValue(GetType(Bitmap), Nothing)>
  <VB6BinaryProperty(VB6BinaryFormat.ByteArray0)>
  Public Overloads Property MouseIcon As Bitmap
    Get
      Return m_MouseIcon
    End Get
    Set(ByVal value As Bitmap)
      ' The cursor is recomputed with the current pointer, so a new icon takes effect without
      ' reassigning MousePointer.
      VB6Utils.SetMouseCursor(m_MousePointer, value, Cursor)
      m_MouseIcon = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a value containing a window handle
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Overloads ReadOnly Property hWnd As Integer
    Get
      ' Reading Handle creates the window handle if it does not exist yet.
      Return Me.Handle.ToInt32
    End Get
  End Property

  ''' <summary>
  ''' This property specifies whether text alignment and control layout are from right to left
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Overloads Property RightToLeft As Boolean
    Get
      ' Both Inherit and No read as False, even when Inherit resolves to right-to-left through
      ' the parent.
      Return (MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes)
    End Get
    Set(ByVal value As Boolean)
      ' Assigning a Boolean always sets an explicit Yes or No, so the frame stops inheriting the
      ' parent's setting.
      MyBase.RightToLeft = Functions.IIf(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
    End Set
  End Property

  ''' <summary>
  ''' Gets or sets the text contents of a ToolTip
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  Public Overloads Property ToolTipText As String
    Get
      Return VB6Utils.GetTooltip(Me)
    End Get
    Set(ByVal value As String)
      VB6Utils.SetTooltip(Me, value)
    End Set
  End Property

#Region "Click EVENT"
  Public Event Click As VB6EventHandler
  ''' <summary>
  ''' Click is raised only from mouse clicks, because OnClick is not overridden. The name string
  ''' must match the declared event.
  ''' </summary>
  Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseClick(e)
    ' Base handlers run first, so .NET MouseClick subscribers see the event before the legacy
    ' Click handlers.
    VB6EventDispatcher.Raise(Me, "Click")
  End Sub
#End Region

#Region "DblClick EVENT"
  Public Event DblClick As VB6EventHandler
  Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    VB6EventDispatcher.Raise(Me, "DblClick")
  End Sub
#End Region

#Region "MouseDown EVENT"
  Public Event MouseDown As VB6MouseEventHandler
  Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseDown(e)
    ' The dispatcher receives the raw MouseEventArgs and the event name, which must stay equal
    ' to the declared event.
    VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
  End Sub
#End Region

#Region "MouseUp EVENT"
  Public Event MouseUp As VB6MouseEventHandler
  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseUp(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
  End Sub
#End Region

#Region "MouseMove EVENT"
  Public Event MouseMove As VB6MouseEventHandler
  Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
    MyBase.OnMouseMove(e)
    VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
  End Sub
#End Region

  ''' <summary>
  ''' Returns/sets the context ID for a form or control.
  ''' </summary>
  <Category("Help")>
  <Localizable(True)>
  <DefaultValue(0)>
  Public Overloads Property HelpContextID As Integer
    Get
      Return m_HelpContextID
    End Get
    Set(ByVal value As Integer)
      m_HelpContextID = value
    End Set
  End Property

  ''' <summary>
  ''' Returns/sets the context ID used to display a specific topic in a Help file using what's this? Help.
  ''' </summary>
  <Localizable(True)>
  <Category("Help")>
  <DefaultValue(0)>
  Public Overloads Property WhatsThisHelpID As Integer
    Get
      Return m_WhatsThisHelpID
    End Get
    Set(ByVal value As Integer)
      m_WhatsThisHelpID = value
    End Set
  End Property

  ''' <summary>
  ''' Displays the specified object's context-sensitive Help topic in a pop-up window
  ''' </summary>
  Public Overloads Sub ShowWhatsThis()
    ' The help file comes from the application-wide setting, not from this control.
    VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID)
  End Sub

  Protected Overrides Sub OnHelpRequested(ByVal e As System.Windows.Forms.HelpEventArgs)
    ' When ShowHelp reports success, the base handler is skipped, so HelpRequested subscribers
    ' are not called.
    If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, HelpContextID, WhatsThisHelpID) Then
      MyBase.OnHelpRequested(e)
    End If
  End Sub

#Region "OLE drag-and-drop support"
  ''' <summary>
  ''' Generated after the OLEDrag method is invoked, but before any data has been transferred.
  ''' </summary>
  Public Event OLEStartDrag As VB6OLEStartDragEventHandler

  ''' <summary>
  ''' Generated after you finish a drag action with a source control in manual drag mode. This initiates the drop operation.
  ''' </summary>
  Public Event OLECompleteDrag As VB6OLECompleteDragEventHandler

  ''' <summary>
  ''' Occurs when one object is dragged over another.
  ''' </summary>
  Public Event OLEDragOver As VB6OLEDragOverEventHandler

  ''' <summary>
  ''' Occurs whenever the OLEDragOver event occurs.
  ''' </summary>
  Public Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

  ''' <summary>
  ''' Generated whenever the OLEDragOver event occurs.
  ''' </summary>
  Public Event OLEDragDrop As VB6OLEDragDropEventHandler

  ''' <summary>
  ''' Generated if the OLE source object's GetData method doesn't provide data in the specified format.
  ''' </summary>
  Public Event OLESetData As VB6OLESetDataEventHandler

  ''' <summary>
  ''' Returns or sets a value that crosses an object as a target for OLE drag/drop.
  ''' </summary>
  <Category("Behavior")>
  <DefaultValue(GetType(OLEDropConstants), "0")>
  <Localizable(True)>
  Public Overloads Property OLEDropMode As OLEDropConstants
    Get
      Return m_OLEDropMode
    End Get
    Set(ByVal value As OLEDropConstants)
      m_OLEDropMode = value
      ' Any mode other than None, manual or automatic, enables dropping on the frame.
      MyBase.AllowDrop = value <> OLEDropConstants.vbOLEDropNone
    End Set
  End Property

  ''' <summary>
  ''' Begins an OLE drag event.
  ''' </summary>
  Public Overloads Sub OLEDrag()
    VB6Utils.StartOLEDragDrop(Me)
  End Sub

  Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
    MyBase.OnDragEnter(e)
    ' Base handlers run before the legacy OLEDragOver event for each stage of the drag.
    VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
  End Sub

  Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
    MyBase.OnDragOver(e)
    VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
  End Sub

  Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
    MyBase.OnDragLeave(e)

    ' Create an empty DragEventArgs object
    Dim args As New System.Windows.Forms.DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
    VB6Utils.DispatchOLEDragOverEvent(Me, args, DragOverConstants.vbLeave)
  End Sub

  Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
    MyBase.OnDragDrop(e)
    ' The legacy OLEDragDrop event is raised after the .NET DragDrop handlers.
    VB6Utils.DispatchOLEDragDropEvent(Me, e)
  End Sub
#End Region

#Region "Drag-and-drop support (unsupported)"
  ''' <summary>
  ''' Returns or sets the image to be dragged from an intrinsic control in manual drag-and-drop mode.
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  <Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragIcon)>
  Public Shadows Property DragIcon As Image
    Get
      Return Nothing
    End Get
    Set(ByVal value As Image)
      ' Assigning Nothing matches the getter and is ignored.
      If value IsNot Nothing Then
        VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Returns or sets a value that determines whether manual or automatic drag mode is used.
  ''' </summary>
  <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
  <Browsable(False)>
  <Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
  <VB6Annotation(WarningID:=VB6WarningID.DragMode)>
  Public Shadows Property DragMode As DragModeConstants
    Get
      Return DragModeConstants.vbManual
    End Get
    Set(ByVal value As DragModeConstants)
      ' vbManual, the only reported mode, is accepted. Any other mode raises.
      If value <> DragModeConstants.vbManual Then
        VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Used to control drag-and-drop operations programmatically.
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.Drag)>
  <Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
  Public Overloads Sub Drag(Optional ByVal action As Object = Nothing)
    ' Every call raises, whatever the action.
    VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
  End Sub

  ''' <summary>
  ''' Occurs when a drag-and-drop operation is completed.
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.DragDrop)>
  <Browsable(False)>
  <Obsolete("DragDrop event isn't supported.")>
  Public Shadows Event DragDrop As VB6DragDropEventHandler

  ''' <summary>
  ''' Occurs when one object is dragged over another.
  ''' </summary>
  <VB6Annotation(WarningID:=VB6WarningID.DragOver)>
  <Browsable(False)>
  <Obsolete("DragOver event isn't supported.")>
  Public Shadows Event DragOver As VB6DragOverEventHandler
#End Region

#End Region

End Class
