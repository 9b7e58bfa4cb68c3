<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HyperAero
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        FadeInTimer = New System.Windows.Forms.Timer(components)
        SlideInTimer = New System.Windows.Forms.Timer(components)
        EndTimer = New System.Windows.Forms.Timer(components)
        EndFadeTimer = New System.Windows.Forms.Timer(components)
        IntervalTimer = New System.Windows.Forms.Timer(components)
        TurnGradientTimer = New System.Windows.Forms.Timer(components)
        Me.SuspendLayout()
        '
        'FadeInTimer
        '
        FadeInTimer.Enabled = True
        FadeInTimer.Interval = 25
        '
        'SlideInTimer
        '
        SlideInTimer.Enabled = True
        SlideInTimer.Interval = 5
        '
        'EndTimer
        '
        EndTimer.Interval = 3000
        '
        'EndFadeTimer
        '
        EndFadeTimer.Interval = 6000
        '
        'IntervalTimer
        '
        IntervalTimer.Enabled = True
        IntervalTimer.Interval = 1
        '
        'TurnGradientTimer
        '
        TurnGradientTimer.Interval = 200
        '
        'HyperAero
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "HyperAero"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HyperAero Form"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FadeInTimer As System.Windows.Forms.Timer
    Friend WithEvents SlideInTimer As System.Windows.Forms.Timer
    Friend WithEvents EndTimer As System.Windows.Forms.Timer
    Friend WithEvents EndFadeTimer As System.Windows.Forms.Timer
    Friend WithEvents IntervalTimer As System.Windows.Forms.Timer
    Friend WithEvents TurnGradientTimer As System.Windows.Forms.Timer

End Class
