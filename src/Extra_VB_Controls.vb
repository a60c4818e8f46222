' Exposes two COM controls, a serial-port control and a script engine, as VB6Component classes.
' Each class builds its COM object once in its constructor and keeps it in a private WithEvents
' field. Every property and method forwards straight to that object and adds no state or checks of
' its own. Each COM event is caught by a Handles method and passed by name to
' VB6EventDispatcher.Raise. The attributes carry designer metadata: category, default value, and
' whether a member is browsable or serialized.
Imports DorteTia.VB6Library.Events
Imports System.ComponentModel
''' <summary>
''' The VB6Object attribute pairs this wrapper with the COM ProgID and names CommPort as the default
''' member. It lists Left and Top as ignored members and MSCommLib.dll as a dependency. DefaultEvent
''' makes OnComm the event a designer picks first.
''' </summary>
<VB6Object("MSCommLib.MSComm", DefaultMember:="CommPort", IgnoreMembers:="Left|Top", DependsOnAssemblies:="MSCommLib.dll"), DefaultEvent("OnComm")>  _
Public Class VB6MSComm
    Inherits VB6Component
    ''' <summary>
    ''' WithEvents is what lets the Handles clause on Control_OnComm bind. If this field is assigned
    ''' a different object, VB unhooks the old one and hooks the new one.
    ''' </summary>
    Private WithEvents Control As Global.MSCommLib.MSComm
    Public Sub New()
        MyBase.New()
        ' The coclass MSCommClass is instantiated but stored through the MSComm interface type.
        ' Every member below therefore goes through that interface.
        Control = New Global.MSCommLib.MSCommClass
    End Sub
    ''' <summary>
    ''' DefaultValue does not set the property. It only tells the designer which value counts as
    ''' unchanged, so that value is not serialized. The DefaultValue attributes in this class give
    ''' that baseline for each property.
    ''' </summary>
    <Category("Behavior"), DefaultValue(True)>  _
    Public Property DTREnable() As Boolean
        Get
            Return Control.DTREnable
        End Get
        Set
            Control.DTREnable = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(False)>  _
    Public Property EOFEnable() As Boolean
        Get
            Return Control.EOFEnable
        End Get
        Set
            Control.EOFEnable = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(False)>  _
    Public Property NullDiscard() As Boolean
        Get
            Return Control.NullDiscard
        End Get
        Set
            Control.NullDiscard = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(False)>  _
    Public Property RTSEnable() As Boolean
        Get
            Return Control.RTSEnable
        End Get
        Set
            Control.RTSEnable = value
        End Set
    End Property
    ''' <summary>
    ''' CommPort is also the class's DefaultMember per the VB6Object attribute. It is a Short,
    ''' matching the COM property type.
    ''' </summary>
    <Category("Behavior"), DefaultValue(CShort(1))>  _
    Public Property CommPort() As Short
        Get
            Return Control.CommPort
        End Get
        Set
            Control.CommPort = value
        End Set
    End Property
    ''' <summary>
    ''' The designer default is given as type plus string, "0", which is converted to the enum
    ''' member with value 0. The getter and setter cast between the COM enum and the exposed enum
    ''' type.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(MSCommLib.HandshakeConstants), "0")>  _
    Public Property Handshaking() As MSCommLib.HandshakeConstants
        Get
            Return CType(Control.Handshaking, MSCommLib.HandshakeConstants)
        End Get
        Set
            Control.Handshaking = CType(value, Global.MSCommLib.HandshakeConstants)
        End Set
    End Property
    <Category("Behavior"), DefaultValue(CShort(1024))>  _
    Public Property InBufferSize() As Short
        Get
            Return Control.InBufferSize
        End Get
        Set
            Control.InBufferSize = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(CShort(0))>  _
    Public Property InputLen() As Short
        Get
            Return Control.InputLen
        End Get
        Set
            Control.InputLen = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(GetType(MSCommLib.InputModeConstants), "0")>  _
    Public Property InputMode() As MSCommLib.InputModeConstants
        Get
            Return CType(Control.InputMode, MSCommLib.InputModeConstants)
        End Get
        Set
            Control.InputMode = CType(value, Global.MSCommLib.InputModeConstants)
        End Set
    End Property
    <Category("Behavior"), DefaultValue(CShort(512))>  _
    Public Property OutBufferSize() As Short
        Get
            Return Control.OutBufferSize
        End Get
        Set
            Control.OutBufferSize = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue("?")>  _
    Public Property ParityReplace() As String
        Get
            Return Control.ParityReplace
        End Get
        Set
            Control.ParityReplace = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(CShort(0))>  _
    Public Property RThreshold() As Short
        Get
            Return Control.RThreshold
        End Get
        Set
            Control.RThreshold = value
        End Set
    End Property
    ''' <summary>
    ''' Settings is passed through as one string. With the default "9600,n,8,1", the four
    ''' comma-separated fields are the baud rate, parity, data bits and stop bits.
    ''' </summary>
    <Category("Behavior"), DefaultValue("9600,n,8,1")>  _
    Public Property Settings() As String
        Get
            Return Control.Settings
        End Get
        Set
            Control.Settings = value
        End Set
    End Property
    <Category("Behavior"), DefaultValue(CShort(0))>  _
    Public Property SThreshold() As Short
        Get
            Return Control.SThreshold
        End Get
        Set
            Control.SThreshold = value
        End Set
    End Property
    ''' <summary>
    ''' From here on, properties are hidden from the property grid and never written by the designer
    ''' serializer. They are read or written only at run time through the wrapper.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property Break() As Boolean
        Get
            Return Control.Break
        End Get
        Set
            Control.Break = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property CDHolding() As Boolean
        Get
            Return Control.CDHolding
        End Get
        Set
            Control.CDHolding = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property CTSHolding() As Boolean
        Get
            Return Control.CTSHolding
        End Get
        Set
            Control.CTSHolding = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property DSRHolding() As Boolean
        Get
            Return Control.DSRHolding
        End Get
        Set
            Control.DSRHolding = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property CommEvent() As Short
        Get
            Return Control.CommEvent
        End Get
        Set
            Control.CommEvent = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property CommID() As Integer
        Get
            Return Control.CommID
        End Get
        Set
            Control.CommID = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property InBufferCount() As Short
        Get
            Return Control.InBufferCount
        End Get
        Set
            Control.InBufferCount = value
        End Set
    End Property
    ''' <summary>
    ''' Input and Output are typed Object, so whatever the COM control returns or accepts is passed
    ''' through unchanged. The wrapper does no conversion.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property Input() As Object
        Get
            Return Control.Input
        End Get
        Set
            Control.Input = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property OutBufferCount() As Short
        Get
            Return Control.OutBufferCount
        End Get
        Set
            Control.OutBufferCount = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property Output() As Object
        Get
            Return Control.Output
        End Get
        Set
            Control.Output = value
        End Set
    End Property
    ''' <summary>
    ''' Setting PortOpen goes straight to the COM control. Any error the control raises, such as for
    ''' a port that cannot be opened, reaches the caller unhandled here.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property PortOpen() As Boolean
        Get
            Return Control.PortOpen
        End Get
        Set
            Control.PortOpen = value
        End Set
    End Property
    ''' <summary>
    ''' EditorBrowsableState.Advanced additionally hides these timeout and interval members from
    ''' IntelliSense, unless advanced members are shown.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)>  _
    Public Property CDTimeout() As Integer
        Get
            Return Control.CDTimeout
        End Get
        Set
            Control.CDTimeout = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)>  _
    Public Property CTSTimeout() As Integer
        Get
            Return Control.CTSTimeout
        End Get
        Set
            Control.CTSTimeout = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)>  _
    Public Property DSRTimeout() As Integer
        Get
            Return Control.DSRTimeout
        End Get
        Set
            Control.DSRTimeout = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Advanced)>  _
    Public Property Interval() As Integer
        Get
            Return Control.Interval
        End Get
        Set
            Control.Interval = value
        End Set
    End Property
    Public Sub AboutBox()
        Control.AboutBox()
    End Sub
    ''' <summary>
    ''' OnComm is declared for consumers, but nothing here uses RaiseEvent. Raising is left to
    ''' VB6EventDispatcher, which gets this instance and the name "OnComm".
    ''' </summary>
    Public Event OnComm As VB6EventHandler
    ''' <summary>
    ''' The name string passed to Raise must match the declared event name. Renaming either one
    ''' separately breaks the link between them.
    ''' </summary>
    Private Sub Control_OnComm() Handles Control.OnComm
        VB6EventDispatcher.Raise(Me, "OnComm")
    End Sub
