Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports DorteTia.VB6Library.Events
Imports VBRUN


''' <summary>Defines a class that emulates the UserControl object of VB6.</summary>
<VB6Object("VB.UserControl", DefaultMember:="Extender", InheritedMembers:="CausesValidation|Controls|Enabled|Font|Refresh|TabIndex|TabStop|Tag",
         TranslateProperties:="Controls=Controls6,Size=Size6", IgnoreMembers:="Alignable|CanGetFocus|ControlContainer|DataBindingBehavior|DataSourceBehavior|DefaultCancel|EditAtDesignTime|ForwardFocus|Negotiate|PropertyPages|ToolboxBitmap|Windowless")>
<DefaultEvent("Click")>
Partial Public Class VB6UserControl
    Implements IVB6Control, IVB6ControlContainer, IVB6ComponentContainer, ISupportInitialize, IVB6CopyProperties

#Region "Private fields"
    ReadOnly m_BoundControls As New List(Of IVB6BoundControl)
    ''' <summary>
    ''' The last Visible value seen by OnVisibleChanged. Starting at False makes the first
    ''' showing raise Show.
    ''' </summary>
    Dim m_Visible As Boolean = False

    ' Contains dummy components.
    ReadOnly m_Components6 As New List(Of Component)

    ' Caches transparent controls at run time.
    Dim m_TransparentControls As List(Of Control)

    ' Caches lightweight controls at run time.
    Dim m_LightweightControls As List(Of VB6LightweightControl)

    ' Shadows the standard BorderStyle of a Control object, which can now be None or FixedSingle only
    ' the real BorderStyle is set to None or to FixedSingle or Fixed3D, depending also on the Appearance property.
    Dim m_Appearance As VB6AppearanceConstants = VB6AppearanceConstants.ThreeD
    Dim m_BorderStyle As VB6BorderStyleConstants = VB6BorderStyleConstants.FixedSingle
    Dim m_BackColor As Color = SystemColors.ButtonFace
    Dim m_BackStyle As VB6BackStyleConstants = VB6BackStyleConstants.Opaque
    Dim backStyle_SaveBackColor As Color
    ' This flag holds the value of the Visible property at run time.
    Dim m_InvisibleAtRuntime As Boolean = False

    ' Property change and data member change.
    Dim changedProperties As New StringDictionary(Of Boolean)
    Dim changedMembers As New StringDictionary(Of Boolean)

    Dim m_AccessKeys As String = ""

    ' True when the KeyPreview property is True.
    Dim m_KeyPreview As Boolean = False

    ' Holds references to registered controls for keyboard preview functionality.
    Dim registeredControls As New List(Of Control)

    ' Captures standard scale information, used only when ScaleMode = vbUser.
    Dim RatioX As Single = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelX
    ''' <summary>
    ''' Both ratios start at twips per pixel to match the default vbTwips. Units = pixels *
    ''' ratio, so at 15 twips per pixel 200 pixels read as 3000 twips.
    ''' </summary>
    Dim RatioY As Single = Microsoft.VisualBasic.Compatibility.VB6.Support.TwipsPerPixelY
    ' compliant with ScaleMode enum
    Dim m_ScaleMode As ScaleModeConstants = ScaleModeConstants.vbTwips
    ''' <summary>
    ''' Origin of the user coordinate system. It is subtracted from positions, never from sizes.
    ''' </summary>
    Dim m_ScaleLeft As Single = 0.0!
    Dim m_ScaleTop As Single = 0.0!

    'whether this control has support for AutoRedraw
    Dim m_AutoRedraw As Boolean
    'we need these if we deal with auto redraw
    Protected AutoRedrawContext As BufferedGraphicsContext
    Protected AutoRedrawGraphics As BufferedGraphics
    'last allocated rectangle
    Protected AutoRedrawRect As Rectangle

    'Current Cursor position - used by other methods
    Dim m_CurrentX As Single
    Dim m_CurrentY As Single

    ' drawing properties
    Dim m_DrawStyle As DrawStyleConstants = DrawStyleConstants.vbSolid
    Dim m_DrawWidth As Short = 1
    Dim m_FillColor As Color = Color.Black
    Dim m_FillStyle As FillStyleConstants = FillStyleConstants.vbFSTransparent
    ' holds new value of ForeColor property
    Dim m_ForeColor As Color = MyBase.ForeColor
    'The mouse pointer display icon associated with the control
    Dim m_MousePointer As MousePointerConstants = MousePointerConstants.vbDefault
    ''' <summary>
    ''' Disposed in Dispose, so the control owns the bitmap last assigned to MouseIcon.
    ''' </summary>
    Dim m_MouseIcon As Bitmap

    ' flags whether we should ignore next Paint event (see Picture property)
    Dim IgnorePaintEvent As Boolean
    ' flags whether we should ignore Invalidate calls
    Dim IgnoreInvalidate As Boolean

    ''' <summary>
    ''' Used by PrintString to tell whether the next token is a line break.
    ''' </summary>
    Private Shared crlfArr As Char() = New Char() {ControlChars.Cr, ControlChars.Lf}

    ' Leave it PUBLIC to make it visible to developers instantiating it programmatically.
    Public Sub New()
        MyBase.New()

        'internal (public) construction
        BackgroundImageLayout = ImageLayout.None

        'Private construction
        AmbientProps = New VB6AmbientProperties(Me)
        ' Runs before InitializeComponent, so an override sees components and ToolTip1 still
        ' Nothing. AmbientProps already exists, so Ambient can be read.
        UserControl_Initialize_VB6()

        InitializeComponent()
    End Sub

    ''' <summary>Can be overridden to initialize components.</summary>
    Protected Overridable Sub InitializeComponents()
    End Sub
    ''' <summary>Handles the Initialize event.</summary>
    Protected Overridable Sub UserControl_Initialize_VB6()

    End Sub
    ''' <summary>Handles the Terminate event.</summary>
    Protected Overridable Sub UserControl_Terminate_VB6()

    End Sub
    ''' <summary>Handles the ReadProperties event.</summary>
    Protected Overridable Sub UserControl_ReadProperties(ByRef PropBag As VB6PropertyBag)
    End Sub

    ''' <summary>Handles the WriteProperties event.</summary>
    Protected Overridable Sub UserControl_WriteProperties(ByRef PropBag As VB6PropertyBag)
    End Sub
    ''' <summary>
    ''' A new element of a control array takes the properties of the element it is loaded from:
    ''' that one's WriteProperties fills a property bag, and this one's ReadProperties reads it.
    ''' </summary>
    Private Sub CopyFrom(ByVal control As Object) Implements IVB6CopyProperties.CopyFrom
        Dim source As VB6UserControl = CType(control, VB6UserControl)
        Dim propBag As New VB6PropertyBag()
        source.UserControl_WriteProperties(propBag)
        UserControl_ReadProperties(propBag)
    End Sub

    ''' <summary>Handles the InitProperties event.</summary>
    Protected Overridable Sub UserControl_InitProperties()
    End Sub
    ''' <summary>
    ''' Called from Dispose after Terminate. It resets scale and drawing state to the field
    ''' defaults but leaves properties such as BackColor, Font and KeyPreview as they are.
    ''' </summary>
    Private Sub ResetVariables()
        ' Clear the components collection.
        m_Components6.Clear()

        m_ScaleMode = ScaleModeConstants.vbTwips
        m_ScaleLeft = 0.0!
        m_ScaleTop = 0.0!
        m_CurrentX = 0.0!
        m_CurrentY = 0.0!

        m_DrawStyle = DrawStyleConstants.vbSolid
        m_DrawWidth = 1
        m_FillColor = Color.Black
        m_FillStyle = FillStyleConstants.vbFSTransparent
    End Sub

#End Region

#Region "IVB6ComponentContainer implementation"

    ''' <summary>Common interface for handling nested components and controls.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ContainedComponents As IContainer
        Get
            Return components
        End Get
    End Property

#End Region

#Region "ISupportInitialize implementation"

    ''' <summary>Begins the initialization of a control on a VB6Form, UserControl or other container.</summary>
    Protected Overridable Overloads Sub BeginInit() Implements ISupportInitialize.BeginInit
        ' Setting ObjectIsInitializing to True prevents layout recalculation by Anchor and Dock properties.
        ObjectIsInitializing = True

        ' InitProperties is raised while ObjectIsInitializing is True. During it
        ' EventsAreDisabled returns True, and setters that check the flag skip their side
        ' effects, such as the KeyPreview subscriptions and the Cls in BackColor.
        UserControl_InitProperties()
    End Sub

    ''' <summary>Ends the initialization of a control.</summary>
    Protected Overridable Overloads Sub EndInit() Implements ISupportInitialize.EndInit
        ' Cleared first so the Resize event and the steps below run with events enabled.
        ObjectIsInitializing = False

        ' ensures controls get redrawn from scratch
        RaiseEvent Resize()

        ' The Resize above is raised in design mode too. From here on everything is run-time
        ' only: Visible is set once from InvisibleAtRuntime, and Ambient.UserMode becomes
        ' True.
        If VB6Utils.IsDesignMode Then Exit Sub

        ' this optimization ensures that Visible property is set just once, preventing multiple Paint event on UserControls
        MyBase.Visible = Not InvisibleAtRuntime
        ' for now this flag is always true for UserControl objects
        AmbientProps.UserMode = True

        ' refresh all Image controls
        For Each item As Object In Me.Controls6
            ' Redraws the image from the Picture property.
            Dim imageCtrl As VB6Image = TryCast(item, VB6Image)
            If imageCtrl IsNot Nothing Then
                ' Assigning Picture to itself makes the Image control redraw. A Nothing
                ' picture is simply assigned back as Nothing.
                imageCtrl.Picture = imageCtrl.Picture
            End If
        Next

        ' Updates bound controls.
        For Each item As IVB6BoundControl In Me.BoundControls
            ' Data sources are resolved only now, once every child and bound control exists.
            ' Nothing is passed as the explicit data source.
            item.RealDataSource = VB6Utils.SetRealDataSource(item, Nothing, Me, item.DataMember)
        Next

        ' Re-register for the key press events of all children objects.
        If Me.KeyPreview Then
            ' A KeyPreview set during initialization only stored the flag, so the child
            ' subscriptions are made here. Already registered controls are skipped, so a
            ' second EndInit adds no duplicate handlers.
            RegisterAllKeyboardControls(True)
        End If
    End Sub

    ''' <summary>
    ''' Set by BeginInit and cleared by EndInit. While it is True, EventsAreDisabled returns
    ''' True and KeyPreview, BackColor and SetUserScaleMode defer their side effects.
    ''' </summary>
    Private m_ObjectIsInitializing As Boolean

    ''' <summary>Returns True if the object is being initialized and EndInit() hasn't been called.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ObjectIsInitializing As Boolean
        Get
            Return m_ObjectIsInitializing
        End Get
        Set(ByVal value As Boolean)
            m_ObjectIsInitializing = value
        End Set
    End Property

#End Region

