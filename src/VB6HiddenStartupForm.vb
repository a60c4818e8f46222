''' <summary>
''' Implements a hidden form to use as the startup form for
''' legacy-style procedures.
''' </summary>
Friend Class VB6HiddenStartupForm
    ''' <summary>
    ''' Instance is set once and not cleared in this class, so any later Run returns False.
    ''' </summary>
    Private Shared Instance As VB6HiddenStartupForm
    Private Shared MainMethod As Reflection.MethodBase
    Private Shared MainArguments() As Object

    Friend Shared Function Run(ByVal ParamArray arguments() As String) As Boolean
        If Instance IsNot Nothing Then Return False

        MainArguments = arguments
        'Remember this form is running as the Sub Main procedure
        MainMethod = Reflection.Assembly.GetEntryAssembly.EntryPoint
        Instance = New VB6HiddenStartupForm
        ' RunningLoops is raised before the blocking Application.Run and lowered after it returns,
        ' when the form closes.
        VB6Form.RunningLoops += 1
        Application.Run(Instance)
        VB6Form.RunningLoops -= 1
        Return True
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' Moves the form off-screen by its own width so it stays out of view until OnActivated
        ' hides it.
        Me.Left = 0 - Me.Width
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        Me.Hide()
        If MainMethod.GetParameters.Length = 0 Then
            MainMethod.Invoke(Nothing, Nothing)
        Else
            ' A Main that takes a parameter receives the whole argument array as its single
            ' argument.
            MainMethod.Invoke(Nothing, New Object() {MainArguments})
        End If
        If VB6Methods.Forms6.Count <= 1 Then Me.Close()
    End Sub

    Public Shared Sub NotifyFormClosed(ByVal form As Form)
        ' The timer defers the close check, so Forms6 is read again later rather than while the
        ' notifying form is closing.
        If Instance IsNot Nothing AndAlso VB6Methods.Forms6.Count <= 2 Then
            Instance.Timer1.Enabled = True
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Timer1.Enabled = False
        If VB6Methods.Forms6.Count <= 1 Then Me.Close()
    End Sub

End Class
