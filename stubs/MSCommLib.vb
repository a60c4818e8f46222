' Stand-in for the serial port control (MSCommLib). A serial port is a device this machine
' lacks: the control keeps its settings, checks them as the control does, and takes what is
' written to Output into OutBufferCount; nothing is sent and nothing arrives.
Namespace MSCommLib

    Public Enum HandshakeConstants
        comNone = 0
        comXOnXoff = 1
        comRTS = 2
        comRTSXOnXOff = 3
    End Enum

    Public Enum InputModeConstants
        comInputModeText = 0
        comInputModeBinary = 1
    End Enum

    Public Class MSComm
        Private m_Settings As String = "9600,n,8,1"
        Private m_PortOpen As Boolean
        Private m_CommPort As Short = 1

        ''' <summary>
        ''' This stub never raises OnComm, unlike the control, which raises it when communication
        ''' events or errors occur.
        ''' </summary>
        Public Event OnComm()

        Public Property DTREnable As Boolean = True
        Public Property EOFEnable As Boolean
        Public Property NullDiscard As Boolean
        Public Property RTSEnable As Boolean
        Public Property Break As Boolean
        ''' <summary>
        ''' CDHolding, CTSHolding and DSRHolding are plain settable values that stay False here,
        ''' while the control makes them read-only at run time and has them follow the modem lines.
        ''' </summary>
        Public Property CDHolding As Boolean
        Public Property CTSHolding As Boolean
        Public Property DSRHolding As Boolean
        Public Property Handshaking As HandshakeConstants = HandshakeConstants.comNone
        Public Property InBufferSize As Short = 1024
        Public Property InputLen As Short
        Public Property InputMode As InputModeConstants = InputModeConstants.comInputModeText
        Public Property OutBufferSize As Short = 512
        Public Property ParityReplace As String = "?"
        Public Property RThreshold As Short
        Public Property SThreshold As Short
        Public Property CommEvent As Short
        Public Property CommID As Integer
        Public Property InBufferCount As Short
        Public Property OutBufferCount As Short
        Public Property CDTimeout As Integer
        Public Property CTSTimeout As Integer
        Public Property DSRTimeout As Integer
        Public Property Interval As Integer = 1000

        Public Property CommPort As Short
            Get
                Return m_CommPort
            End Get
            Set(ByVal value As Short)
                If m_PortOpen Then Err.Raise(8005, "MSComm", "Port already open")
                If value < 1 Then Err.Raise(8002, "MSComm", "Invalid port number")
                m_CommPort = value
            End Set
        End Property

        ''' <summary>
        ''' "baud,parity,data bits,stop bits", such as "9600,n,8,1"; any other form raises 380.
        ''' </summary>
        Public Property Settings As String
            Get
                Return m_Settings
            End Get
            Set(ByVal value As String)
                If Not Text.RegularExpressions.Regex.IsMatch(If(value, ""), "^\d+,[nNoOeEmMsS],[4-8],(1|1\.5|2)$") Then Err.Raise(380, "MSComm", "Invalid property value")
                m_Settings = value
            End Set
        End Property

        Public Property PortOpen As Boolean
            Get
                Return m_PortOpen
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso m_PortOpen Then Err.Raise(8005, "MSComm", "Port already open")
                m_PortOpen = value
                CommID = If(value, m_CommPort, -1)
                If Not value Then
                    InBufferCount = 0
                    OutBufferCount = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing arrives here, so the input is always empty.
        ''' </summary>
        Public Property Input As Object
            Get
                If Not m_PortOpen Then Err.Raise(8018, "MSComm", "Operation valid only when the port is open")
                Return If(InputMode = InputModeConstants.comInputModeBinary, CObj(New Byte() {}), "")
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        ''' <summary>
        ''' Writing needs an open port; what is written is counted in OutBufferCount.
        ''' </summary>
        Public Property Output As Object
            Get
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If Not m_PortOpen Then Err.Raise(8018, "MSComm", "Operation valid only when the port is open")
                Dim length As Integer = If(TypeOf value Is Byte(), CType(value, Byte()).Length, CStr(value).Length)
                OutBufferCount = CShort(Math.Min(OutBufferCount + length, Short.MaxValue))
            End Set
        End Property

        ''' <summary>
        ''' This stub has an empty body; the control's AboutBox shows its About dialog.
        ''' </summary>
        Public Sub AboutBox()
        End Sub
    End Class

    Public Class MSCommClass
        Inherits MSComm
    End Class

End Namespace
