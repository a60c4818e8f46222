' Wraps a COM Inet control object as a VB6Component so that forms can use it as a designer
' component. Every design-time property reads from and writes to one private instance with no copy
' kept in the wrapper. The methods forward their calls, replacing omitted optional arguments with
' Missing.Value first. The object's StateChanged notification is passed on as this class's own
' event. Runtime-only results (handle, response code and text, busy flag) are exposed read-only
' and kept out of the designer.
Imports InetCtlsObjects
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' The attribute records the COM class names this wrapper stands for, lists Left and Top under
''' IgnoreMembers and names URL as DefaultMember. DefaultEvent makes StateChanged the event the
''' Windows Forms designer picks by default.
''' </summary>
<VB6Object("InetCtlsObjects.Inet", AlternateName:="InetCtls.Inet.1", IgnoreMembers:="Left|Top",
    DefaultMember:="URL", DependsOnAssemblies:="InetCtlsObjects.dll"),
    DefaultEvent("StateChanged")>
Public Class VB6Inet
   Inherits VB6Component

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Disable Warning BC42117 ' Method doesn't return a value on all code paths
   ''' <summary>
   ''' This single instance is created when the wrapper is constructed and is the only store for all
   ''' state below. It is declared WithEvents because Control_StateChanged needs the Handles clause;
   ''' without WithEvents that handler would not compile.
   ''' </summary>
   Private WithEvents Control As Inet = New InetClass
