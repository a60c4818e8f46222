Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42117 ' Method doesn't return a value on all code paths

''' <summary>
''' Drawn control without a window of its own: the container paints it, so every visible property
''' change invalidates the container instead of the control.
''' </summary>
Public Class VB6LightweightControl
   Inherits VB6Component
   Implements ISupportInitialize

#Enable Warning BC42117 ' Method doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

   'object itself is doing initialization job
   Dim m_ObjectIsInitializing As Boolean = True

   ''' <summary>
   ''' Nothing to do here because m_ObjectIsInitializing already starts True. The control counts as
   ''' initializing from construction until EndInit.
   ''' </summary>
   Public Sub BeginInit() Implements ISupportInitialize.BeginInit
      'This seems to be an annoying default, but it'is of VB6 form sharing behavior 
      'and because BeginInit followed by EndInit are always called while form initialization.
   End Sub

   Public Sub EndInit() Implements ISupportInitialize.EndInit
      ' Until this runs, Refresh() returns without drawing.
      m_ObjectIsInitializing = False
   End Sub

   Protected Function ObjectIsInitializing() As Boolean
      Return m_ObjectIsInitializing
   End Function

   '
   '   Form-designer-independent drawing
   '<summary>
   'Specifies - Which object will own the drawing of the control. It could be an instance on Form, PictureBox
   'containers, base types and inherited variants (i.e. any in the hierarchie, which will bring the ability to
   'paint the control as of it was lightweight)
   '</summary>
   Dim m_Container As Object

   <Browsable(False)>
   Public Property Container As Object
      Get
         'if a container is not specified (in designmode or runtime), then use the hosting form as default
         If m_Container Is Nothing Then Return MyBase.ParentForm
         Return m_Container
      End Get
      Set
         ' Reference comparison: assigning the same container again neither resets nor repaints.
         If m_Container IsNot Value Then
            m_Container = Value
            ' Done before InvalidateContainer so the repaint already sees LightweightControls
            ' reset on the form.
            If ParentForm IsNot Nothing Then ParentForm.LightweightControls = Nothing
            InvalidateContainer()
         End If
      End Set
   End Property

   <DefaultValue(False)>
   <Category("Appearance")>
   Public Property ImmediateUpdate As Boolean

   ''' <summary>
   ''' Invalidate container 
   ''' </summary>
   Protected Sub InvalidateContainer()
      ' A container that is Nothing or is not a Control is skipped without repainting.
      Dim c As Control = TryCast(Container, Control)
      ' Refresh paints at once. Invalidate only queues a paint, so several changes in a row give
      ' one repaint.
      If c IsNot Nothing _
      Then If ImmediateUpdate Then c.Refresh() Else c.Invalidate()
   End Sub

   Dim m_Visible As Boolean = True

   ''' <summary>
   ''' Same as Windows Form Control
   ''' </summary>
   <DefaultValue(True)> _
   <Category("Appearance")> _
   <Localizable(True)> _
   Property Visible As Boolean
      Get
         Return m_Visible
      End Get
      Set(ByVal value As Boolean)
         If m_Visible <> value Then
            m_Visible = value
            InvalidateContainer()
         End If
      End Set
   End Property

   Dim m_BorderColor As Color = SystemColors.WindowText

   <Localizable(True)> _
   <Category("Appearance")> _
   Public Property BorderColor As Color
      Get
         Return m_BorderColor
      End Get
      Set(ByVal value As Color)
         If Not m_BorderColor.Equals(value) Then
            m_BorderColor = value
            InvalidateContainer()
         End If
      End Set
   End Property

   <EditorBrowsable(EditorBrowsableState.Never)> _
   Public Sub ResetBorderColor()
      BorderColor = SystemColors.WindowText
   End Sub

   <EditorBrowsable(EditorBrowsableState.Never)> _
   Public Function ShouldSerializeBorderColor() As Boolean
      ' Color.Equals also compares the known-color identity, so a color with the same ARGB as
      ' WindowText that is not the system color itself is still serialized.
      Return Not BorderColor.Equals(SystemColors.WindowText)
   End Function

   Dim m_BorderStyle As VBRUN.BorderStyleConstants = VBRUN.BorderStyleConstants.vbBSSolid

   ''' <summary>
   ''' Must stay equal to the field initializer, or the designer writes or drops the default
   ''' wrongly.
   ''' </summary>
   <DefaultValue(GetType(VBRUN.BorderStyleConstants), "1")> _
   <Localizable(True)> _
   <Category("Appearance")> _
   Public Property BorderStyle As VBRUN.BorderStyleConstants
      Get
         Return m_BorderStyle
      End Get
      Set(ByVal value As VBRUN.BorderStyleConstants)
         If m_BorderStyle <> value Then
            m_BorderStyle = value
            InvalidateContainer()
         End If
      End Set
   End Property

   Dim m_BorderWidth As Short = 1

   <DefaultValue(CShort(1)) > _
   <Localizable(True) > _
   <Category("Appearance") > _
   Public Property BorderWidth As Short
      Get
         Return m_BorderWidth
      End Get
      Set(ByVal value As Short)
         ' Widths of 0 and below go to InvalidPropertyValue before anything is stored or
         ' repainted.
         If value < 1S Then VB6Errors.InvalidPropertyValue(Nothing)
         If m_BorderWidth <> value Then
            m_BorderWidth = value
            Me.InvalidateContainer()
         End If
      End Set
   End Property


   <VB6Annotation(WarningID:=VB6WarningID.DrawMode)> _
   <Obsolete("DrawMode property isn't supported and always returns 1-Blackness. " & _
             "Assigning any value other than 1 throws an exception.")> _
   <Browsable(False)> _
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
   Public Property DrawMode As VBRUN.DrawModeConstants
      Get
         Return VBRUN.DrawModeConstants.vbBlackness
      End Get
      Set(ByVal value As VBRUN.DrawModeConstants)
         If value <> VBRUN.DrawModeConstants.vbBlackness _
         Then VB6Errors.UnsupportedMember(Me, "DrawMode property isn't supported and always returns 1-Blackness. " & _
                                              "Assigning any value other than 1 throws an exception.")
      End Set
   End Property


   ''' <summary>
   ''' Draws only when initialization is over, outside design mode, with a parent form, a container
   ''' implementing IVB6ControlContainer and Visible set. Otherwise it returns silently.
   ''' </summary>
   Public Sub Refresh()
      If Not ObjectIsInitializing() Then
         If DesignMode = True Then Exit Sub
         If ParentForm Is Nothing Then Exit Sub
         Dim iVB6ControlContainer As IVB6ControlContainer = TryCast(Container, IVB6ControlContainer)
         If iVB6ControlContainer Is Nothing Then Exit Sub
         If Not Visible Then Exit Sub
         Dim Gr As Graphics = iVB6ControlContainer.AllocateGraphics(Nothing)
         Me.Refresh(Gr)
         iVB6ControlContainer.ReleaseGraphics(Gr)
      End If
   End Sub

   ''' <summary>
   ''' The base draws nothing. Overrides paint with Gr, and the caller releases it through the
   ''' container after this returns.
   ''' </summary>
   Protected Friend Overridable Sub Refresh(Gr As Graphics)
   End Sub

   ''' <summary>
   ''' Position 0 (the default) moves this control to index 0 of Components6, and any other value
   ''' moves it to the end. With [A,B,C], B.ZOrder() gives [B,A,C] and B.ZOrder(1) gives [A,C,B].
   ''' Needs a ParentForm.
   ''' </summary>
   Public Sub ZOrder(Optional position As Integer = 0)
      With MyBase.ParentForm
         ' Removed first so the control never appears twice.
         If .Components6.Contains(Me) Then .Components6.Remove(Me)
         If position <> 0 OrElse .Components6.Count = 0 _
         Then .Components6.Add(Me) Else .Components6.Insert(0, Me)
         InvalidateContainer()
      End With
   End Sub

End Class
