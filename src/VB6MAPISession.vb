' Wraps a COM MAPISession object as a VB6Component. Its logon options are design-time properties,
' while Action and SessionID are hidden runtime values. Every member reads, writes or calls one
' private instance directly, so sign-on behaviour and errors come from the COM object.
Imports MSMAPI
Imports System.ComponentModel

<VB6Object("MSMAPI.MAPISession", IgnoreMembers:="Left|Top",
    DependsOnAssemblies:="MSMapi.dll")>
Public Class VB6MAPISession
   Inherits VB6Component

   ''' <summary>
   ''' The wrapper keeps no session state itself; all values read back come from this one instance.
   ''' </summary>
   Private Control As MAPISession = New MAPISessionClass

   Public Sub AboutBox()
      Control.AboutBox()
   End Sub

   ''' <summary>
   ''' DefaultValue(CBool(True)) means the designer saves this flag only when it is set to False.
   ''' </summary>
   <Category("Behavior")>
   <DefaultValue(CBool(True))>
   Public Property DownLoadMail As Boolean
      Get
         DownLoadMail = Control.DownLoadMail
      End Get
      Set(ByVal value As Boolean)
         Control.DownLoadMail = value
      End Set
   End Property

   <DefaultValue(CBool(True))>
   <Category("Behavior")>
   Public Property LogonUI As Boolean
      Get
         LogonUI = Control.LogonUI
      End Get
      Set(ByVal value As Boolean)
         Control.LogonUI = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue(CBool(False))>
   Public Property NewSession As Boolean
      Get
         NewSession = Control.NewSession
      End Get
      Set(ByVal value As Boolean)
         Control.NewSession = value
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

   <DefaultValue("")>
   <Category("Behavior")>
   Public Property UserName As String
      Get
         UserName = Control.UserName
      End Get
      Set(ByVal value As String)
         Control.UserName = value
      End Set
   End Property

   ''' <summary>
   ''' Action and SessionID are hidden and never serialized, so they hold only run-time values.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property Action As Short
      Get
         Action = Control.Action
      End Get
      Set(ByVal value As Short)
         Control.Action = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property SessionID As Integer
      Get
         SessionID = Control.SessionID
      End Get
      Set(ByVal value As Integer)
         Control.SessionID = value
      End Set
   End Property


   ''' <summary>
   ''' SignOff and SignOn forward with no arguments; any failure surfaces as a COM exception to the
   ''' caller.
   ''' </summary>
   Public Sub SignOff()
      Control.SignOff()
   End Sub

   Public Sub SignOn()
      Control.SignOn()
   End Sub

End Class