#Region "IVB6ControlContainer implementation"
    ''' <summary>This property returns the collection of bound controls.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property BoundControls As List(Of IVB6BoundControl)
        Get
            Return m_BoundControls
        End Get
    End Property

#End Region

#Region "Control override"

    ' Occurs when the Visible property becomes False.
    Protected Event Hide As VB6EventHandler

    ' Occurs when the Visible property becomes True.
    Protected Event Show As VB6EventHandler

    ''' <summary>
    ''' m_Visible starts False, so the first time the control becomes visible, Show fires even
    ''' though no Hide came before it. Base handlers run before Show and Hide.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)

        ' Raise the Show/Hide events only if the Visible state is actually changed.
        ' This check is IMPORTANT to avoid infinite cycles in the event invocation pipeline.
        If MyBase.Visible = m_Visible Then Exit Sub

        ' Raise the custom Show/Hide events.
        If MyBase.Visible Then
            ' Ambient.Container is refreshed on every Show, so it follows a reparented
            ' control. With no parent it keeps its previous value.
            If MyBase.Parent IsNot Nothing Then
                AmbientProps.Container = MyBase.Parent
            End If

            VB6EventDispatcher.Raise(Me, "Show")
        Else
            VB6EventDispatcher.Raise(Me, "Hide")
        End If

        ' Save the current value for the next time.
        m_Visible = MyBase.Visible
    End Sub

    ''' <summary>Gets or sets the name of the object.</summary>
    Public Overloads Property Name As String Implements IVB6Component.Name
        Get
            Return MyBase.Name
        End Get
        Set(ByVal value As String)
            MyBase.Name = value
        End Set
    End Property

    ' Returns the index of the Control in the Form's Controls6 collection. 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Index As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property

    ''' <summary>Gets or sets the parent container of this object.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Container As Object Implements IVB6Control.Container
        Get
            Return VB6Utils.GetControlContainer(Me)
        End Get
        Set(ByVal value As Object)
            VB6Utils.ChangeContainer(Me, value)
        End Set
    End Property

    ''' <summary>Gets or sets the parent control of this object.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads ReadOnly Property Parent As Object Implements IVB6Component.Parent
        Get
            Return VB6Utils.GetControlParent(Me)
        End Get
    End Property

    ''' <summary>Returns the collection of non-visible Component6 objects.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Components6 As List(Of Component) Implements IVB6ComponentContainer.Components6
        Get
            Return m_Components6
        End Get
    End Property

    ''' <summary>Returns the components container as an IContainer object.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property ComponentsNET As System.ComponentModel.IContainer Implements IVB6ComponentContainer.ComponentsNET
        Get
            Return components
        End Get
    End Property

    ' TooltipControl is needed by VB6Image, VB6Label and VB6Frame controls.
    Private ReadOnly Property TooltipControl As ToolTip Implements IVB6ComponentContainer.TooltipControl
        Get
            Return ToolTip1
        End Get
    End Property

    ''' <summary>Returns True when events fired at runtime should be disabled or False otherwise.</summary>
    Public Function EventsAreDisabled() As Boolean
        ' Return True if either IsDesignMode or ObjectIsInitializing is True.
        Return VB6Utils.IsDesignMode OrElse ObjectIsInitializing
    End Function

    ''' <summary>Returns the collection of transparent controls hosted by this control.</summary>
    ''' <remarks>This property is necessary for executing the VB6Label.PerformClick() and VB6Label.PerformDoubleClick() methods.</remarks>
    <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Protected Friend Overloads Property TransparentControls As List(Of Control) Implements IVB6ControlContainer.TransparentControls
        Get
            ' The cached list is handed to VB6Utils along with Controls. The ControlAdded and
            ' ControlRemoved handler clears the cache when an Image or Label is added or
            ' removed.
            Return VB6Utils.GetTransparentControls(m_TransparentControls, Me.Controls)
        End Get
        Set(ByVal value As List(Of Control))
            m_TransparentControls = value
        End Set
    End Property

    ' Resets the TransparentControls list when a child control is added to or removed from the Controls collection.
    Private Sub ControlAdded_Handler(sender As Object, e As ControlEventArgs) Handles Me.ControlAdded, Me.ControlRemoved
        ' Reset the TransparentControls cache when a transparent control (Image, Label) is added or removed.
        If TypeOf e.Control Is VB6Image OrElse TypeOf e.Control Is VB6Label Then m_TransparentControls = Nothing
    End Sub

    ''' <summary>Returns the collection of "lightweight" child control objects.</summary>
    <EditorBrowsable(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Friend Overloads Property LightweightControls As List(Of VB6LightweightControl) Implements IVB6ComponentContainer.LightweightControls
        Get
            ' Built on first use and cached. Assigning Nothing forces a rebuild the next time
            ' it is read.
            If m_LightweightControls Is Nothing Then
                m_LightweightControls = VB6Utils.GetLightweightControls(Me)
            End If
            Return m_LightweightControls
        End Get
        Set(ByVal value As List(Of VB6LightweightControl))
            ' Allows resetting or setting the value of this array.
            m_LightweightControls = value
        End Set
    End Property

#End Region

#Region "Ambient functionality"

    ''' <summary>This event occurs when the value of an ambient property has changed.</summary>
    Protected Event AmbientChanged As VB6ByrefStringEventHandler

    Private WithEvents AmbientProps As VB6AmbientProperties

    Protected ReadOnly Property Ambient As VB6AmbientProperties
        Get
            Return AmbientProps
        End Get
    End Property

    ' Propagates the event to an external handler.
    Private Sub AmbientProps_AmbientChanged(ByRef propertyName As String) Handles AmbientProps.AmbientChanged
        VB6ByrefStringEventDispatcher.Raise(Me, "AmbientChanged", propertyName)
    End Sub

#End Region

