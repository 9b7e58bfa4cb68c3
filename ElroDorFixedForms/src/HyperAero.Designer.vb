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
        t1 = New System.Windows.Forms.Timer(components)
        tsh = New System.Windows.Forms.Timer(components)
        tend = New System.Windows.Forms.Timer(components)
        tendf = New System.Windows.Forms.Timer(components)
        tn = New System.Windows.Forms.Timer(components)
        tG = New System.Windows.Forms.Timer(components)
        Me.SuspendLayout()
        '
        't1
        '
        t1.Enabled = True
        t1.Interval = 25
        '
        'tsh
        '
        tsh.Enabled = True
        tsh.Interval = 5
        '
        'tend
        '
        tend.Interval = 3000
        '
        'tendf
        '
        tendf.Interval = 6000
        '
        'tn
        '
        tn.Enabled = True
        tn.Interval = 1
        '
        'tG
        '
        tG.Interval = 200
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
    Friend WithEvents t1 As System.Windows.Forms.Timer
    Friend WithEvents tsh As System.Windows.Forms.Timer
    Friend WithEvents tend As System.Windows.Forms.Timer
    Friend WithEvents tendf As System.Windows.Forms.Timer
    Friend WithEvents tn As System.Windows.Forms.Timer
    Friend WithEvents tG As System.Windows.Forms.Timer

End Class
