Partial Class VB6Form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ReleaseHdc()
        m_MouseIcon?.Dispose()

        If AutoRedrawGraphics IsNot Nothing Then
            AutoRedrawGraphics.Graphics?.Dispose()
            AutoRedrawGraphics.Dispose()
            AutoRedrawGraphics = Nothing
        End If
        If AutoRedrawContext IsNot Nothing Then
            AutoRedrawContext.Dispose()
            AutoRedrawContext = Nothing
        End If

        If VB6Methods.Forms6 IsNot Nothing AndAlso VB6Methods.Forms6.LoadedForms.Contains(Me) Then
            VB6Methods.Forms6.LoadedForms.Remove(Me)
        End If
        If Not EventsAreDisabled() Then
            Form_Terminate_VB6()
        End If

        If disposing AndAlso (components IsNot Nothing) Then
            ContextMenuStrip = Nothing
            components.Dispose()
        End If
        MyBase.Dispose(disposing)

        ResetVariables()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'VB6Form
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ClientSize = New System.Drawing.Size(485, 308)
        Me.Name = "VB6Form"
        Me.ResumeLayout(False)

    End Sub

End Class
