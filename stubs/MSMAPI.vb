' Stand-in for the MAPI mail controls (MSMAPI). A mail system is a host this machine lacks: the
' session signs on and off and keeps its SessionID, and the messages control keeps the message
' being composed (subject, note text, recipients, attachments); Send needs a signed-on session
' and files the message in SentMessages, where it can be looked at. Nothing is delivered, and
' Fetch finds no mail.
Namespace MSMAPI

    Public Class MAPISession
        Private Shared m_NextSessionID As Integer = 1

        Public Property DownLoadMail As Boolean = True
        Public Property LogonUI As Boolean = True
        Public Property NewSession As Boolean
        Public Property Password As String = ""
        Public Property UserName As String = ""
        Public Property Action As Short
        Public Property SessionID As Integer

        Public Sub AboutBox()
        End Sub

        ''' <summary>
        ''' UserName, Password, LogonUI and DownLoadMail are ignored here, so SignOn always succeeds
        ''' unless a session is already held. The control uses them to log on to the mail system,
        ''' and that logon can fail.
        ''' </summary>
        Public Sub SignOn()
            If SessionID <> 0 AndAlso Not NewSession Then Err.Raise(32050, "MAPISession", "Already logged on")
            SessionID = m_NextSessionID
            m_NextSessionID += 1
        End Sub

        Public Sub SignOff()
            If SessionID = 0 Then Err.Raise(32053, "MAPISession", "Not logged on")
            SessionID = 0
        End Sub
    End Class

    Public Class MAPISessionClass
        Inherits MAPISession
    End Class

    ''' <summary>
    ''' A message: its subject, text, recipients and attachments.
    ''' </summary>
    Public Class MailMessage
        Public Property Subject As String = ""
        Public Property NoteText As String = ""
        Public ReadOnly Property Recipients As New List(Of MailRecipient)
        Public ReadOnly Property Attachments As New List(Of MailAttachment)
    End Class

    Public Class MailRecipient
        Public Property Address As String = ""
        Public Property DisplayName As String = ""
        Public Property Type As Short = 1
    End Class

    Public Class MailAttachment
        Public Property Name As String = ""
        Public Property PathName As String = ""
        Public Property Position As Integer
        Public Property Type As Short
    End Class

    Public Class MAPIMessages
        Private Shared ReadOnly m_SentMessages As New List(Of MailMessage)
        Private m_Message As New MailMessage()
        Private m_RecipIndex As Integer
        Private m_AttachmentIndex As Integer

        Public Property AddressCaption As String = ""
        Public Property AddressEditFieldCount As Short = 1
        Public Property AddressLabel As String = ""
        Public Property AddressModifiable As Boolean
        Public Property AddressResolveUI As Boolean
        Public Property FetchMsgType As String = ""
        Public Property FetchSorted As Boolean
        Public Property FetchUnreadOnly As Boolean = True
        Public Property Action As Short
        Public Property MsgConversationID As String = ""
        Public Property MsgDateReceived As String = ""
        Public Property MsgID As String = ""
        Public Property MsgIndex As Integer = -1
        Public Property MsgOrigAddress As String = ""
        Public Property MsgOrigDisplayName As String = ""
        Public Property MsgRead As Boolean
        Public Property MsgReceiptRequested As Boolean
        Public Property MsgSent As Boolean
        Public Property MsgType As String = ""
        Public Property SessionID As Integer

        ''' <summary>
        ''' The messages Send has filed, oldest first.
        ''' </summary>
        Public Shared ReadOnly Property SentMessages As List(Of MailMessage)
            Get
                Return m_SentMessages
            End Get
        End Property

        ''' <summary>
        ''' The messages Fetch found: none, as no mail arrives here.
        ''' </summary>
        Public Property MsgCount As Integer

        Public Property MsgSubject As String
            Get
                Return m_Message.Subject
            End Get
            Set(ByVal value As String)
                m_Message.Subject = value
            End Set
        End Property

        Public Property MsgNoteText As String
            Get
                Return m_Message.NoteText
            End Get
            Set(ByVal value As String)
                m_Message.NoteText = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the count adds or drops recipients at the end.
        ''' </summary>
        Public Property RecipCount As Integer
            Get
                Return m_Message.Recipients.Count
            End Get
            Set(ByVal value As Integer)
                Resize(m_Message.Recipients, value)
            End Set
        End Property

        ''' <summary>
        ''' The recipient the Recip properties act on; one past the end adds a recipient.
        ''' </summary>
        Public Property RecipIndex As Integer
            Get
                Return m_RecipIndex
            End Get
            Set(ByVal value As Integer)
                m_RecipIndex = SelectIndex(m_Message.Recipients, value, 32014, "Invalid recipient index")
            End Set
        End Property

        ''' <summary>
        ''' Adds or drops items at the end of a list until it holds count of them.
        ''' </summary>
        Private Shared Sub Resize(Of T As New)(ByVal list As List(Of T), ByVal count As Integer)
            Do While list.Count < count
                list.Add(New T())
            Loop
            If count < list.Count Then list.RemoveRange(count, list.Count - count)
        End Sub

        ''' <summary>
        ''' An index of a list; one past the end adds an item, and any other outside raises the error.
        ''' </summary>
        Private Shared Function SelectIndex(Of T As New)(ByVal list As List(Of T), ByVal index As Integer, ByVal errNumber As Integer, ByVal description As String) As Integer
            If index < 0 OrElse index > list.Count Then Err.Raise(errNumber, "MAPIMessages", description)
            If index = list.Count Then list.Add(New T())
            Return index
        End Function

        ''' <summary>
        ''' The item an index points at; an empty list gets its first item.
        ''' </summary>
        Private Shared Function Current(Of T As New)(ByVal list As List(Of T), ByVal index As Integer) As T
            If list.Count = 0 Then list.Add(New T())
            Return list(index)
        End Function

        Private Function Recipient() As MailRecipient
            Return Current(m_Message.Recipients, m_RecipIndex)
        End Function

        Public Property RecipAddress As String
            Get
                Return Recipient().Address
            End Get
            Set(ByVal value As String)
                Recipient().Address = value
            End Set
        End Property

        Public Property RecipDisplayName As String
            Get
                Return Recipient().DisplayName
            End Get
            Set(ByVal value As String)
                Recipient().DisplayName = value
            End Set
        End Property

        Public Property RecipType As Short
            Get
                Return Recipient().Type
            End Get
            Set(ByVal value As Short)
                Recipient().Type = value
            End Set
        End Property

        Public Property AttachmentCount As Integer
            Get
                Return m_Message.Attachments.Count
            End Get
            Set(ByVal value As Integer)
                Resize(m_Message.Attachments, value)
            End Set
        End Property

        Public Property AttachmentIndex As Integer
            Get
                Return m_AttachmentIndex
            End Get
            Set(ByVal value As Integer)
                m_AttachmentIndex = SelectIndex(m_Message.Attachments, value, 32013, "Invalid attachment index")
            End Set
        End Property

        Private Function Attachment() As MailAttachment
            Return Current(m_Message.Attachments, m_AttachmentIndex)
        End Function

        Public Property AttachmentName As String
            Get
                Return Attachment().Name
            End Get
            Set(ByVal value As String)
                Attachment().Name = value
            End Set
        End Property

        Public Property AttachmentPathName As String
            Get
                Return Attachment().PathName
            End Get
            Set(ByVal value As String)
                Attachment().PathName = value
            End Set
        End Property

        Public Property AttachmentPosition As Integer
            Get
                Return Attachment().Position
            End Get
            Set(ByVal value As Integer)
                Attachment().Position = value
            End Set
        End Property

        Public Property AttachmentType As Short
            Get
                Return Attachment().Type
            End Get
            Set(ByVal value As Short)
                Attachment().Type = value
            End Set
        End Property

        Public Sub AboutBox()
        End Sub

        Private Sub CheckSession()
            If SessionID = 0 Then Err.Raise(32053, "MAPIMessages", "Not logged on")
        End Sub

        ''' <summary>
        ''' Starts a new, empty message.
        ''' </summary>
        Public Sub Compose()
            CheckSession()
            m_Message = New MailMessage()
            m_RecipIndex = 0
            m_AttachmentIndex = 0
            MsgIndex = -1
        End Sub

        ''' <summary>
        ''' Files the message; one without a recipient address raises 32021.
        ''' </summary>
        Public Sub Send(Optional ByVal vDialog As Object = Nothing)
            ' vDialog is ignored, so no send dialog ever appears, unlike the control, which shows
            ' one when vDialog is True.
            CheckSession()
            If m_Message.Recipients.Count = 0 OrElse m_Message.Recipients.Any(Function(r) r.Address = "" AndAlso r.DisplayName = "") Then Err.Raise(32021, "MAPIMessages", "Unknown recipient")
            m_SentMessages.Add(m_Message)
            m_Message = New MailMessage()
            m_RecipIndex = 0
            m_AttachmentIndex = 0
        End Sub

        Public Sub Fetch()
            CheckSession()
        End Sub

        Public Sub Copy()
            ' Copy, Forward, Reply and ReplyAll only check the session in this stub and leave the
            ' message being composed unchanged, unlike the control, which copies the current
            ' message into the compose buffer.
            CheckSession()
        End Sub

        Public Sub Forward()
            CheckSession()
        End Sub

        Public Sub Reply()
            CheckSession()
        End Sub

        Public Sub ReplyAll()
            CheckSession()
        End Sub

        Public Sub ResolveName()
            CheckSession()
            ' An empty DisplayName gets the Address instead of a lookup in the address book as the
            ' control does, so no recipient is ever unknown or ambiguous here.
            If Recipient().DisplayName = "" Then Recipient().DisplayName = Recipient().Address
        End Sub

        Public Sub Save()
            CheckSession()
        End Sub

        Public Sub Delete(Optional ByVal vObj As Object = Nothing)
            ' vObj is ignored and nothing is deleted, unlike the control, which removes the
            ' current message, recipient or attachment as vObj picks.
            CheckSession()
        End Sub

        Public Sub Show(Optional ByVal vDetails As Object = Nothing)
            ' This stub shows no address book or details dialog, and vDetails is ignored.
            CheckSession()
        End Sub
    End Class

    Public Class MAPIMessagesClass
        Inherits MAPIMessages
    End Class

End Namespace