End Class
''' <summary>
''' TranslateEvents maps the COM event names Error and Timeout to the public events ErrorEvent6 and
''' TimeoutEvent6. The Handles methods below pass the original names, "Error" and "Timeout", to the
''' dispatcher. The default member is _AboutBox, and an AlternateName ProgID is also listed.
''' </summary>
<VB6Object("MSScriptControlCtl.ScriptControl", AlternateName:="MSScriptControl.ScriptControl.1", TranslateEvents:="Error=ErrorEvent6,Timeout=TimeoutEvent6", DependsOnAssemblies:="MSScriptControl.dll", IgnoreMembers:="Left|Top", DefaultMember:="_AboutBox"), DefaultEvent("ErrorEvent6")>  _
Public Class VB6ScriptControl
    Inherits VB6Component
    ''' <summary>
    ''' Declared as the ScriptControl interface, so some members below are reached only by casting
    ''' to IScriptControl.
    ''' </summary>
    Private WithEvents Control As Global.MSScriptControl.ScriptControl
    Public Sub New()
        MyBase.New()
        Control = New Global.MSScriptControl.ScriptControlClass
        ' Setting Language here makes a new instance report "VBScript". That matches the
        ' DefaultValue on Language, so the designer does not serialize the value unless it is
        ' changed.
        Control.Language = "VBScript"
    End Sub
    <DefaultValue(True)>  _
    Public Property AllowUI() As Boolean
        Get
            Return Control.AllowUI
        End Get
        Set
            Control.AllowUI = value
        End Set
    End Property
    <DefaultValue("VBScript")>  _
    Public Property Language() As String
        Get
            Return Control.Language
        End Get
        Set
            Control.Language = value
        End Set
    End Property
    ''' <summary>
    ''' The designer treats 10000 as the unchanged Timeout value. The constructor never sets Timeout
    ''' itself.
    ''' </summary>
    <DefaultValue(10000)>  _
    Public Property Timeout() As Integer
        Get
            ' Timeout, Error, AddObject and Run are called through IScriptControl rather than the
            ' ScriptControl type. Each cast throws InvalidCastException if the wrapped object does
            ' not implement that interface.
            Return DirectCast(Control, Global.MSScriptControl.IScriptControl).Timeout
        End Get
        Set
            DirectCast(Control, Global.MSScriptControl.IScriptControl).Timeout = value
        End Set
    End Property
    <DefaultValue(False)>  _
    Public Property UseSafeSubset() As Boolean
        Get
            Return Control.UseSafeSubset
        End Get
        Set
            Control.UseSafeSubset = value
        End Set
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property CodeObject() As Object
        Get
            Return Control.CodeObject
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property SitehWnd() As Integer
        Get
            Return Control.SitehWnd
        End Get
        Set
            Control.SitehWnd = value
        End Set
    End Property
    ''' <summary>
    ''' State is cast to ScriptControlStates in both directions. Whatever value the control holds is
    ''' passed as is, with no range check here.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public Property State() As MSScriptControl.ScriptControlStates
        Get
            Return CType(Control.State, MSScriptControl.ScriptControlStates)
        End Get
        Set
            Control.State = CType(value, Global.MSScriptControl.ScriptControlStates)
        End Set
    End Property
    ''' <summary>
    ''' Error is bracketed because it is a VB keyword. It is read-only and returns the object the
    ''' control exposes through IScriptControl.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property [Error]() As Global.MSScriptControl.Error
        Get
            Return DirectCast(Control, Global.MSScriptControl.IScriptControl).Error
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Modules() As Global.MSScriptControl.Modules
        Get
            Return Control.Modules
        End Get
    End Property
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>  _
    Public ReadOnly Property Procedures() As Global.MSScriptControl.Procedures
        Get
            Return Control.Procedures
        End Get
    End Property
    ''' <summary>
    ''' The leading underscore is kept so the name matches both the COM member and the DefaultMember
    ''' string in the class attribute.
    ''' </summary>
    Public Sub _AboutBox()
        Control._AboutBox()
    End Sub
    Public Sub AddCode(ByVal code As String)
        Control.AddCode(code)
    End Sub
    ''' <summary>
    ''' AddMembers is optional and defaults to False. Omitting it passes False explicitly to the COM
    ''' AddObject.
    ''' </summary>
    Public Sub AddObject(ByVal name As String, ByVal obj As Object, Optional ByVal AddMembers As Boolean = False)
        DirectCast(Control, Global.MSScriptControl.IScriptControl).AddObject(name, obj, AddMembers)
    End Sub
    ''' <summary>
    ''' Eval and ExecuteStatement run the given text in the control's current language. Any script
    ''' error surfaces as an exception from the COM call, and the wrapper does not catch it.
    ''' </summary>
    Public Function Eval(ByVal Expression As String) As Object
        Return Control.Eval(Expression)
    End Function
    Public Sub ExecuteStatement(ByVal Statement As String)
        Control.ExecuteStatement(Statement)
    End Sub
    Public Sub Reset()
        Control.Reset()
    End Sub
    ''' <summary>
    ''' The ParamArray is passed to the COM Run as one array. For example, Run("Sum", 1, 2) sends
    ''' procedureName "Sum" and parameters {1, 2}. A call with no extra arguments sends an empty
    ''' array.
    ''' </summary>
    Public Function Run(ByVal procedureName As String, ByVal ParamArray parameters() As Object) As Object
        Return DirectCast(Control, Global.MSScriptControl.IScriptControl).Run(procedureName, parameters)
    End Function
    ''' <summary>
    ''' ErrorEvent6 is the public name for the COM Error event, per TranslateEvents. It is never
    ''' raised directly here.
    ''' </summary>
    Public Event ErrorEvent6 As VB6EventHandler
    ''' <summary>
    ''' Passes "Error", the COM event name, not "ErrorEvent6". The dispatcher therefore receives the
    ''' untranslated name.
    ''' </summary>
    Private Sub Control_Error() Handles Control.Error
        VB6EventDispatcher.Raise(Me, "Error")
    End Sub
    ''' <summary>
    ''' TimeoutEvent6 follows the same pattern as ErrorEvent6. Its handler passes "Timeout" to the
    ''' dispatcher.
    ''' </summary>
    Public Event TimeoutEvent6 As VB6EventHandler
    Private Sub Control_Timeout() Handles Control.Timeout
        VB6EventDispatcher.Raise(Me, "Timeout")
    End Sub
End Class
