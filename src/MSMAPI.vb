Partial Public Class MSMAPI

    ''' <summary>
    ''' There is no member for 0, so an unset action matches neither sign-on nor sign-off.
    ''' </summary>
    Public Enum SessionActionConstants
        mapSignOn = 1
        mapSignOff = 2
    End Enum

    ''' <summary>
    ''' mapOrigList (0) names the sender, and 1 to 3 are the To, Cc and Bcc lists; the MailRecipient
    ''' stub starts each recipient at Type 1, the To list.
    ''' </summary>
    Public Enum RecipTypeConstants
        mapOrigList = 0
        mapToList = 1
        mapCcList = 2
        mapBccList = 3
    End Enum

    ''' <summary>
    ''' Actions run 1 to 15 without gaps; 0 is not an action.
    ''' </summary>
    Public Enum MessagesActionConstants
        mapFetch = 1
        mapSendDialog = 2
        mapSend = 3
        mapSave = 4
        mapCopy = 5
        mapCompose = 6
        mapReply = 7
        mapReplyAll = 8
        mapForward = 9
        mapDelete = 10
        mapShowAddressBook = 11
        mapShowRecipDetails = 12
        mapResolveName = 13
        mapDeleteRecip = 14
        mapDeleteAttachment = 15
    End Enum

    ''' <summary>
    ''' The MailAttachment stub starts Type at 0, so a new attachment is mapData unless its type is
    ''' set.
    ''' </summary>
    Public Enum AttachTypeConstants
        mapData = 0
        mapEOLE = 1
        mapSOLE = 2
    End Enum

    ''' <summary>
    ''' These start at 0, unlike the action enums. The Delete stub takes its argument as an Object
    ''' and ignores it, so none of these values changes what it does.
    ''' </summary>
    Public Enum DeleteConstants
        mapMessageDelete = 0
        mapRecipientDelete = 1
        mapAttachmentDelete = 2
    End Enum

    ''' <summary>
    ''' Codes &amp;H7D01 (32001) to &amp;H7D1A carry the same numbers as the matching MAPIErrors
    ''' members. Above that the sets diverge: &amp;H7D32 is mpeLogonFailure here but mapSessionExist
    ''' there, so do not map between them by number alone.
    ''' </summary>
    Public Enum ErrorConstants
        ''' <summary>
        ''' The first six codes are the runtime's own error numbers, well below &amp;H7D00. The
        ''' MSComm stub raises 380, mpeInvalidPropertyValue, for a Settings string of the wrong
        ''' form.
        ''' </summary>
        mpeOutOfMemory = 7
        mpeErrorLoadingMAPI = 48
        mpeInvalidPropertyValue = 380
        mpeInvalidPropertyArrayIndex = 381
        mpeSetNotSupported = 383
        mpeGetNotSupported = 394
        mpeUserCancelled = &H7D01
        mpeUnspecifiedFailure = &H7D02
        mpeLoginFailed = &H7D03
        mpeDiskFull = &H7D04
        mpeInsufficientMemory = &H7D05
        mpeAccessDenied = &H7D06
        mpeMAPIFailure = &H7D07
        mpeTooManySessions = &H7D08
        mpeTooManyFiles = &H7D09
        mpeTooManyRecipients = &H7D0A
        mpeAttachmentNotFound = &H7D0B
        mpeFailedOpeningAttachment = &H7D0C
        mpeFailedWritingAttachment = &H7D0D
        mpeUnknownRecipient = &H7D0E
        mpeInvalidRecipientType = &H7D0F
        mpeNoMessages = &H7D10
        mpeInvalidMessage = &H7D11
        mpeTextTooLarge = &H7D12
        mpeInvalidSession = &H7D13
        mpeTypeNotSupported = &H7D14
        mpeAmbiguousRecipient = &H7D15
        mpeMessageInUse = &H7D16
        mpeNetworkFailure = &H7D17
        mpeInvalidEditFields = &H7D18
        mpeInvalidRecipients = &H7D19
        mpeNotSupported = &H7D1A
        ''' <summary>
        ''' &amp;H7D1B has no MAPIErrors counterpart, and neither enum has a member from &amp;H7D1C
        ''' to &amp;H7D2F.
        ''' </summary>
        mpeUserAbortedAction = &H7D1B
        ''' <summary>
        ''' &amp;H7D30 has no MAPIErrors counterpart, and neither enum has a member for &amp;H7D31.
        ''' </summary>
        mpeMAPIMissing = &H7D30
        mpeLogonFailure = &H7D32
        mpePropertyIsReadOnly = &H7D33
        mpeInvalidAction = &H7D34
        mpeNoValidSessionID = &H7D35
        mpeNoOriginator = &H7D36
        mpeActionNotValid = &H7D37
        mpeNoMessageList = &H7D38
        mpeNoRecipients = &H7D39
        mpeNoAttachments = &H7D3A
    End Enum

    ''' <summary>
    ''' mapSuccessSuccess, &amp;H7D00 (32000), is the success code rather than 0. No member of this
    ''' enum is 0.
    ''' </summary>
    Public Enum MAPIErrors
        mapSuccessSuccess = &H7D00
        mapUserAbort = &H7D01
        mapFailure = &H7D02
        mapLoginFail = &H7D03
        mapDiskFull = &H7D04
        mapInsufficientMem = &H7D05
        mapAccessDenied = &H7D06
        mapGeneralFailure = &H7D07
        mapTooManySessions = &H7D08
        mapTooManyFiles = &H7D09
        mapTooManyRecipients = &H7D0A
        mapAttachmentNotFound = &H7D0B
        mapAttachmentOpenFailure = &H7D0C
        mapAttachmentWriteFailure = &H7D0D
        mapUnknownRecipient = &H7D0E
        mapBadRecipType = &H7D0F
        mapNoMessages = &H7D10
        mapInvalidMessage = &H7D11
        mapTextTooLarge = &H7D12
        mapInvalidSession = &H7D13
        mapTypeNotSupported = &H7D14
        mapAmbiguousRecipient = &H7D15
        mapMessageInUse = &H7D16
        mapNetworkFailure = &H7D17
        mapInvalidEditFields = &H7D18
        mapInvalidRecips = &H7D19
        mapNotSupported = &H7D1A
        ''' <summary>
        ''' The MAPISession stub raises 32050, which is this &amp;H7D32, when SignOn is called while
        ''' a session is held and NewSession is False.
        ''' </summary>
        mapSessionExist = &H7D32
        mapInvalidBuffer = &H7D33
        mapInvalidReadBufferAction = &H7D34
        ''' <summary>
        ''' 32053, which is this &amp;H7D35, is what the stubs raise from SignOff and from every
        ''' MAPIMessages action when SessionID is 0.
        ''' </summary>
        mapNoSession = &H7D35
        mapInvalidRecipient = &H7D36
        mapInvalidComposeBufferAction = &H7D37
        mapControlFailure = &H7D38
        mapNoRecipients = &H7D39
        mapNoAttachment = &H7D3A
    End Enum

End Class