#Enable Warning BC42117 ' Method doesn't return a value on all code paths
#Enable Warning BC42106 ' Function doesn't return a value on all code paths. Are you missing a 'Return' statement?
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

   ''' <summary>
   ''' Each DefaultValue tells the designer which value counts as unchanged, so that value is not
   ''' written to generated code. An enum default is given as its type plus a string that is
   ''' converted to that type.
   ''' </summary>
   <Category("Behavior")>
   <DefaultValue(GetType(InetCtlsObjects.AccessConstants), "0")>
   Public Property AccessType As InetCtlsObjects.AccessConstants
      Get
         ' Assigning to the property name is the Visual Basic way of setting a getter's return
         ' value, and it is used in every accessor here.
         AccessType = Control.AccessType
      End Get
      Set(ByVal value As InetCtlsObjects.AccessConstants)
         Control.AccessType = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue("")>
   Public Property Document As String
      Get
         Document = Control.Document
      End Get
      Set(ByVal value As String)
         Control.Document = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue("")>
   Public Property Password As String
      Get
         Password = Control.Password
      End Get
      Set(ByVal value As String)
         Control.Password = value
      End Set
   End Property

   <DefaultValue(GetType(InetCtlsObjects.ProtocolConstants), "1")>
   <Category("Behavior")>
   Public Property Protocol As InetCtlsObjects.ProtocolConstants
      Get
         Protocol = Control.Protocol
      End Get
      Set(ByVal value As InetCtlsObjects.ProtocolConstants)
         Control.Protocol = value
      End Set
   End Property

   <DefaultValue("")>
   <Category("Behavior")>
   Public Property Proxy As String
      Get
         Proxy = Control.Proxy
      End Get
      Set(ByVal value As String)
         Control.Proxy = value
      End Set
   End Property

   <DefaultValue("")>
   <Category("Behavior")>
   Public Property RemoteHost As String
      Get
         RemoteHost = Control.RemoteHost
      End Get
      Set(ByVal value As String)
         Control.RemoteHost = value
      End Set
   End Property

   ''' <summary>
   ''' The Short type limits assignable ports to -32768 through 32767 before the value reaches the
   ''' COM object.
   ''' </summary>
   <DefaultValue(CShort(80))>
   <Category("Behavior")>
   Public Property RemotePort As Short
      Get
         RemotePort = Control.RemotePort
      End Get
      Set(ByVal value As Short)
         Control.RemotePort = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue(CInt(60))>
   Public Property RequestTimeout As Integer
      Get
         RequestTimeout = Control.RequestTimeout
      End Get
      Set(ByVal value As Integer)
         Control.RequestTimeout = value
      End Set
   End Property

   ''' <summary>
   ''' Localizable(True) lets the designer store URL per culture in the form's resources instead of
   ''' in code.
   ''' </summary>
   <Category("Behavior")>
   <DefaultValue("")>
   <Localizable(True)>
   Public Property URL As String
      Get
         URL = Control.URL
      End Get
      Set(ByVal value As String)
         Control.URL = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue("")>
   Public Property UserName As String
      Get
         UserName = Control.UserName
      End Get
      Set(ByVal value As String)
         Control.UserName = value
      End Set
   End Property


   Public Sub Cancel()
      Control.Cancel()
   End Sub

   Public Sub Execute(Optional ByVal URL As Object = Nothing, Optional ByVal Operation As Object = Nothing, Optional ByVal InputData As Object = Nothing, Optional ByVal InputHdrs As Object = Nothing)
      ' COM interop treats Missing.Value as an omitted optional parameter. Substituting it for
      ' Nothing lets a .NET caller skip any argument, as it could when calling the control
      ' directly.
      If URL Is Nothing Then URL = System.Reflection.Missing.Value
      If Operation Is Nothing Then Operation = System.Reflection.Missing.Value
      If InputData Is Nothing Then InputData = System.Reflection.Missing.Value
      If InputHdrs Is Nothing Then InputHdrs = System.Reflection.Missing.Value
      Control.Execute(URL, Operation, InputData, InputHdrs)
   End Sub

   ''' <summary>
   ''' DataType defaults to icString here in .NET, so a caller who leaves it out still passes an
   ''' explicit value to the COM method.
   ''' </summary>
   Public Function GetChunk(ByVal Size As Integer, Optional ByVal DataType As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object
      Return Control.GetChunk(Size, DataType)
   End Function

   Public Function GetHeader(Optional ByVal HdrName As Object = Nothing) As String
      ' As in Execute, a Nothing header name becomes Missing.Value so the COM call sees the
      ' argument as omitted.
      If HdrName Is Nothing Then HdrName = System.Reflection.Missing.Value
      Return [Control].GetHeader(HdrName)
   End Function

   Public Function OpenURL(Optional ByVal URL As Object = Nothing, Optional ByVal DataType As InetCtlsObjects.DataTypeConstants = InetCtlsObjects.DataTypeConstants.icString) As Object
      ' Only URL is optional as an Object; DataType always goes through as a typed enum value.
      If URL Is Nothing Then URL = System.Reflection.Missing.Value
      Return Control.OpenURL(URL, DataType)
   End Function

   Public Event StateChanged As Events.VB6ShortEventHandler
   ''' <summary>
   ''' Runs whenever the wrapped object raises StateChanged, and hands this wrapper, the event's
   ''' name as a string and the Int16 state to VB6Utils.DispatchEvent. The string names the
   ''' StateChanged event declared above.
   ''' </summary>
   Private Sub Control_StateChanged(state As System.Int16) Handles Control.StateChanged
      VB6Utils.DispatchEvent(Me, "StateChanged", state)
   End Sub

   ''' <summary>
   ''' Browsable(False) hides this from the property grid, and the Hidden serialization setting
   ''' keeps it out of designer-generated code. The same two attributes mark each runtime-only
   ''' property that follows.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   ReadOnly Property hInternet As Integer
      Get
         hInternet = Control.hInternet
      End Get
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   ReadOnly Property ResponseCode As Integer
      Get
         ResponseCode = Control.ResponseCode
      End Get
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   ReadOnly Property ResponseInfo As String
      Get
         ResponseInfo = Control.ResponseInfo
      End Get
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   ReadOnly Property StillExecuting As Boolean
      Get
         StillExecuting = Control.StillExecuting
      End Get
   End Property


End Class
