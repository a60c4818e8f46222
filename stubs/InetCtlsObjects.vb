' Stand-in for the Internet Transfer control (InetCtlsObjects), over System.Net: OpenURL fetches
' a URL and waits for it, Execute runs a request in the background and reports its progress
' with StateChanged, and GetChunk and GetHeader read the answer. HTTP and HTTPS only.
Imports System.IO
Imports System.Net
Imports System.Threading

Namespace InetCtlsObjects

    Public Enum AccessConstants
        icUseDefault = 0
        icDirect = 1
        icNamedProxy = 2
    End Enum

    Public Enum ProtocolConstants
        icUnknown = 0
        icDefault = 1
        icFTP = 2
        icReserved = 3
        icHTTP = 4
        icHTTPS = 5
    End Enum

    Public Enum DataTypeConstants
        icString = 0
        icByteArray = 1
    End Enum

    Public Enum StateConstants
        icNone = 0
        icHostResolvingHost = 1
        icHostResolved = 2
        icConnecting = 3
        icConnected = 4
        icRequesting = 5
        icRequestSent = 6
        icReceivingResponse = 7
        icResponseReceived = 8
        icDisconnecting = 9
        icDisconnected = 10
        icError = 11
        icResponseCompleted = 12
    End Enum

    Public Class Inet
        Private m_Body As Byte() = {}
        Private m_Position As Integer
        Private m_Headers As WebHeaderCollection
        Private m_StatusLine As String = ""
        Private m_Executing As Boolean

        Public Event StateChanged(ByVal State As Short)

        Public Property AccessType As AccessConstants = AccessConstants.icUseDefault
        Public Property Document As String = ""
        Public Property Password As String = ""
        Public Property UserName As String = ""
        ''' <summary>
        ''' Protocol, RemoteHost, RemotePort and Document are kept but never read here, and setting
        ''' URL leaves them unchanged; requests go to URL alone. In the control, setting URL updates
        ''' these parts.
        ''' </summary>
        Public Property Protocol As ProtocolConstants = ProtocolConstants.icDefault
        Public Property Proxy As String = ""
        Public Property RemoteHost As String = ""
        Public Property RemotePort As Short = 80
        Public Property RequestTimeout As Integer = 60
        Public Property URL As String = ""
        Public ReadOnly Property ResponseCode As Integer
        Public ReadOnly Property ResponseInfo As String = ""

        ''' <summary>
        ''' Always 0 in this stub, unlike the Internet Transfer control, which returns the handle of
        ''' its underlying Internet session.
        ''' </summary>
        Public ReadOnly Property hInternet As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property StillExecuting As Boolean
            Get
                Return m_Executing
            End Get
        End Property

        Private Function ResolveUrl(ByVal value As Object) As String
            Dim text As String = If(TypeOf value Is String, CStr(value), URL)
            If String.IsNullOrEmpty(text) Then Err.Raise(35752, "Inet", "URL is malformed")
            If Not text.Contains("://") Then text = "http://" & text
            URL = text
            Return text
        End Function

        ''' <summary>
        ''' Sends the request and keeps the whole answer; a failure to reach the host raises 35754.
        ''' </summary>
        Private Sub Transfer(ByVal requestUrl As String, ByVal operation As String, ByVal inputData As String, ByVal inputHeaders As String)
            Dim request As HttpWebRequest = CType(WebRequest.Create(requestUrl), HttpWebRequest)
            request.Method = operation
            request.Timeout = RequestTimeout * 1000
            If AccessType = AccessConstants.icDirect Then request.Proxy = Nothing
            If AccessType = AccessConstants.icNamedProxy AndAlso Proxy <> "" Then request.Proxy = New WebProxy(Proxy)
            If UserName <> "" Then request.Credentials = New NetworkCredential(UserName, Password)
            For Each line As String In If(inputHeaders, "").Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim pos As Integer = line.IndexOf(":"c)
                If pos > 0 Then request.Headers(line.Substring(0, pos).Trim()) = line.Substring(pos + 1).Trim()
            Next
            If Not String.IsNullOrEmpty(inputData) Then
                Dim bytes() As Byte = Text.Encoding.Default.GetBytes(inputData)
                request.ContentLength = bytes.Length
                Using stream As Stream = request.GetRequestStream()
                    stream.Write(bytes, 0, bytes.Length)
                End Using
            End If
            Dim response As HttpWebResponse
            Try
                response = CType(request.GetResponse(), HttpWebResponse)
            Catch ex As WebException When TypeOf ex.Response Is HttpWebResponse
                response = CType(ex.Response, HttpWebResponse)
            Catch ex As WebException
                Err.Raise(35754, "Inet", "Cannot connect: " & ex.Message)
                Return
            End Try
            Using response
                _ResponseCode = CInt(response.StatusCode)
                _ResponseInfo = response.StatusDescription
                m_Headers = response.Headers
                m_StatusLine = String.Format("HTTP/{0} {1} {2}", response.ProtocolVersion, CInt(response.StatusCode), response.StatusDescription)
                Using stream As Stream = response.GetResponseStream(), buffer As New MemoryStream()
                    stream.CopyTo(buffer)
                    m_Body = buffer.ToArray()
                End Using
            End Using
            m_Position = 0
        End Sub

        Private Function Convert(ByVal bytes() As Byte, ByVal dataType As DataTypeConstants) As Object
            If dataType = DataTypeConstants.icByteArray Then Return bytes
            Return Text.Encoding.Default.GetString(bytes)
        End Function

        ''' <summary>
        ''' Fetches a URL and returns its whole body.
        ''' </summary>
        Public Function OpenURL(Optional ByVal URL As Object = Nothing, Optional ByVal DataType As DataTypeConstants = DataTypeConstants.icString) As Object
            If m_Executing Then Err.Raise(35764, "Inet", "Still executing last request")
            Transfer(ResolveUrl(URL), "GET", Nothing, Nothing)
            m_Position = m_Body.Length
            Return Convert(m_Body, DataType)
        End Function

        ''' <summary>
        ''' Runs a request (GET, HEAD, POST or PUT) in the background; StateChanged reports its
        ''' progress up to icResponseCompleted, or icError.
        ''' </summary>
        Public Sub Execute(Optional ByVal URL As Object = Nothing, Optional ByVal Operation As Object = Nothing, Optional ByVal InputData As Object = Nothing, Optional ByVal InputHdrs As Object = Nothing)
            If m_Executing Then Err.Raise(35764, "Inet", "Still executing last request")
            Dim requestUrl As String = ResolveUrl(URL)
            ' Any verb is sent unchanged as an HTTP method. The control also takes FTP commands
            ' such as CD or DIR, which this stub does not run.
            Dim verb As String = If(TypeOf Operation Is String AndAlso CStr(Operation) <> "", CStr(Operation).ToUpperInvariant(), "GET")
            m_Executing = True
            Dim context As SynchronizationContext = SynchronizationContext.Current
            Dim report As Action(Of StateConstants) = Sub(state)
                                                          If context Is Nothing Then
                                                              RaiseEvent StateChanged(CShort(state))
                                                          Else
                                                              context.Send(Sub(s) RaiseEvent StateChanged(CShort(state)), Nothing)
                                                          End If
                                                      End Sub
            Dim worker As New Thread(Sub()
                                         Try
                                             ' Only these four states are reported. The control
                                             ' also passes through host resolution, icConnected,
                                             ' icRequestSent and icDisconnected.
                                             report(StateConstants.icConnecting)
                                             report(StateConstants.icRequesting)
                                             Transfer(requestUrl, verb, TryCast(InputData, String), TryCast(InputHdrs, String))
                                             report(StateConstants.icResponseReceived)
                                             m_Executing = False
                                             report(StateConstants.icResponseCompleted)
                                         Catch ex As Exception
                                             m_Executing = False
                                             _ResponseInfo = ex.Message
                                             report(StateConstants.icError)
                                         End Try
                                     End Sub)
            worker.IsBackground = True
            worker.Start()
        End Sub

        ''' <summary>
        ''' This only clears the busy flag, so the background request runs on and may still raise
        ''' StateChanged. The control's Cancel closes the connection.
        ''' </summary>
        Public Sub Cancel()
            m_Executing = False
        End Sub

        ''' <summary>
        ''' The next part of the answer, at most Size bytes; "" (or an empty array) at its end.
        ''' </summary>
        Public Function GetChunk(ByVal Size As Integer, Optional ByVal DataType As DataTypeConstants = DataTypeConstants.icString) As Object
            Dim count As Integer = Math.Max(0, Math.Min(Size, m_Body.Length - m_Position))
            Dim chunk(count - 1) As Byte
            Array.Copy(m_Body, m_Position, chunk, 0, count)
            m_Position += count
            Return Convert(chunk, DataType)
        End Function

        ''' <summary>
        ''' One header of the answer, or all of them, status line first, without a name.
        ''' </summary>
        Public Function GetHeader(Optional ByVal HdrName As Object = Nothing) As String
            If m_Headers Is Nothing Then Return ""
            If TypeOf HdrName Is String AndAlso CStr(HdrName) <> "" Then Return If(m_Headers(CStr(HdrName)), "")
            Dim all As New Text.StringBuilder(m_StatusLine & vbCrLf)
            For Each name As String In m_Headers.AllKeys
                all.Append(name).Append(": ").Append(m_Headers(name)).Append(vbCrLf)
            Next
            Return all.ToString()
        End Function
    End Class

    Public Class InetClass
        Inherits Inet
    End Class

End Namespace
