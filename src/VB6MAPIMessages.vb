' Wraps a COM MAPIMessages object as a VB6Component so forms can host it as a designer component.
' A group of design-time properties (address dialog text and options, fetch filters) carries
' Category and DefaultValue attributes and is saved by the designer. A larger group of message,
' attachment, recipient, session and action properties is hidden from the designer and only
' reached at run time. Every property and method forwards straight to one private instance, so the
' wrapper holds no message state of its own. Methods with optional Object arguments change Nothing
' into Missing.Value before calling, so COM sees the argument as omitted.
Imports MSMAPI
Imports System.ComponentModel
Imports System.Runtime.InteropServices


''' <summary>
''' The attribute names the COM class this wrapper stands for, ignores Left and Top, and records the
''' interop assembly it depends on.
''' </summary>
<VB6Object("MSMAPI.MAPIMessages", IgnoreMembers:="Left|Top",
    DependsOnAssemblies:="MSMapi.dll")>
Public Class VB6MAPIMessages
   Inherits VB6Component

   ''' <summary>
   ''' Created with the wrapper and never replaced, so all values read back come from this one COM
   ''' object. Unlike the Inet wrapper it is not declared WithEvents, so no events from it are
   ''' passed on.
   ''' </summary>
   Private Control As MAPIMessages = New MAPIMessagesClass

   ''' <summary>
   ''' Forwards to the COM object, which shows its own about dialog; the wrapper adds nothing.
   ''' </summary>
   Public Sub AboutBox()
      Control.AboutBox()
   End Sub

   ''' <summary>
   ''' Category groups the property in the property grid, and DefaultValue("") means an empty
   ''' caption is not written to designer code. Resetting it in the grid sets it back to empty.
   ''' </summary>
   <Category("Behavior")>
   <DefaultValue("")>
   Public Property AddressCaption As String
      Get
         AddressCaption = Control.AddressCaption
      End Get
      Set(ByVal value As String)
         Control.AddressCaption = value
      End Set
   End Property

   ''' <summary>
   ''' The default is written with CShort so the attribute's value has the same Short type as the
   ''' property. DefaultValue only suppresses serialization when the types match.
   ''' </summary>
   <DefaultValue(CShort(1))>
   <Category("Behavior")>
   Public Property AddressEditFieldCount As Short
      Get
         AddressEditFieldCount = Control.AddressEditFieldCount
      End Get
      Set(ByVal value As Short)
         Control.AddressEditFieldCount = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue("")>
   Public Property AddressLabel As String
      Get
         AddressLabel = Control.AddressLabel
      End Get
      Set(ByVal value As String)
         Control.AddressLabel = value
      End Set
   End Property

   ''' <summary>
   ''' CBool(False) gives a Boolean default, so the designer saves the flag only when it is True.
   ''' </summary>
   <DefaultValue(CBool(False))>
   <Category("Behavior")>
   Public Property AddressModifiable As Boolean
      Get
         AddressModifiable = Control.AddressModifiable
      End Get
      Set(ByVal value As Boolean)
         Control.AddressModifiable = value
      End Set
   End Property

   <DefaultValue(CBool(False))>
   <Category("Behavior")>
   Public Property AddressResolveUI As Boolean
      Get
         AddressResolveUI = Control.AddressResolveUI
      End Get
      Set(ByVal value As Boolean)
         Control.AddressResolveUI = value
      End Set
   End Property

   ''' <summary>
   ''' The fetch settings are plain pass-throughs with no checks in the wrapper. Any validation or
   ''' error on assignment comes from the COM object, and reading returns whatever that object now
   ''' holds.
   ''' </summary>
   <Category("Behavior")>
   <DefaultValue("")>
   Public Property FetchMsgType As String
      Get
         FetchMsgType = Control.FetchMsgType
      End Get
      Set(ByVal value As String)
         Control.FetchMsgType = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue(CBool(False))>
   Public Property FetchSorted As Boolean
      Get
         FetchSorted = Control.FetchSorted
      End Get
      Set(ByVal value As Boolean)
         Control.FetchSorted = value
      End Set
   End Property

   <Category("Behavior")>
   <DefaultValue(CBool(False))>
   Public Property FetchUnreadOnly As Boolean
      Get
         FetchUnreadOnly = Control.FetchUnreadOnly
      End Get
      Set(ByVal value As Boolean)
         Control.FetchUnreadOnly = value
      End Set
   End Property

   ''' <summary>
   ''' Action is hidden and not serialized, so a value set at design time would not survive into
   ''' generated code. Setting it at run time forwards the Short as given, with no range check here.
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

   ''' <summary>
   ''' The attachment properties in this block all forward unchanged, so any error for an
   ''' out-of-range value is raised by the COM object and reaches the caller as a COM exception.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentCount As Integer
      Get
         AttachmentCount = Control.AttachmentCount
      End Get
      Set(ByVal value As Integer)
         Control.AttachmentCount = value
      End Set
   End Property

   ''' <summary>
   ''' The wrapper does not cache the index, so other properties read in this block reflect the COM
   ''' object's state at the moment of each call, not a snapshot.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentIndex As Integer
      Get
         AttachmentIndex = Control.AttachmentIndex
      End Get
      Set(ByVal value As Integer)
         Control.AttachmentIndex = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentName As String
      Get
         AttachmentName = Control.AttachmentName
      End Get
      Set(ByVal value As String)
         Control.AttachmentName = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentPathName As String
      Get
         AttachmentPathName = Control.AttachmentPathName
      End Get
      Set(ByVal value As String)
         Control.AttachmentPathName = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentPosition As Integer
      Get
         AttachmentPosition = Control.AttachmentPosition
      End Get
      Set(ByVal value As Integer)
         Control.AttachmentPosition = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property AttachmentType As Short
      Get
         AttachmentType = Control.AttachmentType
      End Get
      Set(ByVal value As Short)
         Control.AttachmentType = value
      End Set
   End Property

   ''' <summary>
   ''' The Msg properties follow the same pattern as the attachment ones: hidden, never serialized,
   ''' and forwarded with no conversion beyond the declared .NET type.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgConversationID As String
      Get
         MsgConversationID = Control.MsgConversationID
      End Get
      Set(ByVal value As String)
         Control.MsgConversationID = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgCount As Integer
      Get
         MsgCount = Control.MsgCount
      End Get
      Set(ByVal value As Integer)
         Control.MsgCount = value
      End Set
   End Property

   ''' <summary>
   ''' Typed as String here, so whatever the COM object returns is passed back as text and is not
   ''' parsed into a Date.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgDateReceived As String
      Get
         MsgDateReceived = Control.MsgDateReceived
      End Get
      Set(ByVal value As String)
         Control.MsgDateReceived = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgID As String
      Get
         MsgID = Control.MsgID
      End Get
      Set(ByVal value As String)
         Control.MsgID = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgIndex As Integer
      Get
         MsgIndex = Control.MsgIndex
      End Get
      Set(ByVal value As Integer)
         Control.MsgIndex = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgNoteText As String
      Get
         MsgNoteText = Control.MsgNoteText
      End Get
      Set(ByVal value As String)
         Control.MsgNoteText = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgOrigAddress As String
      Get
         MsgOrigAddress = Control.MsgOrigAddress
      End Get
      Set(ByVal value As String)
         Control.MsgOrigAddress = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgOrigDisplayName As String
      Get
         MsgOrigDisplayName = Control.MsgOrigDisplayName
      End Get
      Set(ByVal value As String)
         Control.MsgOrigDisplayName = value
      End Set
   End Property

   ''' <summary>
   ''' Boolean flags are passed through as .NET Booleans; marshalling to the COM Boolean
   ''' representation is left to interop.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgRead As Boolean
      Get
         MsgRead = Control.MsgRead
      End Get
      Set(ByVal value As Boolean)
         Control.MsgRead = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgReceiptRequested As Boolean
      Get
         MsgReceiptRequested = Control.MsgReceiptRequested
      End Get
      Set(ByVal value As Boolean)
         Control.MsgReceiptRequested = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgSent As Boolean
      Get
         MsgSent = Control.MsgSent
      End Get
      Set(ByVal value As Boolean)
         Control.MsgSent = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgSubject As String
      Get
         MsgSubject = Control.MsgSubject
      End Get
      Set(ByVal value As String)
         Control.MsgSubject = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property MsgType As String
      Get
         MsgType = Control.MsgType
      End Get
      Set(ByVal value As String)
         Control.MsgType = value
      End Set
   End Property

   ''' <summary>
   ''' The recipient properties repeat the hidden pass-through pattern with no validation in the
   ''' wrapper.
   ''' </summary>
   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property RecipAddress As String
      Get
         RecipAddress = Control.RecipAddress
      End Get
      Set(ByVal value As String)
         Control.RecipAddress = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property RecipCount As Integer
      Get
         RecipCount = Control.RecipCount
      End Get
      Set(ByVal value As Integer)
         Control.RecipCount = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property RecipDisplayName As String
      Get
         RecipDisplayName = Control.RecipDisplayName
      End Get
      Set(ByVal value As String)
         Control.RecipDisplayName = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property RecipIndex As Integer
      Get
         RecipIndex = Control.RecipIndex
      End Get
      Set(ByVal value As Integer)
         Control.RecipIndex = value
      End Set
   End Property

   <Browsable(False)>
   <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
   Public Property RecipType As Short
      Get
         RecipType = Control.RecipType
      End Get
      Set(ByVal value As Short)
         Control.RecipType = value
      End Set
   End Property

   ''' <summary>
   ''' SessionID is a plain Integer pass-through; the wrapper does not link it to any MAPISession
   ''' instance, so the caller must copy the value across.
   ''' </summary>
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
   ''' The action methods without arguments forward directly, so any COM error they raise reaches
   ''' the caller unchanged.
   ''' </summary>
   Public Sub Compose()
      Control.Compose()
   End Sub

   Public Sub Copy()
      Control.Copy()
   End Sub

   Public Sub Delete(Optional ByVal vObj As Object = Nothing)
      ' A Nothing argument becomes Missing.Value so the COM method uses its own default for the
      ' omitted parameter. Any other value, including 0, is passed as given.
      If vObj Is Nothing Then vObj = System.Reflection.Missing.Value
      Control.Delete(vObj)
   End Sub

   Public Sub Fetch()
      Control.Fetch()
   End Sub

   Public Sub Forward()
      Control.Forward()
   End Sub

   Public Sub Reply()
      Control.Reply()
   End Sub

   Public Sub ReplyAll()
      Control.ReplyAll()
   End Sub

   Public Sub ResolveName()
      Control.ResolveName()
   End Sub

   Public Sub Save()
      Control.Save()
   End Sub

   Public Sub Send(Optional ByVal vDialog As Object = Nothing)
      ' Same omission rule as Delete: leaving vDialog out and passing Nothing explicitly both
      ' reach COM as a missing argument.
      If vDialog Is Nothing Then vDialog = System.Reflection.Missing.Value
      Control.Send(vDialog)
   End Sub

   Public Sub Show(Optional ByVal vDetails As Object = Nothing)
      ' vDetails follows the same Nothing-to-Missing.Value rule before the call is forwarded.
      If vDetails Is Nothing Then vDetails = System.Reflection.Missing.Value
      Control.Show(vDetails)
   End Sub

End Class
