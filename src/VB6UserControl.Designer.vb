Partial Class VB6UserControl
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Performs custom resource clean-up.</summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ReleaseHdc()
        ' dispose object in any case
        If Not m_MouseIcon Is Nothing Then
            m_MouseIcon.Dispose()
        End If
        ' clear AutoRedraw resources
        If AutoRedrawGraphics IsNot Nothing Then
            If AutoRedrawGraphics.Graphics IsNot Nothing Then
                AutoRedrawGraphics.Graphics.Dispose()
            End If
            AutoRedrawGraphics.Dispose()
            AutoRedrawGraphics = Nothing
        End If
        If AutoRedrawContext IsNot Nothing Then
            AutoRedrawContext.Dispose()
            AutoRedrawContext = Nothing
        End If

        ' Invoke UserControl_Terminate_VB6 only when events are enabled.
        If Not EventsAreDisabled() Then
            UserControl_Terminate_VB6()
        End If

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        ' reset all variables except for properties
        ResetVariables()

        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VB6UserControl
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Name = "VB6UserControl"
        Me.ResumeLayout(False)
    End Sub

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
