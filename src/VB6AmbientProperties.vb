' Gives a user control read-only views of its host's ambient settings, taken from a WithEvents
' container control that starts as a new blank Form. Colors and font are read straight from that
' container. Other settings are looked up by name through reflection, with a fallback default, so
' a container that lacks the property still answers. Several settings are fixed constants. Changes
' to the container's back color, fore color or font are passed on as an AmbientChanged event that
' carries the property name.
Imports System.Drawing
Imports System.Windows.Forms
Imports DorteTia.VB6Library.Events

''' <summary>
''' Exposes the ambient properties of the container to the Extender object.
''' </summary>
<VB6Object("VBRUN.AmbientProperties")> _
Public Class VB6AmbientProperties

   ''' <summary>
   ''' Raised with the name of the container property that changed: BackColor, ForeColor or Font.
   ''' </summary>
   Public Event AmbientChanged As VB6ByrefStringEventHandler

   Private Control As VB6UserControl

   ''' <summary>
   ''' Source of most ambient values; because it is declared WithEvents, the change handlers below
   ''' follow whatever object is assigned here.
   ''' </summary>
   Friend WithEvents Container As Control

   Private m_UserMode As Boolean = False

   Friend Sub New(ByVal userControl As VB6UserControl)
      Me.Control = userControl
      ' Until code in this assembly assigns another host, ambient values come from a new default
      ' Form rather than from any visible container.
      Me.Container = New Form
   End Sub

   Public ReadOnly Property BackColor() As Color
      Get
         Return Container.BackColor
      End Get
   End Property

   Public ReadOnly Property DisplayAsDefault() As Boolean
      Get
         ' If the container has no AcceptButton property, or its value can't be cast to Control,
         ' the lookup falls back to Nothing.
         Dim button As Control = GetContainerProperty(Of Control)("AcceptButton", Nothing)
         ' True only when the container's accept button is this very user control.
         Return Control.Equals(button)
      End Get
   End Property

   Public ReadOnly Property DisplayName() As String
      Get
         Return Control.Name
      End Get
   End Property

   Public ReadOnly Property Font() As Font
      Get
         Return Container.Font
      End Get
   End Property

   Public ReadOnly Property ForeColor() As Color
      Get
         Return Container.ForeColor
      End Get
   End Property

   Public ReadOnly Property LocaleID() As Integer
      Get
         ' Comes from the current thread's UI culture, not from the container.
         Return System.Globalization.CultureInfo.CurrentUICulture.LCID
      End Get
   End Property

   <Obsolete("The MessageReflect property isn't supported. This replacement property always returns False."), _
   VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_MessageReflect)> _
   Public ReadOnly Property MessageReflect() As Boolean
      Get
         Return False
      End Get
   End Property

   <Obsolete("The Palette property isn't supported. This replamented property always returns Nothing."), _
   VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_Palette)> _
   Public ReadOnly Property Palette() As Image
      Get
         Return Nothing
      End Get
   End Property

   Public ReadOnly Property RightToLeft() As Boolean
      Get
         Return GetContainerProperty(Of Boolean)("RightToLeft", False)
      End Get
   End Property

   Public ReadOnly Property ScaleUnits() As String
      Get
         ' The default Form container has no ScaleMode property, so this falls back to vbTwips and
         ' returns its enum name, the string vbTwips.
         Return GetContainerProperty(Of VBRUN.ScaleModeConstants)("ScaleMode", VBRUN.ScaleModeConstants.vbTwips).ToString
      End Get
   End Property

   <Obsolete("The ShowGrabHandles property isn't supported. This replacement property always returns False."), _
       VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowGrabHandles)> _
    Public ReadOnly Property ShowGrabHandles() As Boolean
      Get
         Return False
      End Get
   End Property

   <Obsolete("The ShowHatching property isn't supported. This replacement property always returns False."), _
      VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_ShowHatching)> _
   Public ReadOnly Property ShowHatching() As Boolean
      Get
         Return False
      End Get
   End Property

   Public ReadOnly Property SupportsMnemonics() As Boolean
      Get
         Return True
      End Get
   End Property

   <Obsolete("The TextAlign property isn't supported. This replacement property always returns 0-General."), _
   VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_TextAlign)> _
   Public ReadOnly Property TextAlign() As Integer
      Get
         Return 0
      End Get
   End Property

   <Obsolete("The UIDead property isn't supported. This replacement property always returns False."), _
   VB6Annotation(WarningID:=VB6WarningID.AmbientProperties_UIDead)> _
   Public ReadOnly Property UIDead() As Boolean
      Get
         Return False
      End Get
   End Property

   ''' <summary>
   ''' Anyone can read it, but only code in this assembly can set it; it starts False.
   ''' </summary>
   Public Property UserMode() As Boolean
      Get
         Return m_UserMode
      End Get
      Friend Set(ByVal value As Boolean)
         m_UserMode = value
      End Set
   End Property

   Private Sub Container_BackColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Container.BackColorChanged
      RaiseEvent AmbientChanged("BackColor")
   End Sub

   Private Sub Container_ForeColorChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Container.ForeColorChanged
      RaiseEvent AmbientChanged("ForeColor")
   End Sub

   Private Sub Container_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Container.FontChanged
      RaiseEvent AmbientChanged("Font")
   End Sub

   ''' <summary>
   ''' Searches the container's runtime type rather than the declared Control type, so a derived
   ''' container can supply properties that Control does not declare.
   ''' </summary>
   Private Function GetContainerProperty(Of T)(ByVal propertyName As String, _
                           ByVal defaultValue As T) As T
      Try
         Dim property_ As Reflection.PropertyInfo = Container.GetType.GetProperty(propertyName)
         If property_ Is Nothing Then
            Return defaultValue
         End If
         Return CType(property_.GetValue(Container, Nothing), T)
      Catch
         Return defaultValue
      End Try
   End Function

End Class