#Region "UserControl object props"

    ' Returns the control itself.
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_Extender)>
    Public ReadOnly Property Extender As Object
        Get
            Return Me
        End Get
    End Property

    'Returns the window handle of the container
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Protected ReadOnly Property ContainerHWnd As Integer
        Get
            ' Container must be a Control, otherwise DirectCast throws InvalidCastException.
            ' ToInt32 throws OverflowException if the handle does not fit in 32 bits.
            Return DirectCast(Container, Control).Handle.ToInt32
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ContainedControls), System.Obsolete("The ContainedControls property isn't supported. This replacement property always returns the controls in the Controls6 collection.")>
    Protected ReadOnly Property ContainedControls As VB6ContainedControls
        Get
            Return New VB6ContainedControls(Me)
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_DataMembers), System.Obsolete("The DataMembers property isn't supported. This replacement property always returns Nothing.")>
    Protected ReadOnly Property DataMembers As Object
        Get
            Return Nothing
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Protected ReadOnly Property ParentControls As VB6ParentControls
        Get
            Return New VB6ParentControls(Me)
        End Get
    End Property

    ''' <summary>
    ''' width and height are in the current ScaleMode. They set the client area, so any border
    ''' adds to the outer size.
    ''' </summary>
    Protected Overloads Sub [Size6](ByVal width As Single, ByVal height As Single)
        ' get values in pixels
        width = ScaleX(width, ScaleMode, ScaleModeConstants.vbPixels)
        height = ScaleY(height, ScaleMode, ScaleModeConstants.vbPixels)
        ' set value
        MyBase.SetClientSizeCore(CInt(width), CInt(height))
    End Sub

    Private AltHasBeenProcessed As Boolean
    Private IgnoreUntilThisMsg As Integer
    ''' <summary>
    ''' Messages are filtered here before the base window procedure sees them. The first time
    ''' WM_MENUCHAR arrives while Alt alone is held, every message after it is dropped up to and
    ''' including the next WM_ERASEBKGND. AltHasBeenProcessed is never cleared in this class, so
    ''' this happens at most once per instance.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' special case for the alt key, to address quirk in .NET implementation
        ' 296 = WM_MENUCHAR, 20 = WM_ERASEBKGND
        If Not AltHasBeenProcessed AndAlso m.Msg = 296 AndAlso Control.ModifierKeys = Keys.Alt Then
            ' The WM_MENUCHAR itself still falls through to MyBase.WndProc. Only the messages
            ' that follow it are swallowed.
            IgnoreUntilThisMsg = 20
            AltHasBeenProcessed = True

        ElseIf IgnoreUntilThisMsg <> 0 Then
            If m.Msg = IgnoreUntilThisMsg Then
                IgnoreUntilThisMsg = 0
            End If
            ' The WM_ERASEBKGND that ends the run is swallowed too, because the counter is
            ' cleared just before this exit.
            Exit Sub
        ElseIf m.Msg = 20 Then
            ' Me.Parent is the VB6 Parent resolved through VB6Utils, not the Windows Forms
            ' parent. Any parent that is not a VB6Form lets the erase proceed.
            Dim parentForm As VB6Form = TryCast(Me.Parent, VB6Form)
            If parentForm IsNot Nothing AndAlso parentForm.ChildrenMustIgnoreEraseBackground Then Exit Sub
        End If

        ' WM_MOUSEACTIVATE (33) is handled only after the base procedure has activated the
        ' window.
        MyBase.WndProc(m)

        'add VB6 emulation logic to WM_MOUSEACTIVATE (33)
        ' (from MS: http://support.microsoft.com/kb/q136579/)
        If m.Msg = 33 Then ProcessMouseActivate()
    End Sub

    ''' <summary>
    ''' Runs after every WM_MOUSEACTIVATE. A click on a focusable tab-stop child leaves the
    ''' focus where Windows puts it. If a child already has the focus, nothing changes.
    ''' Otherwise the child with the lowest TabIndex gets it. With no candidate, nothing
    ''' changes.
    ''' </summary>
    Private Sub ProcessMouseActivate()
        ' Windows has activated the control: make sure the focus is set on a focusable child control
        ' exactly like what happens in VB6 UserControls
        Dim cc As Control
        ' If the mouse cursor is currently on top of a child control that can receive the focus , don't do anything
        cc = Me.GetChildAtPoint(Me.PointToClient(Control.MousePosition))
        If cc IsNot Nothing AndAlso cc.CanFocus AndAlso cc.TabStop Then Exit Sub

        ' find the child control with the lowest TabIndex
        Dim nextFocus As Control = Nothing
        Dim lowestTabIndex As Integer = Integer.MaxValue
        ' Only items of Controls6 are candidates, and items that are not Controls are skipped.
        ' The comparison is strict, so on equal TabIndex the first one in collection order
        ' wins.
        For Each ctl As Object In Me.Controls6
            Dim cc2 As Control = TryCast(ctl, Control)
            If cc2 Is Nothing OrElse Not cc2.CanFocus OrElse Not cc2.TabStop Then Continue For
            If cc2.Focused Then
                ' exit immediately if a child control has already the input focus
                Exit Sub
            ElseIf cc2.TabIndex < lowestTabIndex Then
                nextFocus = cc2
                lowestTabIndex = cc2.TabIndex
            End If
        Next
        If nextFocus IsNot Nothing Then
            nextFocus.Focus()
        End If
    End Sub

    ''' <summary>This property returns a Bitmap object that represents the control's background picture.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6BinaryProperty(VB6BinaryFormat.ByteArray2, -1, -1)>
    Public Overloads Property Picture As Image
        Get
            Return BackgroundImage
        End Get
        Set(ByVal value As Image)
            BackgroundImage = value
            ' Changing Picture wipes the AutoRedraw image and repaints with the new picture.
            ClearGraphics(False)
        End Set
    End Property

    ''' <summary>
    ''' Metafiles are stretched to the client. Other images are drawn unscaled at the top left,
    ''' because ImageLayout.None is used for them.
    ''' </summary>
    Private Sub RenderPicture()
        If Picture Is Nothing Then Exit Sub

        'Note that the standard PictureBox control always draw an image in
        ' its upper-left corner (when PictureBoxSizeMode is Normal) or fit
        ' it to the entire create area (when PictureBoxSizeMode is StretchImage):
        ' it never supports tiling an image.
        BackgroundImageLayout = Functions.IIF(TypeOf Picture Is Metafile, ImageLayout.Stretch, ImageLayout.None)
        ' get border size
        Dim borderSize As Size = VB6Utils.GetBorderSize(Me)

        ' With AutoRedraw, the picture is drawn across the client area inside the border, with
        ' lightweight controls on top. Otherwise the saved AutoRedraw image, if any, is
        ' copied.
        Dim gr As Graphics = AllocateGraphics(Nothing)
        If AutoRedraw Then
            gr.DrawImage(Picture, 0, 0, MyBase.Width - borderSize.Width, MyBase.Height - borderSize.Height)
            VB6Utils.RefreshLightweightControls(Me, gr)
        Else
            ' copy the graphics from the AutoRedrawGraphics
            RenderAutoRedrawGraphics(gr)
        End If
        ' release the graphics, and force a redraw
        ReleaseGraphics(gr)

        ' don't call Paint event for this Invalidate call
        IgnorePaintEvent = True
        ' The next OnPaint skips the VB6 Paint event and the AutoRedraw copy. If invalidation
        ' is suppressed at this point, the flag stays set until some later paint consumes it.
        InvalidateMe()
    End Sub

    ' Copy the AutoRedrawGraphics to the passed Graphics object. Returns True if AutoRedrawGraphics is not nothing
    Private Function RenderAutoRedrawGraphics(ByVal gr As Graphics) As Boolean
        ' The hDC handed out by the hDC property is released around the render and taken
        ' again. A caller holding the old value must read hDC again.
        If AutoRedrawGraphics IsNot Nothing Then
            ' release the HDC so Graphics can be modified
            If m_hDC <> 0 Then m_hDCGraphics.ReleaseHdc()
            ' render the AutoRedrawGraphics
            AutoRedrawGraphics.Render(gr)
            ' re-acquire the HDC if necessary
            If m_hDC <> 0 Then m_hDC = m_hDCGraphics.GetHdc.ToInt32
            Return True
        End If
        ' False means: no auto redraw graphics
        Return False
    End Function

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property Image As Image
        Get
            ' AutoRedraw is forced on for the copy and restored afterwards.
            Dim result As Bitmap
            Dim oldAutoRedraw As Boolean = Me.AutoRedraw
            Dim gr As Graphics
            ' make sure there's an AutoRedrawGraphics always
            Me.AutoRedraw = True
            ' then allocate the graphics layer and a bitmap
            gr = AllocateGraphics(Nothing)
            ' The Bitmap has the size of AutoRedrawRect, which OnResize only ever enlarges, so
            ' it can be larger than the control. The caller owns the Bitmap. An empty
            ' AutoRedrawRect makes the Bitmap constructor throw ArgumentException.
            result = New Bitmap(CInt(AutoRedrawRect.Width), CInt(AutoRedrawRect.Height), gr)
            ' draw the AutoRedrawGraphics
            Using destGr As Graphics = Graphics.FromImage(result)
                APIWrappers.CopyGraphics(gr, destGr, AutoRedrawRect)
            End Using
            ' restore AutoRedraw
            Me.AutoRedraw = oldAutoRedraw

            Return result
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Appearance As VB6AppearanceConstants
        Get
            Return m_Appearance
        End Get
        Set(ByVal value As VB6AppearanceConstants)
            If value <> VB6AppearanceConstants.Flat AndAlso value <> VB6AppearanceConstants.ThreeD Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_Appearance <> value Then
                m_Appearance = value
                ' Only a real change reapplies the Windows border.
                SetBorderStyle()
            End If
        End Set
    End Property

    ' Shadows the standard BorderStyle property: in .NET it's None or FixedSingle; VB uses FixedSingle or Fixed3D depending on the Appearance property.
    <Category("Appearance"), DefaultValue(GetType(VB6BorderStyleConstants), "1"), Localizable(True)>
    Public Overloads Property BorderStyle As VB6BorderStyleConstants
        Get
            Return m_BorderStyle
        End Get
        Set(ByVal value As VB6BorderStyleConstants)
            If value <> VB6BorderStyleConstants.None AndAlso value <> VB6BorderStyleConstants.FixedSingle Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            If m_BorderStyle <> value Then
                m_BorderStyle = value
                SetBorderStyle()
            End If
        End Set
    End Property
    Private Sub SetBorderStyle()
        ' VB6 None maps to None. FixedSingle becomes FixedSingle when Appearance is Flat and
        ' Fixed3D when it is ThreeD.
        If BorderStyle = VB6BorderStyleConstants.None Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.None
        ElseIf Appearance = VB6AppearanceConstants.Flat Then
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Else
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        End If
    End Sub

    ' HACK: the BackColor property hides the .NET property without VB6 semantic 
    <Category("Appearance")>
    Public Overloads Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            ' m_BackColor keeps the VB6 value even when BackStyle is transparent and the real
            ' color comes from the parent.
            m_BackColor = value
            ' Outside design mode and initialization, the control is also cleared. That wipes
            ' AutoRedraw content and resets CurrentX and CurrentY to ScaleLeft and ScaleTop.
            SetBackgroundColor()
            ' clear background if dealing with autoredraw
            If Not VB6Utils.IsDesignMode AndAlso Not ObjectIsInitializing Then Cls()
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeBackColor() As Boolean
        ' Required to properly serialize the BackColor property.
        Return Not m_BackColor.Equals(SystemColors.ButtonFace)
    End Function

    ''' <summary>This property specifies whether an object's background is transparent.</summary>
    <Localizable(True), RefreshProperties(RefreshProperties.All)> _
    <DefaultValue(GetType(VB6BackStyleConstants), "1"), Category("Appearance")>
    Public Property BackStyle As VB6BackStyleConstants
        Get
            Return m_BackStyle
        End Get
        Set(ByVal value As VB6BackStyleConstants)
            m_BackStyle = value
            SetBackgroundColor()
        End Set
    End Property
    ' Propagates the correct BackColor to the real control.
    Private Sub SetBackgroundColor()
        ' Transparency is emulated by copying the parent's BackColor at the time of the call.
        ' Without a parent, the control's own color is used.
        If Me.BackStyle = VB6BackStyleConstants.Opaque OrElse MyBase.Parent Is Nothing Then
            MyBase.BackColor = m_BackColor
        Else
            MyBase.BackColor = MyBase.Parent.BackColor
        End If
    End Sub

    ''' <summary>Returns or sets a value indicating whether a control's graphic methods work on the entire container or only the visible area.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_ClipBehavior), System.Obsolete("The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception.")>
    Public Property ClipBehavior As Short
        Get
            Return 0
        End Get
        Set(ByVal value As Short)
            If value <> 0 Then VB6Errors.UnsupportedMember(Me, "The ClipBehavior property isn't supported. It always returns 0-None, assigning a non-zero value throws an exception.")

        End Set
    End Property

    ''' <summary>Returns or sets a reference to an object containing a bitmap to be used as a mask with a wireless user control.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskPicture), System.Obsolete("The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception.")>
    Public Property MaskPicture As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The MaskPicture property isn't supported. It always returns Nothing, assigning a non-Nothing value throws an exception.")
        End Set
    End Property

    ''' <summary>Returns or sets a value indicating which color is used as a mask color with a wireless user control.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_MaskColor), System.Obsolete("The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception.")>
    Public Property MaskColor As Color
        Get
            Return Color.Black
        End Get
        Set(ByVal value As Color)
            If Not value.Equals(Color.Black) Then VB6Errors.UnsupportedMember(Me, "The MaskColor property isn't supported. It always returns 0-Black, assigning a different color throws an exception.")
        End Set
    End Property

    ''' <summary>This property returns or sets a value that determines whether a control is invisible at run time.</summary>
    <DefaultValue(False), Browsable(False)>
    Public Property InvisibleAtRuntime As Boolean
        Get
            Return m_InvisibleAtRuntime
        End Get
        Set(ByVal value As Boolean)
            m_InvisibleAtRuntime = value
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(True)>
    Public Overloads Property Visible() As Boolean
        Get
            ' With InvisibleAtRuntime True, every read or write goes through
            ' CheckVisibleIsSupported first. ClearGraphics reads MyBase.Visible instead, through
            ' SetRedrawFlag.
            CheckVisibleIsSupported()
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            CheckVisibleIsSupported()
            MyBase.Visible = value
        End Set
    End Property
    Private Sub CheckVisibleIsSupported()
        If InvisibleAtRuntime Then
            VB6Errors.UnsupportedMember(Me, "The Visible property isn't supported for this control")
        End If
    End Sub

    ' Shadows the standard Dock property: in VB6 it is named Align and it has a different set of constants.
    Public Overloads Property Align As AlignConstants
        Get
            ' Select enumeration constants based on DockStyle value.
            Select Case Me.Dock
                ' DockStyle.Fill and DockStyle.None both read back as vbAlignNone.
                Case DockStyle.Top
                    Return AlignConstants.vbAlignTop
                Case DockStyle.Bottom
                    Return AlignConstants.vbAlignBottom
                Case DockStyle.Left
                    Return AlignConstants.vbAlignLeft
                Case DockStyle.Right
                    Return AlignConstants.vbAlignRight
                Case Else
                    Return AlignConstants.vbAlignNone
            End Select
        End Get
        Set(ByVal value As AlignConstants)
            ' Convert from VB6 to .NET DockStyle enumeration.
            Select Case value
                Case AlignConstants.vbAlignNone
                    Me.Dock = DockStyle.None
                Case AlignConstants.vbAlignTop
                    Me.Dock = DockStyle.Top
                Case AlignConstants.vbAlignBottom
                    Me.Dock = DockStyle.Bottom
                Case AlignConstants.vbAlignLeft
                    Me.Dock = DockStyle.Left
                Case AlignConstants.vbAlignRight
                    Me.Dock = DockStyle.Right
                Case Else
                    ' Values outside the five VB6 constants leave Dock unchanged and are
                    ' reported as invalid.
                    VB6Errors.InvalidPropertyValue(Nothing)
            End Select
        End Set
    End Property

    ''' <summary>Returns whether a property can change.</summary>
    Protected Function CanPropertyChange(ByVal propertyName As String) As Boolean
        Return True
    End Function

    ''' <summary>Sets the flag signaling that a value property must be persisted.</summary>
    Protected Sub PropertyChanged(Optional ByVal propertyName As String = Nothing)
        ' Null or empty names are ignored. Repeating a name just sets the same entry again.
        If Not String.IsNullOrEmpty(propertyName) Then changedProperties(propertyName) = True
    End Sub

    ''' <summary>Sets the flag signaling that a Data Binding member must be persisted.</summary>
    Protected Sub DataMemberChanged(ByVal dataMember As String)
        If Not String.IsNullOrEmpty(dataMember) Then changedMembers(dataMember) = True

        ' GetDataMember is called only when this control itself implements
        ' IVB6DataSourceClass, and args starts as Nothing.
        Dim dataSource As IVB6DataSourceClass = TryCast(Me, IVB6DataSourceClass)
        If dataSource IsNot Nothing Then
            Dim args As Object = Nothing
            dataSource.GetDataMember(dataMember, args)
        End If
    End Sub

    ''' <summary>This event fires immediately after invoking the AsyncRead method.</summary>
    ''' <remarks>In VB6 it fires when reading terminates. In this .NET class it fires immediately after
    ''' invoking AsyncRead() and in a synchronous fashion.</remarks>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadComplete), System.Obsolete("The AsyncReadComplete event isn't fully supported. This event fires immediately after invoking the AsyncRead method.")>
    Protected Event AsyncReadComplete As VB6AsyncPropertyEventHandler

    ''' <summary>The AsyncRead method reads and returns a file that contains a picture or binary data.</summary>
    <System.Obsolete("The AsyncRead method isn't fully supported. This replacement method reads the property in a synchronous fashion."),
        VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncRead)>
    Protected Sub AsyncRead(ByVal Target As String, ByVal AsyncType As Integer,
    Optional ByVal PropertyName As String = Nothing, Optional ByVal AsyncReadOptions As Object = Nothing)
        Dim value As Object = Nothing
        ' Read synchronously. Any failure is swallowed, and the event still fires with a
        ' Nothing value. Image.FromFile keeps the file locked for as long as the image exists.
        Try
            If AsyncType = AsyncTypeConstants.vbAsyncTypePicture Then
                value = System.Drawing.Image.FromFile(Target)
            Else
                value = System.IO.File.ReadAllBytes(Target)
            End If

        Catch ex As Exception
        End Try
        Dim asyncProp As New VB6AsyncProperty(Target, CType(AsyncType, AsyncTypeConstants), PropertyName, value)
        ' Raised before AsyncRead returns.
        VB6AsyncPropertyEventDispatcher.Raise(Me, "AsyncReadComplete", asyncProp)
    End Sub

    ''' <summary>The CancelAsyncRead method signals the control to cancel a previous asynchronous read operation.</summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_CancelAsyncRead), System.Obsolete("The CancelAsyncRead method isn't supported. This replacement method does nothing.")>
    Protected Sub CancelAsyncRead(Optional ByVal propertyName As String = Nothing)
        ' do nothing
    End Sub

    ''' <summary>Indicates the access keys to be used for direct access to controls placed on a UserControl.</summary>
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeys), System.Obsolete("The AccessKeys property isn't supported. This replacement property doesn't affect the way hotkeys are handled.")>
    Protected Property AccessKeys As String
        Get
            Return m_AccessKeys
        End Get
        Set(ByVal value As String)
            ' Save the value, that can be read at run time, but nothing will happen.
            m_AccessKeys = value
        End Set
    End Property

    'Indicates that events are frozen
    Protected ReadOnly Property EventsFrozen As Boolean
        Get
            Return EventsAreDisabled()
        End Get
    End Property

    ' Indicates the behavior of the HitTest event.
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitBehavior), System.Obsolete("The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception.")>
    Protected Property HitBehavior As Integer
        Get
            Return 1
        End Get
        Set(ByVal value As Integer)
            If value <> 1 Then VB6Errors.UnsupportedMember(Me, "The HitBehavior property isn't supported. This replacement property always returns 1-UseRegion, assigning a different value throws an exception.")
        End Set
    End Property

    <System.Obsolete("The HyperLink property isn't supported. This replacement property always returns Nothing."),
      VB6Annotation(WarningID:=VB6WarningID.UserControl_HyperLink)>
    Protected ReadOnly Property HyperLink As VB6Hyperlink
        Get
            Return Nothing
        End Get
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_PropertyPages), System.Obsolete("The PropertyPages property isn't supported. This replacement property does nothing.")>
    Protected Default Property PropertyPages(ByVal index As Integer) As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' Do nothing.
        End Set
    End Property

#End Region

