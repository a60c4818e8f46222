' Hosts MDI child windows as a VB6-style MDI parent, with one shared instance reachable through
' Instance. The constructor turns on MDI container mode and auto-scrolling and records itself as
' that instance, and Dispose clears it. Background settings and mouse events go through the
' MdiClient child. EnsureMdiClient finds that child by scanning Controls and caches it in a
' WithEvents field, so the Click, DblClick and mouse handlers start working once it is found.
Imports System.ComponentModel
Imports System.Windows.Forms

<DefaultEvent("Load"), VB6Object("VB.MDIForm", DefaultMember:="Controls", _
    TranslateProperties:="Controls=Controls6", IgnoreMembers:="LinkTopic|LockControls|NegotiateMenus|NegotiateToolbars")> _
Public Class VB6MdiForm
    Inherits VB6Form

    Private Shared m_Instance As VB6MdiForm  ' legacy Form global variable

    Public Sub New()
        MyBase.New()
        ScrollBars = True
        MyBase.IsMdiContainer = True

        m_Instance = Me  ' must be set here because of Mdi.Load event
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Clearing the shared reference lets a later Instance call create a new form instead of
        ' returning this disposed one.
        m_Instance = Nothing
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The lookup runs after the base load, so the MdiClient is present and its handlers get
        ' wired even if BackColor or Picture were never used.
        EnsureMdiClient()
    End Sub

#Region "Custom special methods"

    Public Shared ReadOnly Property Instance() As VB6MdiForm
        Get
            Return GetMdiInstance(True)
        End Get
    End Property

    ''' <summary>
    ''' If an instance already exists, or createIfNothing is False, the stored value is returned as
    ''' is, and it may be Nothing. Otherwise the client assembly is scanned and the first type that
    ''' derives from VB6MdiForm is instantiated. When several such types exist, the order of
    ''' GetTypes decides which one is used.
    ''' </summary>
    Friend Shared Function GetMdiInstance(Optional ByVal createIfNothing As Boolean = False) As VB6MdiForm
        If Not m_Instance Is Nothing OrElse Not createIfNothing Then Return m_Instance
        For Each objectType As Type In VB6SpecialMethods.ClientAssembly.GetTypes
            If objectType.IsSubclassOf(GetType(VB6MdiForm)) Then
                ' This uses the public parameterless constructor. The base constructor already
                ' stores the new object in m_Instance, so the assignment below sets the same
                ' object again.
                Dim instance As Object = objectType.InvokeMember(Nothing, Reflection.BindingFlags.CreateInstance, _
                        Nothing, Nothing, Nothing)
                m_Instance = DirectCast(instance, VB6MdiForm)
                Return m_Instance
            End If
        Next
        ' This is reached only when the client assembly has no subclass of VB6MdiForm.
        Throw New Exception("No MDI parent form is defined in client application")
    End Function

#End Region

#Region "Specialized properties and methods"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property ActiveForm() As Object
        Get
            Return ActiveMdiChild
        End Get
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AutoShowChildren() As Boolean = True

    ''' <summary>
    ''' Maps the four VB arrangement constants onto LayoutMdi, and any other value goes to
    ''' VB6Errors.InvalidPropertyValue.
    ''' </summary>
    Public Sub Arrange(ByVal arrangement As VBRUN.FormArrangeConstants)
        Select Case arrangement
            Case VBRUN.FormArrangeConstants.vbTileHorizontal
                LayoutMdi(MdiLayout.TileHorizontal)
            Case VBRUN.FormArrangeConstants.vbTileVertical
                LayoutMdi(MdiLayout.TileVertical)
            Case VBRUN.FormArrangeConstants.vbCascade
                LayoutMdi(MdiLayout.Cascade)
            Case VBRUN.FormArrangeConstants.vbArrangeIcons
                LayoutMdi(MdiLayout.ArrangeIcons)
            Case Else
                ' an error is raised under VB runtime
                Call VB6Errors.InvalidPropertyValue("Invalid value for Arrange argument")
        End Select
    End Sub

    ''' <summary>
    ''' The color is read from and written to the MdiClient, which is the area shown behind child
    ''' forms, not the form surface itself.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            EnsureMdiClient()
            Return MdiClient.BackColor
        End Get
        Set(ByVal value As Color)
            EnsureMdiClient()
            MdiClient.BackColor = value
        End Set
    End Property

    <Category("Appearance"), Localizable(True), DefaultValue(GetType(Image), Nothing), _
        VB6BinaryProperty(VB6BinaryFormat.ByteArray0, -1, -1)> _
    Public Property Picture() As Image
        Get
            EnsureMdiClient()
            Return MdiClient.BackgroundImage
        End Get
        Set(ByVal value As Image)
            EnsureMdiClient()
            MdiClient.BackgroundImage = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base ScrollBars with a Boolean that maps onto AutoScroll, and the constructor
    ''' sets it True to match the attribute default.
    ''' </summary>
    <DefaultValue(True), Category("Behavior")> _
    Public Shadows Property ScrollBars() As Boolean
        Get
            Return MyBase.AutoScroll
        End Get
        Set(ByVal value As Boolean)
            MyBase.AutoScroll = value
        End Set
    End Property

#End Region

#Region "Important form properties"

    ''' <summary>
    ''' Because the field is WithEvents, assigning it in EnsureMdiClient attaches the handlers
    ''' below, and until then they receive nothing.
    ''' </summary>
    Private WithEvents MdiClient As System.Windows.Forms.MdiClient

    ' this code ensures the MdiClient property is assigned, no matter if we are using
    ' the designer or instantaing the object from code
    Protected Sub EnsureMdiClient()
        If MdiClient Is Nothing Then
            ' we must use loops; a simple call to Me.Controls("_mdiclient") or Me.Controls(0)
            ' doesn't work because the MdiClient control isn't assigned immediately
            For Each ctl As Control In Me.Controls
                MdiClient = TryCast(ctl, System.Windows.Forms.MdiClient)
                If Not MdiClient Is Nothing Then Return
            Next
        End If
    End Sub

#End Region

#Region "Mouse event wrappers"

    ' raising mouse events from the child MdiClient is VB6's standard behavior
    Private Sub MdiClient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MdiClient.Click
        ' Click and double click are raised again on the form under VB6 names, so DoubleClick
        ' becomes DblClick.
        Call VB6Utils.DispatchEvent(Me, "Click")
    End Sub

    Private Sub MdiClient_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MdiClient.DoubleClick
        Call VB6Utils.DispatchEvent(Me, "DblClick")
    End Sub

    Private Sub MdiClient_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MdiClient.MouseDown
        Call VB6Utils.DispatchMouseEvent(Me, e, "MouseDown")
    End Sub

    Private Sub MdiClient_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MdiClient.MouseMove
        Call VB6Utils.DispatchMouseEvent(Me, e, "MouseMove")
    End Sub

    Private Sub MdiClient_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MdiClient.MouseUp
        Call VB6Utils.DispatchMouseEvent(Me, e, "MouseUp")
    End Sub

#End Region


End Class
