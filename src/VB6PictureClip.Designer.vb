<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VB6PictureClip
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
      Me.picSource = New System.Windows.Forms.PictureBox()
      CType(Me.picSource, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'picSource
      '
      Me.picSource.Location = New System.Drawing.Point(0, 0)
      Me.picSource.Margin = New System.Windows.Forms.Padding(0)
      Me.picSource.Name = "picSource"
      Me.picSource.Size = New System.Drawing.Size(128, 128)
      Me.picSource.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
      Me.picSource.TabIndex = 0
      Me.picSource.TabStop = False
      '
      'VB6PictureClip
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.picSource)
      Me.Name = "VB6PictureClip"
      Me.Size = New System.Drawing.Size(159, 145)
      CType(Me.picSource, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub
    Friend WithEvents picSource As System.Windows.Forms.PictureBox

  End Class