#Region "Keyboard and focus events"

    ' Triggered when a user presses a key for which there is a corresponding label with an access key.
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AccessKeyPress), System.Obsolete("The AccessKeyPress event isn't supported.")>
    Protected Event AccessKeyPress As VB6KeyPressEventHandler

    ' Triggered periodically during an asynchronous read operation.
    <VB6Annotation(WarningID:=VB6WarningID.UserControl_AsyncReadProgress), System.Obsolete("The AsyncReadProgress event isn't supported.")>
    Protected Event AsyncReadProgress As VB6AsyncPropertyEventHandler

    <VB6Annotation(WarningID:=VB6WarningID.UserControl_HitTest), System.Obsolete("The HitTest event isn't supported.")>
    Protected Event HitTest As VB6HitTestEventHandler

    ''' <summary>Gets or sets a value that indicates whether the control receives the key events of its child controls.</summary>
    <Category("Behavior")>
    Public Property KeyPreview() As Boolean
        Get
            Return m_KeyPreview
        End Get
        Set(ByVal value As Boolean)
            ' Setting the same value does nothing. While initializing only the flag changes,
            ' and EndInit makes the subscriptions.
            If m_KeyPreview <> value Then
                m_KeyPreview = value

                ' Register or unregister the events only if we're not initializing.
                If Not ObjectIsInitializing Then
                    RegisterAllKeyboardControls(value)
                End If
            End If
        End Set
    End Property
    ' This method is invoked either as a result of setting the KeyPreview property or at initialization end.
    ' It scans all child controls and subscribes them to the various Keypress-related events.
    Private Sub RegisterAllKeyboardControls(ByVal register As Boolean)
        ' Items that are not Controls are ignored by RegisterKeyboardEvents.
        For Each item As Object In Me.Controls6
            RegisterKeyboardEvents(TryCast(item, Control), register)
        Next
    End Sub

    ' Either subscribe to or unsubscribe from relevant events.
    Private Sub RegisterKeyboardEvents(ByVal ctrl As Control, ByVal register As Boolean)
        ' Do nothing if not passed a Control object.
        If ctrl Is Nothing Then Exit Sub

        ' registeredControls prevents double subscription, so registering twice still routes
        ' each key only once.
        If register AndAlso Not registeredControls.Contains(ctrl) Then
            AddHandler ctrl.KeyPress, AddressOf Control_KeyPress
            AddHandler ctrl.KeyDown, AddressOf Control_KeyDown
            AddHandler ctrl.KeyUp, AddressOf Control_KeyUp
            registeredControls.Add(ctrl)

        ElseIf Not register AndAlso registeredControls.Contains(ctrl) Then
            RemoveHandler ctrl.KeyPress, AddressOf Control_KeyPress
            RemoveHandler ctrl.KeyDown, AddressOf Control_KeyDown
            RemoveHandler ctrl.KeyUp, AddressOf Control_KeyUp
            registeredControls.Remove(ctrl)
        End If
    End Sub

    ' Register for keyboard events when a child control is added.
    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)

        ' Children added later are subscribed only while KeyPreview is True. The same check on
        ' removal unsubscribes them.
        If Me.KeyPreview Then
            RegisterKeyboardEvents(e.Control, True)
        End If
    End Sub
    ' Unregister the keyboard events when the control is removed.
    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        MyBase.OnControlRemoved(e)

        If Me.KeyPreview Then
            RegisterKeyboardEvents(e.Control, False)
        End If
    End Sub

    ' Intercept the keys of child controls and propagate them to this control.
    Private Sub Control_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The child's own event args are passed on, so handlers of this control see the
        ' child's key.
        If Me.KeyPreview Then
            OnKeyPress(e)
        End If
    End Sub
    Private Sub Control_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Me.KeyPreview Then
            OnKeyDown(e)
        End If
    End Sub
    Private Sub Control_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Me.KeyPreview Then
            OnKeyUp(e)
        End If
    End Sub

    Protected Event EnterFocus As VB6EventHandler

    Protected Event ExitFocus As VB6EventHandler

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        VB6EventDispatcher.Raise(Me, "EnterFocus")
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)
        VB6EventDispatcher.Raise(Me, "ExitFocus")
    End Sub

    ' control collection used for VB6 compatibility (contains VB6 controls only)
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property Controls6 As VB6ControlCollection
        Get
            ' A new wrapper is built on each access, so every read inside a loop builds
            ' another one.
            Return New VB6ControlCollection(Me)
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property Count As Short
        Get
            ' CShort throws OverflowException above 32767 controls.
            Return CShort(Controls6.Count)
        End Get
    End Property

    ' HACK: hide the .NET ActiveControl property which might return .NET (non VB6) controls
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows ReadOnly Property ActiveControl() As Object
        Get
            Return MyBase.ActiveControl
        End Get
    End Property

    'Shows a pop-up menu
    Public Sub PopupMenu(ByVal menu As VB6Menu, Optional ByVal flags As MenuControlConstants = MenuControlConstants.vbPopupMenuLeftAlign,
     Optional ByVal x As Single = Single.MinValue, Optional ByVal y As Single = Single.MinValue, Optional ByVal boldCommand As Object = Nothing)
        ' if x and y aren't specified use cursor position
        Dim pt As Point = Me.PointToClient(Control.MousePosition)
        ' Both x and y must be given. If either is Single.MinValue, the cursor position is
        ' used. Given coordinates are in the current scale and include the menu offset.
        If x <> Single.MinValue AndAlso y <> Single.MinValue Then pt = Me.ScaleCoordsToPixels(x, y)
        VB6Utils.ShowPopupMenu(Me, menu, flags, pt, boldCommand)
    End Sub

    ' Emulates the Left property, which must be always in twips
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Left)
        End Get
        Set(ByVal value As Single)
            MyBase.Left = VB6Utils.ToPixelX(Me, value)
        End Set
    End Property
    ' Emulates the Top property, which must be always in twips
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Top)
        End Get
        Set(ByVal value As Single)
            MyBase.Top = VB6Utils.ToPixelY(Me, value)
        End Set
    End Property

    ' Emulates the .NET Width property honoring the current ScaleMode property setting
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Width() As Single
        Get
            Return VB6Utils.FromPixelX(Me, MyBase.Width, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Width = VB6Utils.ToPixelX(Me, value, True)
        End Set
    End Property
    ' Emulates the .NET Height property honoring the current ScaleMode property setting
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Overloads Property Height() As Single
        Get
            Return VB6Utils.FromPixelY(Me, MyBase.Height, True)
        End Get
        Set(ByVal value As Single)
            MyBase.Height = VB6Utils.ToPixelY(Me, value, True)
        End Set
    End Property

    'Implements the Move() properly honoring the current ScaleMode property setting
    Public Sub Move(left As Single, Optional top As Single = Single.MinValue,
            Optional width As Single = Single.MinValue, Optional height As Single = Single.MinValue)

        ' Single.MinValue marks an omitted argument, which is replaced by the current value.
        ' left is always required.
        If top = Single.MinValue Then top = Me.Top
        If width = Single.MinValue Then width = Me.Width
        If height = Single.MinValue Then height = Me.Height
        MyBase.SetBounds(VB6Utils.ToPixelX(Me, left), VB6Utils.ToPixelY(Me, top), VB6Utils.ToPixelX(Me, width, True), VB6Utils.ToPixelY(Me, height, True))
    End Sub

    'Note: the position argument only distinguishes foreground from background
    'http://msdn.microsoft.com/en-us/library/3746bbb8(VS.85).aspx
    Public Sub ZOrder(Optional ByVal position As Integer = 0)
        ' Only zero brings the control to the front. Any other value sends it to the back.
        If position = 0 Then
            Me.BringToFront() 'Foreground
        Else
            Me.SendToBack() 'Background
        End If
    End Sub

#End Region

#Region "Scale property set"
    ''' <summary>Returns or sets the scale mode used for graphic methods.</summary>
    <Category("Scale"), DefaultValue(1)>
    Public Property ScaleMode() As ScaleModeConstants Implements IVB6ControlContainer.ScaleMode
        Get
            Return m_ScaleMode
        End Get
        Set(ByVal Value As ScaleModeConstants)
            ' Goes through SetUserScaleMode, so a run-time change also clears ScaleLeft and
            ' ScaleTop.
            SetUserScaleMode(Value)
        End Set
    End Property

    ''' <summary>Returns or sets a value for the leftmost horizontal coordinate (x-axis) of the control.</summary>
    <Category("Scale"), DefaultValue(0.0!)>
    Public Property ScaleLeft() As Single
        Get
            Return m_ScaleLeft
        End Get
        Set(ByVal Value As Single)
            ' Assigning the current value returns at once and does not switch ScaleMode to
            ' vbUser.
            If Value = ScaleLeft Then Exit Property

            ' The switch to vbUser must come before the store. When the mode really changes at
            ' run time outside initialization, SetUserScaleMode zeroes m_ScaleLeft and
            ' m_ScaleTop, which would wipe a value stored first.
            SetUserScaleMode()
            m_ScaleLeft = Value
        End Set
    End Property
    ''' <summary>
    ''' The origin is persisted only in vbUser mode and only when it is non-zero.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeScaleLeft() As Boolean
        ' Required to properly serialize the control.
        Return ScaleMode = ScaleModeConstants.vbUser AndAlso ScaleLeft <> 0.0!
    End Function

    ''' <summary>Returns or sets a value for the uppermost vertical coordinate (y-axis) of the control.</summary>
    <Category("Scale"), DefaultValue(0.0!)>
    Public Property ScaleTop() As Single
        Get
            Return m_ScaleTop
        End Get
        Set(ByVal Value As Single)
            If Value = ScaleTop Then Exit Property

            ' Same order as ScaleLeft: switch the mode first, then store, so the reset in
            ' SetUserScaleMode cannot overwrite the new origin.
            SetUserScaleMode()
            m_ScaleTop = Value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeScaleTop() As Boolean
        ' Required to properly serialize the control.
        Return ScaleMode = ScaleModeConstants.vbUser AndAlso ScaleTop <> 0.0!
    End Function

    ''' <summary>Returns or sets a value that specifies a user-defined horizontal measurement (x-axis) of the control.</summary>
    <Category("Scale")>
    Public Property ScaleWidth() As Single
        Get
            ' Client width in pixels times units per pixel. In the default twips, at 15 twips
            ' per pixel, a 200 pixel client reads 3000.
            Return ClientRectangle.Width * RatioX
        End Get
        Set(ByVal Value As Single)
            If Value = ScaleWidth Then Exit Property

            SetUserScaleMode()
            ' RatioX becomes user units per pixel: ScaleWidth 100 on a 200 pixel client gives
            ' 0.5. A negative value flips the x-axis. The ratio is fixed at this moment, so a
            ' later resize changes ScaleWidth rather than keeping it.
            RatioX = Value / ClientRectangle.Width
        End Set
    End Property
    ''' <summary>
    ''' The extents are persisted only in vbUser mode. In other modes they follow from the
    ''' client size.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeScaleWidth() As Boolean
        ' Required to properly serialize the control.
        Return Me.ScaleMode = ScaleModeConstants.vbUser
    End Function

    ''' <summary>Returns or sets a value that specifies a user-defined vertical measurement (y-axis) of the control.</summary>
    <Category("Scale")>
    Public Property ScaleHeight() As Single
        Get
            Return ClientRectangle.Height * RatioY
        End Get
        Set(ByVal Value As Single)
            If Value = ScaleHeight Then Exit Property

            SetUserScaleMode()
            ' Same as ScaleWidth on the y-axis. A negative ScaleHeight makes y grow upward.
            RatioY = Value / ClientRectangle.Height
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeScaleHeight() As Boolean
        ' Required to properly serialize the control.
        Return Me.ScaleMode = ScaleModeConstants.vbUser
    End Function

    ' (Re)sets ScaleMode property
    Private Sub SetUserScaleMode(Optional ByVal newScaleMode As ScaleModeConstants = ScaleModeConstants.vbUser)
        ' Stores the new mode. In design mode that is all. At run time, a real change clears
        ' ScaleLeft and ScaleTop, except while initializing so persisted values survive. For
        ' every mode but vbUser it also recomputes RatioX and RatioY. Switching to vbUser
        ' keeps the previous ratios, so the user scale starts out equal to the old unit.
        Dim oldScaleMode As Integer = ScaleMode

        ' save value
        m_ScaleMode = newScaleMode

        ' if in design mode, QUIT!
        If VB6Utils.IsDesignMode Then Exit Sub

        ' Otherwise, if not initializing, reset scale left and scale top
        If oldScaleMode = CInt(newScaleMode) Then Exit Sub
        If Not ObjectIsInitializing Then
            m_ScaleLeft = 0
            m_ScaleTop = 0
        End If

        'compute the ratios of the new coordinate system
        If newScaleMode <> ScaleModeConstants.vbUser Then
            ' UnitToPixelRatio is used as units per pixel, the same direction as ScaleWidth =
            ' pixels * RatioX.
            RatioX = VB6Utils.UnitToPixelRatio(CInt(newScaleMode), True)
            RatioY = VB6Utils.UnitToPixelRatio(CInt(newScaleMode), False)
        End If
    End Sub
#End Region

#Region "Graphics-related code"

    ' Invalidates the control on behalf of the IVB6ControlContainer interface.
    Private Sub IVB6ControlContainer_Invalidate() Implements IVB6ControlContainer.Invalidate
        InvalidateMe()
    End Sub

    ''' <summary>Dynamically scale coordinate system in use of this UserControl.</summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Scale(ParamArray args() As Single) 'scaling parameters are (x1, y1, x2, y2)
        ' No arguments restores twips. Four arguments are the corners (x1, y1) and (x2, y2):
        ' Scale 10, 20, 110, 70 gives ScaleLeft 10, ScaleTop 20, ScaleWidth 100 and
        ' ScaleHeight 50. Reversed corners give negative extents and flipped axes.
        If args.Length = 0 Then
            SetUserScaleMode(ScaleModeConstants.vbTwips)
        ElseIf args.Length = 4 Then
            ' Whichever of these four assignments first changes the mode to vbUser zeroes
            ' ScaleLeft and ScaleTop. After that the mode no longer changes, so later
            ' assignments are kept.
            ScaleLeft = args(0)
            ScaleTop = args(1)
            ScaleWidth = args(2) - args(0)
            ScaleHeight = args(3) - args(1)
        Else
            ' Any other argument count is rejected, including two.
            Throw New ArgumentException("Invalid number of arguments")
        End If
    End Sub

    ' Converts between ScaleMode.
    Function ScaleX(ByVal width As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleX
        Return ScaleXY(width, fromScale, toScale, True)
    End Function
    Function ScaleY(ByVal height As Single, Optional ByVal fromScale As Integer = -1, Optional ByVal toScale As Integer = -1) As Single Implements IVB6ControlContainer.ScaleY
        Return ScaleXY(height, fromScale, toScale, False)
    End Function
    ''' <summary>
    ''' In design mode the value is returned unchanged. Otherwise value / ratio(from) gives
    ''' pixels, and * ratio(to) gives target units. Going from twips at 15 per pixel to a unit
    ''' with ratio 1, 1500 becomes 100.
    ''' </summary>
    Private Function ScaleXY(ByVal value As Single, ByVal fromScale As Integer, ByVal toScale As Integer, ByVal xAxis As Boolean) As Single
        If Me.DesignMode Then Return value

        'default ScaleModes are vbHimetric and the current ScaleMode
        If fromScale < 0 AndAlso toScale < 0 Then
            ' With both omitted, the conversion runs from HIMETRIC to the current ScaleMode.
            fromScale = ScaleModeConstants.vbHimetric
            toScale = CInt(Me.ScaleMode)
        ElseIf fromScale < 0 OrElse toScale < 0 Then
            ' Giving only one of the two raises error 448.
            Err.Raise(448)
        ElseIf fromScale < 0 Then
            fromScale = CInt(Me.ScaleMode)
        ElseIf toScale < 0 Then
            toScale = CInt(Me.ScaleMode)
        End If

        ' A zero mode (vbUser) has no fixed ratio, so it is rejected on either side with error
        ' 5.
        If fromScale = 0 OrElse toScale = 0 Then
            Err.Raise(5)
        End If
        Return value / VB6Utils.UnitToPixelRatio(fromScale, xAxis) * VB6Utils.UnitToPixelRatio(toScale, xAxis)
    End Function

    ' Converts from Scale measurement to pixel
    Friend Function ToPixelsX(ByVal x As Single, Optional ByVal isSize As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsX
        ' Positions are offset by ScaleLeft, sizes are not. With ScaleLeft 100 and RatioX 15,
        ' x = 1600 maps to (1600 - 100) / 15 = 100 pixels. CInt rounds half to even.
        If Not isSize Then x -= Me.ScaleLeft
        Return CInt(x / RatioX)
    End Function
    Friend Function ToPixelsY(ByVal y As Single, Optional ByVal isSize As Boolean = False,
                Optional ByVal ignoreMenu As Boolean = False) As Integer Implements IVB6ControlContainer.ToPixelsY
        If Not isSize Then y -= Me.ScaleTop
        ' Positions move down by the main menu height unless ignoreMenu is set, so y =
        ' ScaleTop lands below the menu. FromPixelsY subtracts the same amount, keeping the
        ' two inverse.
        Dim result As Integer = CInt(y / RatioY)
        ' Take care of an eventual menu.
        If Not isSize AndAlso Not ignoreMenu Then result += VB6Utils.GetMainMenuHeight(Me)
        Return result
    End Function
    ' Converts from pixel to Scale measurement
    Friend Function FromPixelsX(ByVal x As Integer, Optional ByVal isSize As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsX
        ' Inverse of ToPixelsX: 100 pixels with RatioX 15 and ScaleLeft 100 give 1600. No
        ' rounding happens on this side.
        Dim result As Single = x * RatioX
        If Not isSize Then result += Me.ScaleLeft
        Return result
    End Function
    Friend Function FromPixelsY(ByVal y As Integer, Optional ByVal isSize As Boolean = False,
                Optional ByVal ignoreMenu As Boolean = False) As Single Implements IVB6ControlContainer.FromPixelsY
        ' Take care of an eventual menu.
        If Not isSize AndAlso Not ignoreMenu Then y -= VB6Utils.GetMainMenuHeight(Me)
        Dim result As Single = y * RatioY
        If Not isSize Then result += Me.ScaleTop
        Return result
    End Function

    Friend Function ScaleCoordsToPixels(ByVal x As Single, ByVal y As Single, _
        Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As Point
        Dim xpx As Integer = ToPixelsX(x, isSize)
        Dim ypx As Integer = ToPixelsY(y, isSize, ignoreMenu)
        Dim result As New Point(xpx, ypx)
        Return result
    End Function
    Friend Function PixelsToScaleCoords(ByVal x As Integer, ByVal y As Integer, _
        Optional ByVal isSize As Boolean = False, Optional ByVal ignoreMenu As Boolean = False) As PointF
        Dim xp As Single = FromPixelsX(x, isSize)
        Dim yp As Single = FromPixelsY(y, isSize, ignoreMenu)
        Dim result As New PointF(xp, yp)
        Return result
    End Function

    'Property that determines whether the visual objects are retained in memory.
    <Category("Behavior"), DefaultValue(False)>
    Public Property AutoRedraw As Boolean
        Get
            Return m_AutoRedraw
        End Get
        Set(ByVal Value As Boolean)
            ' Only the flag is stored, and the buffer fields are not touched here. Graphics
            ' methods read the flag when they allocate and release.
            m_AutoRedraw = Value
        End Set
    End Property

    'Clears the background graphics and update its content by re-rendering
    ' the Picture object or the saved graphics
    ' if preserveSavedGraphics is true it preserves the saved graphics and redraws that
    ' (this approach is used by the Cls method in AutoRedraw=False mode)
    Private Sub ClearGraphics(ByVal preserveSavedGraphics As Boolean)
        ' stop WM_PAINT events
        SetRedrawFlag(False)

        ' Repainting is suspended while the window is cleared and redrawn, and resumed with a
        ' single Refresh at the end.
        Using gr As Graphics = CreateGraphics()
            gr.Clear(Me.BackColor)
            If AutoRedrawGraphics IsNot Nothing Then
                ' Cls with AutoRedraw False keeps the saved AutoRedraw image and copies it
                ' back. Every other caller wipes it to BackColor and redraws Picture on it.
                If preserveSavedGraphics Then
                    ' restore the graphics image from the AutoRedraw image
                    RenderAutoRedrawGraphics(gr)
                Else
                    AutoRedrawGraphics.Graphics.Clear(Me.BackColor)
                    ' redraw the picture (if defined)
                    RenderPicture()
                End If
            Else
                ' redraw the picture (if defined)
                RenderPicture()
            End If

            ' render lightweight controls
            VB6Utils.RefreshLightweightControls(Me, gr)
        End Using

        ' restart WM_PAINT events and force an update of the window content
        SetRedrawFlag(True)
        RefreshMe()
    End Sub

    ' Enables/disables processing of the WM_PAINT message for this control
    Private Sub SetRedrawFlag(ByVal enabled As Boolean)
        ' only visible controls can redraw
        If Not MyBase.Visible Then Exit Sub

        ' 11 = WM_SETREDRAW
        Dim msg As System.Windows.Forms.Message = System.Windows.Forms.Message.Create(Me.Handle, 11, Functions.IIF(enabled, New IntPtr(1), IntPtr.Zero), IntPtr.Zero)
        ' Sent straight to MyBase.WndProc so the message filter in this class's WndProc never
        ' sees it. wParam 1 enables redrawing and 0 disables it. MyBase.Visible is read
        ' directly, so CheckVisibleIsSupported does not run here.
        MyBase.WndProc(msg)
    End Sub

    'Releases the graphic allocated by AllocateGraphics
    'REMARK: the HDC is no longer valid after calling this method
    ''' <summary>
    ''' The Graphics to draw on: the AutoRedraw buffer, made on first use, or a new one for the
    ''' window; ReleaseGraphics takes it back.
    ''' </summary>
    Protected Function AllocateGraphics(Optional ByVal defaultGraphics As Graphics = Nothing) As Graphics Implements IVB6ControlContainer.AllocateGraphics
        If Not AutoRedraw Then Return CreateGraphics()
        If AutoRedrawGraphics Is Nothing Then AutoRedrawGraphics = VB6Utils.CreateAutoRedrawBuffer(Me, AutoRedrawContext, AutoRedrawRect)
        Return AutoRedrawGraphics.Graphics
    End Function

    Protected Sub ReleaseGraphics(ByVal gr As Graphics) Implements IVB6ControlContainer.ReleaseGraphics
        ' With AutoRedraw, the Graphics is not disposed. The control is only invalidated, so
        ' OnPaint copies AutoRedrawGraphics to the screen. Without AutoRedraw the Graphics is
        ' disposed and must not be used again. The flag is read now, so it must be the same as
        ' when the Graphics was allocated.
        If Me.AutoRedraw Then
            InvalidateMe()
        Else
            gr.Dispose()
        End If
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentX As Single
        Get
            Return m_CurrentX
        End Get
        Set(ByVal value As Single)
            m_CurrentX = value
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property CurrentY As Single
        Get
            Return m_CurrentY
        End Get
        Set(ByVal value As Single)
            m_CurrentY = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(DrawStyleConstants), "0")>
    Public Overloads Property DrawStyle As DrawStyleConstants
        Get
            Return m_DrawStyle
        End Get
        Set(ByVal value As DrawStyleConstants)
            m_DrawStyle = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(1S)>
    Public Overloads Property DrawWidth As Short
        Get
            Return m_DrawWidth
        End Get
        Set(ByVal value As Short)
            If value < 1 Then VB6Errors.InvalidPropertyValue(Nothing)
            m_DrawWidth = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(DrawStyleConstants), "0")>
    Public Overloads Property FillColor As Color
        Get
            Return m_FillColor
        End Get
        Set(ByVal Value As Color)
            m_FillColor = Value
        End Set
    End Property
    <EditorBrowsable(EditorBrowsableState.Never)>
    Function ShouldSerializeFillColor() As Boolean
        ' Required to properly serialize the control.
        Return Not FillColor.Equals(Color.Black)
    End Function

    <Category("Behavior"), DefaultValue(GetType(FillStyleConstants), "1")>
    Public Overloads Property FillStyle As FillStyleConstants
        Get
            Return m_FillStyle
        End Get
        Set(ByVal value As FillStyleConstants)
            m_FillStyle = value
        End Set
    End Property

#Region "Graphics methods"

    ''' <summary>Clears the control.</summary>
    Public Sub Cls()
        ' clear background if dealing with autoredraw
        ClearGraphics(Not Me.AutoRedraw)

        ' CLS resets current positions too
        CurrentX = ScaleLeft
        CurrentY = ScaleTop
    End Sub

    ''' <summary>Draws a circle, an ellipse, or an arc.</summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Circle( _
        ByVal options As GraphicsOptions, _
        ByVal x As Single, _
        ByVal y As Single, _
        ByVal radius As Single, _
        Optional ByVal color As Object = Nothing, _
        Optional ByVal arcStart As Double = 0.0, _
        Optional ByVal arcEnd As Double = Math.PI + Math.PI, _
        Optional ByVal aspect As Single = 1.0!)

        'set default foreground color for drawing as the current ForeColor
        If color Is Nothing Then color = ForeColor

        'evaluate the STEP keyword
        If (options And GraphicsOptions.Step) <> 0 Then
            x += CurrentX
            y += CurrentY
        End If

        'compute bounding box
        Dim rx As Single = radius
        Dim ry As Single = radius
        ' radius is the larger semi-axis. With radius 100, aspect 0.5 gives rx 100 and ry 50,
        ' and aspect 2 gives rx 50 and ry 100.
        If aspect < 1 Then
            ry *= aspect
        ElseIf aspect > 1 Then
            rx /= aspect
        End If
        Dim leftX As Single = x - rx
        Dim leftY As Single = y - ry
        Dim rightX As Single = x + rx
        Dim rightY As Single = y + ry

        'get center, left top and right bottom points in pixels
        Dim centerPt As Point = ScaleCoordsToPixels(x, y)
        ' Min and Abs keep the rectangle valid when a negative ScaleWidth or ScaleHeight
        ' reverses the corners.
        Dim leftTopPt As Point = ScaleCoordsToPixels(leftX, leftY)
        Dim rightBottomPt As Point = ScaleCoordsToPixels(rightX, rightY)

        'get the rectangle that encloses the circle/ellipse
        Dim rect As New Rectangle(Math.Min(leftTopPt.X, rightBottomPt.X), _
                    Math.Min(leftTopPt.Y, rightBottomPt.Y), _
                    Math.Abs(rightBottomPt.X - leftTopPt.X), Math.Abs(rightBottomPt.Y - leftTopPt.Y))

        'if aspect = 1 make sure the rectangle is square
        If aspect = 1.0! AndAlso rect.Width <> rect.Height Then
            ' Rounding can leave a circle's box a pixel off square. The box becomes width by
            ' width, moved down by half the difference: 20 by 21 keeps its y, because (21 -
            ' 20) \ 2 = 0.
            rect = New Rectangle(rect.X, rect.Y + (rect.Height - rect.Width) \ 2, rect.Width, rect.Width)
        End If

        Dim gr As Graphics = AllocateGraphics(Nothing)

        ' Only the exact defaults 0 and 2π take the closed-ellipse path. Any other pair is
        ' drawn as an arc.
        If arcStart = 0.0 AndAlso arcEnd = Math.PI + Math.PI Then
            'draw complete ellipse or circle
            If FillStyle <> FillStyleConstants.vbFSTransparent Then
                Using brush As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                    gr.FillEllipse(brush, rect)
                End Using
            End If
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawEllipse(pen, rect)
            End Using

        Else
            ' VB6 works with angles turned CW
            Dim isStartPointNeg As Boolean = (arcStart < 0.0)
            Dim isEndPointNegative As Boolean = (arcEnd < 0.0)
            ' Angles are mapped to 2π - |a| so that GDI+ clockwise degrees match VB6 angles.
            ' The sign only says whether a radius is drawn. arcStart 0 and arcEnd π/2 become
            ' 2π and 3π/2 with sweep π/2, so DrawArc starts at 270° and sweeps 90°, from the
            ' top of the circle to its right side.
            arcStart = Math.PI + Math.PI - Math.Abs(arcStart)
            arcEnd = Math.PI + Math.PI - Math.Abs(arcEnd)
            Dim sweep As Double = arcStart - arcEnd
            ' A negative difference means the arc crosses angle zero, so it is wrapped into
            ' 0..2π.
            If sweep < 0.0 Then sweep += Math.PI + Math.PI

            'draw partial ellipse or circle 
            If isStartPointNeg AndAlso isEndPointNegative Then
                'this is a pie
                If FillStyle <> FillStyleConstants.vbFSTransparent Then
                    ' The pie is filled only when both ends are negative. A single negative
                    ' end draws one radius without any fill.
                    Using brush As Brush = VB6Utils.CreateBrush(FillColor, FillStyle)
                        gr.FillPie(brush, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweep))
                    End Using
                End If
            End If
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawArc(pen, rect, Functions.ToDegrees(arcEnd), Functions.ToDegrees(sweep))
                'the previous call doesn't draw the lines to the pie center
                If isStartPointNeg Then
                    ' DrawArc leaves out the radii, so each negative end gets a line from the
                    ' center to its arc point.
                    gr.DrawLine(pen, centerPt, _
                        EvalLineEndPoint(x, y, radius, aspect, arcStart))
                End If
                If isEndPointNegative Then
                    gr.DrawLine(pen, centerPt, _
                        EvalLineEndPoint(x, y, radius, aspect, arcEnd))
                End If
            End Using
        End If

        ReleaseGraphics(gr)

        ' CurrentX and CurrentY move to the center, after any Step offset.
        CurrentX = x
        CurrentY = y
    End Sub

    'A Function to evaluate the coordinates of an arc endpoint
    Private Function EvalLineEndPoint(ByVal x As Single, ByVal y As Single, _
        ByVal length As Single, ByVal aspect As Single, ByVal radians As Double) As Point
        ' radians is the already converted angle 2π - |a|, so its sine is negated. With y
        ' growing downward in pixels, the point lies above the center for 0 < a < π.
        Dim dx As Single = CSng(length * Math.Cos(radians))
        Dim dy As Single = CSng(length * Math.Sin(radians))
        ' A negative extent flips the offset in user units, so the pixel position still lands
        ' on the drawn arc.
        If Me.ScaleWidth < 0 Then dx = -dx
        If Me.ScaleHeight < 0 Then dy = -dy
        ' Aspect shrinks dy or dx the same way as the bounding box in Circle.
        If aspect < 1 Then
            dy *= aspect
        ElseIf aspect > 1 Then
            dx /= aspect
        End If
        Return ScaleCoordsToPixels(x + dx, y + dy)
    End Function

    <VB6Annotation(GraphicMethod:=True)>
    Public Overloads Sub Line( _
        ByVal options As GraphicsOptions, _
        ByVal x2 As Single, _
        ByVal y2 As Single, _
        Optional ByVal color As Integer = Integer.MinValue)
        ' adjust options first (if necessary)
        If (options And GraphicsOptions.Step) <> 0 Then
            ' When using the <Step> keyword for the end coordinate, the starting
            ' point is the one set by CurrentX and CurrentY, and the end point
            ' is relative to it.
            options = options And (Not GraphicsOptions.Step) Or GraphicsOptions.Step2
        End If

        ' Starts at CurrentX, CurrentY. With Step, the end point is taken relative to that
        ' start through Step2.
        Line(options, CurrentX, CurrentY, x2, y2, If(color = Integer.MinValue, Nothing, CObj(color)))
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Overloads Sub Line( _
        ByVal options As GraphicsOptions, _
        ByVal x1 As Single, _
        ByVal y1 As Single, _
        ByVal x2 As Single, _
        ByVal y2 As Single, _
        Optional ByVal color As Object = Nothing)

        'set default foreground color for drawing as the current ForeColor
        If color Is Nothing Then color = ForeColor

        'handle <Step> and <Step2> keywords; they can be combined
        If (options And GraphicsOptions.Step) <> 0 Then
            ' Step offsets the start from CurrentX and CurrentY. Step2 offsets the end from
            ' the resulting start: with CurrentX and CurrentY at 10, Step (5, 5) - Step (20,
            ' 0) draws from (15, 15) to (35, 15).
            x1 += CurrentX
            y1 += CurrentY
        End If
        If (options And GraphicsOptions.Step2) <> 0 Then
            x2 += x1
            y2 += y1
        End If

        'convert to pixels and get start and end points
        Dim p1 As Point = ScaleCoordsToPixels(x1, y1)
        Dim p2 As Point = ScaleCoordsToPixels(x2, y2)
        Dim rect As New Rectangle(Math.Min(p1.X, p2.X), _
                    Math.Min(p1.Y, p2.Y), Math.Abs(p2.X - p1.X), Math.Abs(p2.Y - p1.Y))

        Dim gr As Graphics = AllocateGraphics(Nothing)

        ' Box wins when both Box and BoxFilled are set. The outline uses DrawWidth and
        ' DrawStyle. The filled box is solid in the line color, whatever FillStyle and
        ' FillColor are.
        If (options And GraphicsOptions.Box) <> 0 Then
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Flat)
                gr.DrawRectangle(pen, rect)
            End Using
        ElseIf (options And GraphicsOptions.BoxFilled) <> 0 Then
            ' a filled box
            Using brush As Brush = VB6Utils.CreateBrush(color, FillStyleConstants.vbFSSolid)
                gr.FillRectangle(brush, rect)
            End Using
        Else
            ' Plain lines get round caps, while boxes and ellipses get flat ones.
            Using pen As Pen = VB6Utils.CreatePen(color, DrawWidth, DrawStyle, m_DrawMode, FillColor, FillStyle, LineCap.Round)
                gr.DrawLine(pen, p1, p2)
            End Using
        End If
        ReleaseGraphics(gr)

        ' CurrentX and CurrentY end at the absolute end point.
        CurrentX = x2
        CurrentY = y2
    End Sub

    <VB6Annotation(GraphicMethod:=True)>
    Public Sub PSet(ByVal options As GraphicsOptions, ByVal x As Single, ByVal y As Single, Optional ByVal color As Integer = Integer.MinValue)
        ' the <Step> option is handled by the Line method;
        ' emulate DrawWidth too
        Dim drawW As Single = FromPixelsX(DrawWidth, True)
        ' Drawn as a horizontal line DrawWidth pixels long. DrawWidth 3 with RatioX 15 gives
        ' 45 units, Step2 makes the line end at x + 45, and CurrentX is left there.
        Line(options Or GraphicsOptions.Step2, x, y, drawW, 0.0!, color)
    End Sub
    Public Function Point(ByVal x As Single, ByVal y As Single) As Integer
        'get the corresponding pixel
        Dim p As Point = ScaleCoordsToPixels(x, y)

        'get the color of that pixel
        Dim gr As Graphics = AllocateGraphics(Nothing)
        ' The outstanding hDC is released first so gr.GetHdc does not collide with it, then
        ' re-acquired. m_hDC may hold a different value afterwards.
        If m_hDC <> 0 Then m_hDCGraphics.ReleaseHdc()
        Dim c As Integer = APIWrappers.GetPixelColor(gr.GetHdc(), p.X, p.Y, Me)
        gr.ReleaseHdc()
        ' re-acquire the HDC if necessary
        If m_hDC <> 0 Then m_hDC = m_hDCGraphics.GetHdc.ToInt32
        ReleaseGraphics(gr)

        Return c
    End Function

    ''' <summary>Writes to the control and moves to the next line.</summary>
    Public Sub PrintLine(ByVal ParamArray arguments() As Object)
        ' The array is passed through as the ParamArray itself, not wrapped, so Print sees the
        ' same arguments. The CRLF then moves to the next line.
        Me.Print(arguments)
        Me.Print(ControlChars.CrLf)
    End Sub

    ''' <summary>Writes to the control.</summary>
    <VB6Annotation(GraphicMethod:=True)>
    Public Sub Print(ByVal ParamArray arguments() As Object)
        'get the graphics object
        Dim gr As Graphics = AllocateGraphics(Nothing)

        'use a generic string format that supports new lines
        Dim sf As New StringFormat(StringFormatFlags.FitBlackBox)
        ' Near alignment keeps the text top-aligned at CurrentY.
        sf.LineAlignment = StringAlignment.Near

        Dim sb As New Text.StringBuilder
        ' One brush in the current ForeColor serves every segment of this call.
        Using br As New SolidBrush(ForeColor)
            For Each arg As Object In arguments
                'expand TAB keywords
                If TypeOf arg Is TabInfo Then
                    'flush the pending string first 
                    PrintString(sb, gr, br, sf)

                    Dim ti As TabInfo = CType(arg, TabInfo)
                    ' A negative column means the next print zone. Zones are 1.5 times the
                    ' width of 15 spaces, and CurrentX is rounded up to the next multiple:
                    ' with zone width w, CurrentX 1.2w becomes 2w. An exact multiple still
                    ' moves a full zone.
                    If ti.Column < 0 Then
                        Dim tabstring As String = New String(" "c, 15)
                        Dim stringWidth As Single = TextWidth(tabstring) * 1.5!
                        CurrentX += (stringWidth - (CurrentX Mod stringWidth))
                    Else
                        ' Column n lies at 1.5 times the width of n - 1 spaces. If that is
                        ' left of CurrentX, CurrentY moves down one line first. CurrentX is
                        ' then set to the computed width itself.
                        Dim newPos As String = New String(" "c, Math.Max(ti.Column - 1, 0))
                        Dim stringWidth As Single = TextWidth(newPos) * 1.5!
                        If stringWidth < CurrentX Then
                            CurrentY += TextHeight("Gg")
                        End If
                        CurrentX = stringWidth
                    End If
                Else
                    'convert to string
                    Dim s As String = VB6Utils.GetDisplayString(arg)
                    'add this string to the stringbuilder
                    sb.Append(s)
                End If
            Next
            'flush the pending string
            PrintString(sb, gr, br, sf)

        End Using

        ReleaseGraphics(gr)

    End Sub
    Private Sub PrintString(ByVal sb As Text.StringBuilder, ByVal gr As Graphics, ByVal brush As Brush, ByVal strFormat As StringFormat)
        ' An empty builder draws nothing, so back-to-back flushes do no harm.
        If sb.Length = 0 Then Exit Sub
        'split into lines
        Dim lines As MatchCollection = Regex.Matches(sb.ToString, "\r\n|\r|\n|\t|[^\r\n\t]+", RegexOptions.Compiled)
        'now print it
        sb.Length = 0

        ' Tokens are CRLF, CR, LF, tab, or a run of other characters. CRLF comes first in the
        ' pattern, so it counts as one line break. The builder was turned into a string before
        ' it was cleared, so the lazily evaluated matches are unaffected.
        For ii As Integer = 0 To lines.Count - 1
            Dim lineText As String = lines(ii).Value
            Select Case lineText
                Case ControlChars.Cr, ControlChars.Lf, ControlChars.CrLf
                    ' A line break returns to ScaleLeft, not zero, and moves down by the
                    ' height of "Gg", which covers ascenders and descenders.
                    CurrentX = ScaleLeft
                    CurrentY += TextHeight("Gg")
                Case ControlChars.Tab
                    ' Tab stops here are 1.5 times 8 spaces wide, narrower than the 15-space
                    ' zones of a negative TabInfo.
                    Dim tabstring As String = New String(" "c, 8)
                    Dim stringWidth As Single = TextWidth(tabstring) * 1.5!
                    CurrentX += (stringWidth - (CurrentX Mod stringWidth))
                Case Else
                    Dim py As Point = ScaleCoordsToPixels(CurrentX, CurrentY)
                    'print a line without the ending CR-LF
                    gr.DrawString(lineText, Me.Font, brush, py.X, py.Y, strFormat)
                    'update current X. Current Y will be updated when a line feed is encountered
                    ' check if next line ends with a CrLf
                    If ii = lines.Count - 1 OrElse lines(ii + 1).Value.IndexOfAny(crlfArr) < 0 Then
                        ' X advances only when the next token is not a line break, since a
                        ' line break resets it anyway.
                        CurrentX += TextWidth(lineText)
                    End If
            End Select
        Next
    End Sub

    'Paints a picture from a graphic file onto the control
    Public Sub PaintPicture(ByVal picture As Image, ByVal x1 As Single, ByVal y1 As Single, _
        Optional ByVal width1 As Single = Single.MinValue, Optional ByVal height1 As Single = Single.MinValue,
        Optional ByVal x2 As Single = 0, Optional ByVal y2 As Single = 0,
        Optional ByVal width2 As Single = -1, Optional ByVal height2 As Single = -1,
        Optional ByVal opcode As DrawModeConstants = DrawModeConstants.vbNop)

        Dim gr As Graphics = AllocateGraphics(Nothing)

        ' The menu offset applies only when this object is a VB6Form. Otherwise both the
        ' destination and the source points skip it.
        Dim ignoreMenu As Boolean = Not (TypeOf CObj(Me) Is VB6Form)
        'convert x and y coordinates
        Dim pt1 As Point = ScaleCoordsToPixels(x1, y1, False, ignoreMenu)
        ' Source coordinates are converted with this control's scale, ScaleLeft and ScaleTop
        ' included.
        Dim pt2 As Point = ScaleCoordsToPixels(x2, y2, False, ignoreMenu)

        'convert w and h
        Dim sz1 As Point, sz2 As Point
        ' A negative width2 or height2 takes the rest of the picture from the source point: a
        ' picture 200 pixels wide with x2 at 50 pixels gives 150. An omitted width1 or height1
        ' copies the source size, so no stretching happens.
        If width2 < 0 Then sz2.X = picture.Width - pt2.X Else sz2.X = ToPixelsX(width2, True)
        If height2 < 0 Then sz2.Y = picture.Height - pt2.Y Else sz2.Y = ToPixelsY(height2, True)
        If width1 = Single.MinValue Then sz1.X = sz2.X Else sz1.X = ToPixelsX(width1, True)
        If height1 = Single.MinValue Then sz1.Y = sz2.Y Else sz1.Y = ToPixelsY(height1, True)

        gr.DrawImage(picture, New RectangleF(pt1.X, pt1.Y, sz1.X, sz1.Y), New RectangleF(pt2.X, pt2.Y, sz2.X, sz2.Y), GraphicsUnit.Pixel)

        ReleaseGraphics(gr)
    End Sub

    ' Returns the width of a string in the current font.
    Public Function TextWidth(ByVal text As String) As Single
        ' measure each line and return the largest value
        Dim maxWidth As Single = 0
        ' Splits on CR or CRLF only. A bare LF stays inside a line and is measured as part of
        ' it.
        Dim lines() As String = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
        Dim strFormat As StringFormat = StringFormat.GenericTypographic
        ' Trailing spaces are counted, which the tab positions built from space strings rely
        ' on.
        strFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim oldHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
        ' The hint is switched to AntiAlias only for measuring and then restored, so later
        ' drawing on the same Graphics keeps its previous hint.
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For Each lineText As String In lines
            ' A 9999 pixel layout width keeps lines from wrapping.
            maxWidth = Math.Max(maxWidth, gr.MeasureString(lineText, Me.Font, 9999, strFormat).Width)
        Next
        gr.TextRenderingHint = oldHint
        ReleaseGraphics(gr)

        ' Rounded to whole pixels, then converted as a size. Abs keeps the result positive
        ' under a negative ScaleWidth. 120 pixels with RatioX 15 give 1800.
        Return Math.Abs(FromPixelsX(CInt(maxWidth), True))
    End Function

    ' Returns the height of a string in the current font.
    Public Function TextHeight(ByVal text As String) As Single
        Dim maxHeight As Single = 0
        Dim lines() As String = System.Text.RegularExpressions.Regex.Split(text, "\r\n?")
        Dim strFormat As StringFormat = StringFormat.GenericTypographic
        strFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces

        Dim gr As Graphics = AllocateGraphics(Nothing)
        Dim oldHint As System.Drawing.Text.TextRenderingHint = gr.TextRenderingHint
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        For Each lineText As String In lines
            ' Despite the name, heights are added line by line, each rounded first: two lines
            ' of 15.4 pixels give 30.
            maxHeight += CInt(gr.MeasureString(lineText, Me.Font, 9999, strFormat).Height)
        Next
        gr.TextRenderingHint = oldHint
        ReleaseGraphics(gr)

        Return Math.Abs(FromPixelsY(CInt(maxHeight), True))
    End Function

    ''' <summary>This property returns or sets the foreground color used to display text and graphics.</summary>
    Public Overrides Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal Value As Color)
            m_ForeColor = Value
        End Set
    End Property

    'in .NET FontName is a property of the font, not directly of the control
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontName As String
        Get
            Return MyBase.Font.Name
        End Get
        Set(ByVal value As String)
            ' A new Font is built only on a real change, keeping the current size and style.
            If value <> Me.FontName Then
                MyBase.Font = New Font(value, MyBase.Font.Size, MyBase.Font.Style)
            End If
        End Set
    End Property

    'Set the font size
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontSize As Single
        Get
            Return MyBase.Font.Size
        End Get
        Set(ByVal value As Single)
            If value <> Me.FontSize Then
                MyBase.Font = New Font(MyBase.Font.Name, value, MyBase.Font.Style)
            End If
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontBold As Boolean
        Get
            Return MyBase.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Bold, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontItalic As Boolean
        Get
            Return MyBase.Font.Italic
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Italic, value)
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FontStrikethru As Boolean
        Get
            Return MyBase.Font.Strikeout
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Strikeout, value)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontUnderline As Boolean
        Get
            Return MyBase.Font.Underline
        End Get
        Set(ByVal value As Boolean)
            VB6Utils.SetVB6FontStyle(Me, FontStyle.Underline, value)
        End Set
    End Property

    ' This property is unsupported because it's always True and an exception is thrown any time it's assigned to False.
    <VB6Annotation(WarningID:=VB6WarningID.FontTransparent), System.Obsolete("FontTransparent property isn't supported. Assigning False to this property throws an exception."),
        DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property FontTransparent As Boolean
        Get
            Return True
        End Get
        Set(ByVal value As Boolean)
            If Not value Then VB6Errors.UnsupportedMember(Me, "FontTransparent property isn't supported. Assigning False to this property throws an exception.")
        End Set
    End Property

    ' This property is unsupported because it's always Nothing and an exception is thrown any time it's assigned to a non-Nothing value.
    <VB6Annotation(WarningID:=VB6WarningID.Palette), System.Obsolete("The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception."),
      DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public Property Palette As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The Palette property isn't supported. Assigning a non-Nothing value to this property throws an exception.")
        End Set
    End Property

    ' This property is unsupported because it always returns Halftone and an exception is thrown any time it's assigned a different value.
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    <VB6Annotation(WarningID:=VB6WarningID.PaletteMode), System.Obsolete("The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Property PaletteMode As PaletteModeConstants
        Get
            Return PaletteModeConstants.vbPaletteModeHalftone
        End Get
        Set(ByVal value As PaletteModeConstants)
            If value <> PaletteModeConstants.vbPaletteModeHalftone Then VB6Errors.UnsupportedMember(Me, "The PaletteMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>Returns or sets the type of mouse pointer displayed when over part of an object.</summary>
    <DefaultValue(GetType(MousePointerConstants), "0"), Browsable(False)>
    Public Property MousePointer() As MousePointerConstants
        Get
            Return m_MousePointer
        End Get
        Set(ByVal value As MousePointerConstants)
            ' The cursor is updated before the field, pairing the new pointer with the current
            ' icon. MouseIcon pairs them the other way round.
            VB6Utils.SetMouseCursor(value, m_MouseIcon, Me.Cursor)
            m_MousePointer = value
        End Set
    End Property

    ''' <summary>Sets a custom mouse icon.</summary>
    <Browsable(False), DefaultValue(GetType(Bitmap), Nothing)>
    Public Overloads Property MouseIcon As Bitmap
        Get
            Return m_MouseIcon
        End Get
        Set(ByVal value As Bitmap)
            VB6Utils.SetMouseCursor(m_MousePointer, value, Me.Cursor)
            m_MouseIcon = value
        End Set
    End Property

#End Region

#End Region

#Region "Control object events"

    ' Occurs when the user clicks the control.
    Public Shadows Event Click As VB6EventHandler

    Protected Overloads Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The base MouseClick handlers run before the VB6 Click event, and the other mouse
        ' overrides follow the same order.
        VB6EventDispatcher.Raise(Me, "Click")
    End Sub

    Shadows Event DblClick As VB6EventHandler

    Protected Overloads Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        VB6EventDispatcher.Raise(Me, "DblClick")
    End Sub

    Shadows Event MouseDown As VB6MouseEventHandler

    Protected Overloads Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Shadows Event MouseUp As VB6MouseEventHandler

    Protected Overloads Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

    Shadows Event MouseMove As VB6MouseEventHandler

    Protected Overloads Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    ''' <summary>Returns or sets the text displayed when the mouse pointer rests on a control.</summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ToolTipText As String
        Get
            Return VB6Utils.GetTooltip(Me)
        End Get
        Set(ByVal value As String)
            VB6Utils.SetTooltip(Me, value)
        End Set
    End Property

    Shadows Event KeyDown As VB6KeyEventHandler

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyDown", CInt(e.KeyCode))
    End Sub

    Shadows Event KeyUp As VB6KeyEventHandler

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        MyBase.OnKeyUp(e)
        VB6Utils.DispatchKeyEvent(Me, "KeyUp", CInt(e.KeyCode))
    End Sub

    Shadows Event KeyPress As VB6KeyPressEventHandler

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
        VB6Utils.DispatchKeyPressEvent(Me, e)
    End Sub

    ' The RightToLeft property as a Boolean value
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Shadows Property RightToLeft As Boolean
        Get
            Return MyBase.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        End Get
        Set(ByVal value As Boolean)
            MyBase.RightToLeft = Functions.IIF(value, System.Windows.Forms.RightToLeft.Yes, System.Windows.Forms.RightToLeft.No)
        End Set
    End Property

    'Moves the focus to the control.
    Shadows Sub SetFocus()
        Me.Focus()
    End Sub

    ''' <summary>Occurs when the control receives the focus and no child control can receive it.</summary>
    Shadows Event GotFocus As VB6EventHandler

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        ' GotFocus fires only when no child can take the focus, because otherwise the focus
        ' goes on to a child.
        If Not VB6Utils.HasFocusableChildControls(Me) Then VB6EventDispatcher.Raise(Me, "GotFocus")
    End Sub

    ''' <summary>Occurs when the control loses the focus and no child control can receive it.</summary>
    Shadows Event LostFocus As VB6EventHandler

    Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
        MyBase.OnLostFocus(e)
        ' LostFocus follows the same rule as GotFocus.
        If Not VB6Utils.HasFocusableChildControls(Me) Then VB6EventDispatcher.Raise(Me, "LostFocus")
    End Sub

    ''' <summary>This event occurs when the control is validating.</summary>
    Shadows Event Validate As VB6CancelEventHandler

    Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
        MyBase.OnValidating(e)
        VB6Utils.DispatchValidate(Me, e)
    End Sub

    Shadows Event Paint As VB6EventHandler

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' IgnorePaintEvent is one-shot. The paint that follows RenderPicture skips the VB6
        ' Paint event and the image copy, but lightweight controls are still drawn.
        If IgnorePaintEvent Then
            IgnorePaintEvent = False
        Else
            'redraw the auto redraw image
            If AutoRedrawGraphics IsNot Nothing Then
                RenderAutoRedrawGraphics(e.Graphics)
            ElseIf Picture IsNot Nothing AndAlso Me.BackgroundImageLayout = ImageLayout.None Then
                ' Stretched pictures (metafiles) are left to the base background painting.
                ' Unscaled ones are drawn here, below the menu.
                e.Graphics.DrawImage(Picture, 0, VB6Utils.GetMainMenuHeight(Me))
            End If

            'handle vb6 paint event ONLY if autoredraw is disabled
            If Not AutoRedraw Then
                ' The VB6 Paint event is raised only without AutoRedraw. IgnoreInvalidate
                ' stays True for the whole handler, so graphics methods called from it do not
                ' invalidate and retrigger Paint. Finally clears it even if the handler
                ' throws.
                Try
                    'prevent automatic invalidate
                    IgnoreInvalidate = True
                    VB6Utils.DispatchEvent(Me, "Paint")

                Finally
                    IgnoreInvalidate = False
                End Try
            End If
        End If

        'redraw the lightweight controls (if any). Lightweight controls
        ' are rendered on top of the AutoRedraw surface
        VB6Utils.RefreshLightweightControls(Me, e.Graphics)
    End Sub

    'refresh or invalidate only if Invalidates are expected
    Private Sub RefreshMe()
        ' Both this and InvalidateMe do nothing while a VB6 Paint handler runs.
        If Not IgnoreInvalidate Then MyBase.Refresh()
    End Sub
    Private Sub InvalidateMe()
        If Not IgnoreInvalidate Then MyBase.Invalidate()
    End Sub

    Shadows Event [Resize] As VB6EventHandler

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        'resize the auto redraw graphics too
        If AutoRedrawGraphics IsNot Nothing Then
            ' The AutoRedraw buffer only grows. Each side becomes the larger of the old and
            ' new size, so content hidden by shrinking comes back when the control is
            ' enlarged. An old 300 x 200 buffer resized to 250 x 400 becomes 300 x 400.
            Dim newRect As New Rectangle(0, 0, Math.Max(MyBase.Width, AutoRedrawRect.Width), Math.Max(MyBase.Height, AutoRedrawRect.Height))
            If newRect.Width <> AutoRedrawRect.Width OrElse newRect.Height <> AutoRedrawRect.Height Then
                ' The new buffer is cleared to the real background color, which is the
                ' parent's when BackStyle is transparent. The old content is then copied in
                ' and the old buffer disposed.
                Dim bg As BufferedGraphics = AutoRedrawContext.Allocate(Me.CreateGraphics(), newRect)
                bg.Graphics.Clear(MyBase.BackColor)
                'copy the saved graphics to the new buffered graphics
                APIWrappers.CopyGraphics(AutoRedrawGraphics.Graphics, bg.Graphics, newRect)
                'release the old graphics and swap the bg buffered graphics
                If AutoRedrawGraphics.Graphics IsNot Nothing Then AutoRedrawGraphics.Graphics.Dispose()
                AutoRedrawGraphics.Dispose()
                AutoRedrawGraphics = bg
                AutoRedrawRect = newRect
            End If
        End If

        ' The buffer is swapped before the base handler and the VB6 Resize event, so Resize
        ' handlers draw on the resized surface.
        MyBase.OnResize(e)

        VB6EventDispatcher.Raise(Me, "Resize")
    End Sub

    ''' <summary>Validates all the controls located on this control and throws an exception if one of them
    ''' cannot validate.</summary>
    Public Overloads Sub ValidateControls()
        ' A child that fails validation is reported as an invalid value.
        If Not MyBase.Validate() Then VB6Errors.InvalidPropertyValue(Nothing)
    End Sub

#End Region

#Region "Non-Control object properties"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.Object), System.Obsolete("The Object property isn't supported. This replament property returns a reference to the control itself.")>
    Public ReadOnly Property [Object] As Object
        Get
            Return Me
        End Get
    End Property

    ' Returns the value stored in the Handle property as an Integer (VB6 compatibility).
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hWnd As Integer
        Get
            ' ToInt32 throws OverflowException if the handle does not fit in 32 bits.
            Return MyBase.Handle.ToInt32
        End Get
    End Property

#End Region

#Region "Help emulation"

    Private m_HelpContextID As Integer
    <System.ComponentModel.DefaultValue(0), Localizable(True), Category("Help")>
    Public Overloads Property HelpContextID As Integer
        Get
            Return m_HelpContextID
        End Get
        Set(value As Integer)
            m_HelpContextID = value
        End Set
    End Property

    Private m_WhatsThisHelpID As Integer
    <Localizable(True), Category("Help"), System.ComponentModel.DefaultValue(0)>
    Public Overloads Property WhatsThisHelpID As Integer
        Get
            Return m_WhatsThisHelpID
        End Get
        Set(ByVal value As Integer)
            m_WhatsThisHelpID = value
        End Set
    End Property

    Public Sub ShowWhatsThis()
        VB6Utils.ShowWhatsThisHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID)
    End Sub

    Protected Overrides Sub OnHelpRequested(ByVal e As HelpEventArgs)
        ' The base handler runs only when VB6Utils.ShowHelp returns False.
        If Not VB6Utils.ShowHelp(Me, VB6Methods.App6.HelpFile, Me.Handle, Me.HelpContextID, Me.WhatsThisHelpID) Then
            MyBase.OnHelpRequested(e)
        End If
    End Sub

#End Region

#Region "Unsupported properties"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.ClipControls), System.Obsolete("The ClipControls property isn't supported. Writing a True value to this property throws an exception.")>
    Public Overloads Property ClipControls As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' If True, throw an exception.
            If value Then VB6Errors.UnsupportedMember(Me, "The ClipControls property isn't supported. Writing a True value to this property throws an exception.")
        End Set
    End Property

    ''' <summary>
    ''' Never changes, because the DrawMode setter stores nothing. Pens always get vbBlackness.
    ''' </summary>
    Private m_DrawMode As DrawModeConstants = DrawModeConstants.vbBlackness

    ' DrawMode property is not supported, only accept vbBlackness (=1) value 
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.DrawMode), System.Obsolete("DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception.")>
    Public Overloads Property DrawMode As DrawModeConstants
        Get
            Return DrawModeConstants.vbBlackness
        End Get
        Set(ByVal value As DrawModeConstants)
            If value <> DrawModeConstants.vbBlackness Then VB6Errors.UnsupportedMember(Me, "DrawMode property isn't supported and always returns 1-Blackness. Assigning any value other than 1 throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.HasDC), System.Obsolete("The HasDC property isn't supported and always returns False.")>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)>
    Public ReadOnly Property HasDC As Boolean
        Get
            Return False
        End Get
    End Property

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.hDC)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public ReadOnly Property hDC As Integer
        Get
            ' The hDC is taken lazily, and the same value is returned until ReleaseHdc.
            ' RenderAutoRedrawGraphics and Point release and re-acquire it, so it can change
            ' between reads. ToInt32 throws OverflowException if the handle does not fit in 32
            ' bits.
            If m_hDC = 0 Then
                m_hDCGraphics = AllocateGraphics(Nothing)
                m_hDC = m_hDCGraphics.GetHdc.ToInt32
            End If
            Return m_hDC
        End Get
    End Property
    Private m_hDCGraphics As Graphics
    Private m_hDC As Integer = 0

    ''' <summary>
    ''' Does nothing when no hDC is held. Dispose calls it before the AutoRedraw buffers are
    ''' freed.
    ''' </summary>
    Public Sub ReleaseHdc()
        If m_hDC <> 0 Then
            ' The handle passed back must come from the latest GetHdc, which is why m_hDC is
            ' updated on every re-acquire.
            m_hDCGraphics.ReleaseHdc(New IntPtr(m_hDC))
            ReleaseGraphics(m_hDCGraphics)
            m_hDC = 0
        End If
    End Sub
#End Region

#Region "Drag & drop events"

    Public Shadows Event OLEStartDrag As VB6OLEStartDragEventHandler

    Public Shadows Event OLECompleteDrag As VB6OLECompleteDragEventHandler

    Public Shadows Event OLEDragOver As VB6OLEDragOverEventHandler

    Public Shadows Event OLEGiveFeedback As VB6OLEGiveFeedbackEventHandler

    Public Shadows Event OLEDragDrop As VB6OLEDragDropEventHandler

    Public Shadows Event OLESetData As VB6OLESetDataEventHandler

    Dim m_OLEDropMode As OLEDropConstants = OLEDropConstants.vbOLEDropNone
    <DefaultValue(GetType(OLEDropConstants), "0"), Category("Behavior"), Localizable(True)>
    Public Property OLEDropMode() As OLEDropConstants
        Get
            Return m_OLEDropMode
        End Get
        Set(value As OLEDropConstants)
            m_OLEDropMode = value
            ' Any mode other than None enables AllowDrop.
            AllowDrop = (value <> OLEDropConstants.vbOLEDropNone)
        End Set
    End Property

    'This is an emulation of a VB6 method
    Public Overloads Sub OLEDrag()
        'use default arguments: copy | move 
        VB6Utils.StartOLEDragDrop(Me)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragEnter(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbEnter)
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        VB6Utils.DispatchOLEDragOverEvent(Me, e, DragOverConstants.vbOver)
    End Sub
    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        ' DragLeave carries no data, so a placeholder with no data object and position 0, 0 is
        ' sent as the vbLeave notification.
        Dim dde As New DragEventArgs(Nothing, 0, 0, 0, DragDropEffects.All, DragDropEffects.All)
        VB6Utils.DispatchOLEDragOverEvent(Me, dde, DragOverConstants.vbLeave)
    End Sub
    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)
        VB6Utils.DispatchOLEDragDropEvent(Me, e)
    End Sub
