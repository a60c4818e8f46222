' Makes a Windows Forms timer act as the "VB.Timer" object. Interval and Enabled live in private
' fields and reach the base timer only through SetIntervalEnabled, which keeps the base timer off
' while the interval is zero. Each tick runs the base tick handling and then raises "Timer"
' through VB6EventDispatcher.
Imports DorteTia.VB6Library.Events

<VB6Object("VB.Timer", DefaultMember:="Enabled", IgnoreMembers:="Left|Top")> _
<System.ComponentModel.DefaultEvent("Timer")> _
Public Class VB6Timer
    Inherits System.Windows.Forms.Timer
    Implements IVB6Component
    Implements IVB6HasParentForm

    Private m_Name As String = ""
    Private m_Parent As Object
    ''' <summary>
    ''' Zero keeps the base timer stopped whatever m_Enabled holds.
    ''' </summary>
    Private m_Interval As Integer = 0
    ''' <summary>
    ''' Because this starts True, setting only a nonzero Interval starts the timer.
    ''' </summary>
    Private m_Enabled As Boolean = True

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)
        ' The interval is still 0 here, so the base timer starts disabled even though m_Enabled is
        ' True.
        SetIntervalEnabled()
    End Sub

#Region "Public Properties"

    'IVB6Component Implementation
    '------------------------------------------------------------
    Public Property Name() As String Implements IVB6Component.Name
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    <System.ComponentModel.Browsable(False)> _
     Public ReadOnly Property Index() As Short Implements IVB6Component.Index
        Get
            Return VB6Utils.GetControlIndex(Me)
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Parent() As Object Implements IVB6Component.Parent
        Get
            Return m_Parent
        End Get
    End Property

    'IVB6HasParentForm Implementation
    '------------------------------------------------------------
    <System.ComponentModel.Browsable(False)> _
    Public Property ParentForm() As IVB6ComponentContainer Implements IVB6HasParentForm.ParentForm
        Get
            Return m_Parent
        End Get
        Set(ByVal Value As IVB6ComponentContainer)
            ' The field keeps what VB6Utils.SetParentForm returns, and Parent reads the same
            ' field.
            m_Parent = VB6Utils.SetParentForm(Me, Value)
        End Set
    End Property

    <System.ComponentModel.Localizable(True), _
     System.ComponentModel.DefaultValue(0), _
     System.ComponentModel.Category("Behavior")> _
    Public Property Interval() As Integer
        Get
            Return m_Interval
        End Get
        Set(ByVal Value As Integer)
            m_Interval = Value
            SetIntervalEnabled()
        End Set
    End Property

    <System.ComponentModel.Localizable(True), _
    System.ComponentModel.Category("Behavior"), _
    System.ComponentModel.DefaultValue(True)> _
    Public Overloads Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Enabled = Value
            SetIntervalEnabled()
        End Set
    End Property

#End Region

    Private Sub SetIntervalEnabled()
        ' With Interval 1000 and Enabled True, the base gets Interval 1000 and starts; setting
        ' Interval to 0 stops it and leaves the base Interval at 1000.
        If m_Interval = 0 OrElse m_Enabled = False Then
            MyBase.Enabled = False
        Else
            MyBase.Interval = m_Interval
            MyBase.Enabled = m_Enabled
        End If
    End Sub
    'Events
    '------------------------------------------------------------
    Public Event Timer As VB6EventHandler

    Protected Overloads Overrides Sub OnTick(ByVal e As System.EventArgs)
        ' Base handling comes first, so base Tick handlers run before the Timer event.
        MyBase.OnTick(e)
        ' The string matches the Timer event declared above.
        VB6EventDispatcher.Raise(Me, "Timer")
    End Sub

End Class
