#If Not GENMODE Then
''' <summary>
''' Provides properties for determining the current status of a page when you holded with asynchronous operations.
''' </summary>
<VB6Object("VBRUN.AsyncProperty_VB5", DefaultMember:="Value")>
Public Class VB6AsyncProperty_VB5

    ''' <summary>
    ''' All values are fixed here and exposed read-only, so a handler can only swap the whole
    ''' object, not edit it.
    ''' </summary>
    Friend Sub New(asyncType As VBRUN.AsyncTypeConstants, propertyName As String, value As Object)
        m_AsyncType = asyncType
        m_PropertyName = propertyName
        m_Value = value
    End Sub

    Public ReadOnly Property AsyncType() As VBRUN.AsyncTypeConstants
        Get
            Return m_AsyncType
        End Get
    End Property
    Dim m_AsyncType As VBRUN.AsyncTypeConstants

    Public ReadOnly Property PropertyName() As String
        Get
            Return m_PropertyName
        End Get
    End Property
    Dim m_PropertyName As String

    Public ReadOnly Property Value() As Object
        Get
            Return m_Value
        End Get
    End Property
    Dim m_Value As Object

End Class ' (VB6AsyncProperty_VB5) Provides information on the state of asynchronous data requests.
#End If

#If Not GENMODE Then
''' <summary>
''' Provides properties for determining the current status of a page when you holded with asynchronous operations.
''' </summary>
<VB6Object("VBRUN.AsyncProperty", DefaultMember:="Value")>
Public Class VB6AsyncProperty
    Inherits VB6AsyncProperty_VB5

    ''' <summary>
    ''' Target is held only here. BytesMax and BytesRead treat it as a file path.
    ''' </summary>
    Friend Sub New(target As String, asyncType As VBRUN.AsyncTypeConstants, propertyName As String, value As Object)
        MyBase.New(asyncType, propertyName, value)
        m_Target = target
    End Sub

    ''' <summary>
    ''' Reads the entire file at Target on every call just to take its length, so a 5000-byte file
    ''' returns 5000 after loading all 5000 bytes. If no file exists at that path, the result is 0.
    ''' </summary>
    Public ReadOnly Property BytesMax() As Integer '   (Long) Returns zero unless AsyncType is set to vbAsyncTypeFile. When AsyncType is set to vbAsyncTypeFile, it returns the number of total bytes to be read.
        Get
            If IO.File.Exists(Target) Then
                Return IO.File.ReadAllBytes(Target).Length
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Every read is reported as already complete: BytesRead always equals BytesMax, for example
    ''' 5000 of 5000.
    ''' </summary>
    Public ReadOnly Property BytesRead() As Integer ' (Long) Returns zero unless AsyncType is set to vbAsyncTypeFile. When AsyncType is set to vbAsyncTypeFile, it returns the number of bytes read so far.
        Get
            Return BytesMax
        End Get
    End Property

    Public ReadOnly Property Status() As String ' Returns whatever is specified by the HTTP header. For instance, for an HTTP connection, Microsoft Internet Information Server returns HTTP 1.0 200 OK if the clien twere successful or HTTP 1.0 400 Bad Request if the method applied was incorrect.
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property StatusCode() As VBRUN.AsyncStatusCodeConstants ' (AsyncStatusCodeConstants) 	Returns the status of the asynchronous operation.
        Get
            ' Nothing counts as a failed read. Any other Value, of any type, reports a finished
            ' synchronous operation.
            If Value Is Nothing Then
                Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeError
            Else
                Return VBRUN.AsyncStatusCodeConstants.vbAsyncStatusCodeEndSyncOperation
            End If
        End Get
    End Property

    Public ReadOnly Property Target() As String ' Provides a unique identifier for the requested data
        Get
            Return m_Target
        End Get
    End Property
    Dim m_Target As String

End Class ' (VB6AsyncProperty) Provides information on the state of asynchronous data requests.
#End If

#If Not GENMODE Then
''' <summary>
''' The Hyperlink object doesn’t expose any properties, but does provide methods that allow a developer to navigate through a list of Internet sites visited,
''' and to follow a specified hyperlink.
''' </summary>
<VB6Object("VBRUN.Hyperlink")>
Public Class VB6Hyperlink

    Public Sub GoBack()
        ' Navigates to the previous item in the History folder.
    End Sub

    Public Sub GoForward()
        ' Navigates to the next item in the History folder.
    End Sub

    Public Sub NavigateTo( _
       target As String, _
       Optional location As String = "",
       Optional frameName As String = "")
        ' Jumps to the document or page specified by target, location, and frameName.
    End Sub

End Class ' The Hyperlink object does not expose properties. Instead, it exposes methods that allow the developer to navigate through a list of Internet sites visited and jump to a specified link.
#End If