#End Region

#Region "Unsupported properties and methods"
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.DragIcon), System.Obsolete("The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")>
    Public Property DragIcon As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then VB6Errors.UnsupportedMember(Me, "The DragIcon property isn't supported. Assigning a non-nothing value to this property throws an exception.")
        End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <VB6Annotation(WarningID:=VB6WarningID.DragMode), System.Obsolete("The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")>
    Public Property DragMode As DragModeConstants
        Get
            Return DragModeConstants.vbManual
        End Get
        Set(ByVal value As DragModeConstants)
            If value <> DragModeConstants.vbManual Then VB6Errors.UnsupportedMember(Me, "The DragMode property isn't supported. Assigning a non-zero value to this property throws an exception.")
        End Set
    End Property

    <VB6Annotation(WarningID:=VB6WarningID.Drag), System.Obsolete("The Drag method isn't supported. Invoking this method throws an exception.")>
    Public Shadows Sub Drag(Optional ByVal action As Object = Nothing)
        VB6Errors.UnsupportedMember(Me, "The Drag method isn't supported. Invoking this method throws an exception.")
    End Sub

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragDrop), System.Obsolete("DragDrop event isn't supported.")>
    Public Shadows Event DragDrop As VB6DragDropEventHandler

    <Browsable(False), VB6Annotation(WarningID:=VB6WarningID.DragOver), System.Obsolete("DragOver event isn't supported.")>
    Public Shadows Event DragOver As VB6DragOverEventHandler

#End Region

End Class
