<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UDPTest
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
        Me.lblReply = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblReply
        '
        Me.lblReply.AutoSize = True
        Me.lblReply.Location = New System.Drawing.Point(12, 12)
        Me.lblReply.Name = "lblReply"
        Me.lblReply.Size = New System.Drawing.Size(0, 13)
        Me.lblReply.TabIndex = 0
        '
        'UDPTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 262)
        Me.Controls.Add(Me.lblReply)
        Me.Name = "UDPTest"
        Me.Text = "UDPTest"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblReply As Label

End Class
