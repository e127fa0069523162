<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Private WithEvents bt_listen As System.Windows.Forms.Button
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents bt_end As System.Windows.Forms.Button
    Private WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Private WithEvents sb_status As System.Windows.Forms.ToolStripStatusLabel
    Private WithEvents tb_receive As System.Windows.Forms.TextBox
    Private WithEvents tb_port As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bt_listen = New System.Windows.Forms.Button()
        Me.label4 = New System.Windows.Forms.Label()
        Me.label2 = New System.Windows.Forms.Label()
        Me.bt_end = New System.Windows.Forms.Button()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.sb_status = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tb_receive = New System.Windows.Forms.TextBox()
        Me.tb_port = New System.Windows.Forms.TextBox()
        Me.statusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_listen
        '
        Me.bt_listen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_listen.Location = New System.Drawing.Point(306, 19)
        Me.bt_listen.Name = "bt_listen"
        Me.bt_listen.Size = New System.Drawing.Size(85, 25)
        Me.bt_listen.TabIndex = 20
        Me.bt_listen.Text = "Listen"
        Me.bt_listen.UseVisualStyleBackColor = True
        '
        'label4
        '
        Me.label4.AutoSize = True
        Me.label4.Location = New System.Drawing.Point(12, 31)
        Me.label4.Name = "label4"
        Me.label4.Size = New System.Drawing.Size(71, 13)
        Me.label4.TabIndex = 19
        Me.label4.Text = "Receive Text"
        '
        'label2
        '
        Me.label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.label2.AutoSize = True
        Me.label2.Location = New System.Drawing.Point(244, 3)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(29, 13)
        Me.label2.TabIndex = 18
        Me.label2.Text = "Port:"
        '
        'bt_end
        '
        Me.bt_end.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_end.Location = New System.Drawing.Point(306, 274)
        Me.bt_end.Name = "bt_end"
        Me.bt_end.Size = New System.Drawing.Size(85, 25)
        Me.bt_end.TabIndex = 17
        Me.bt_end.Text = "End"
        Me.bt_end.UseVisualStyleBackColor = True
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sb_status})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 302)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(403, 22)
        Me.statusStrip1.TabIndex = 16
        Me.statusStrip1.Text = "statusStrip1"
        '
        'sb_status
        '
        Me.sb_status.Name = "sb_status"
        Me.sb_status.Size = New System.Drawing.Size(76, 17)
        Me.sb_status.Text = "not connected"
        '
        'tb_receive
        '
        Me.tb_receive.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_receive.Location = New System.Drawing.Point(14, 47)
        Me.tb_receive.Multiline = True
        Me.tb_receive.Name = "tb_receive"
        Me.tb_receive.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tb_receive.Size = New System.Drawing.Size(286, 252)
        Me.tb_receive.TabIndex = 15
        '
        'tb_port
        '
        Me.tb_port.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_port.Location = New System.Drawing.Point(247, 19)
        Me.tb_port.Name = "tb_port"
        Me.tb_port.Size = New System.Drawing.Size(53, 20)
        Me.tb_port.TabIndex = 14
        Me.tb_port.Text = "8000"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(403, 324)
        Me.Controls.Add(Me.bt_listen)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.bt_end)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.tb_receive)
        Me.Controls.Add(Me.tb_port)
        Me.Name = "Form1"
        Me.Text = "TCP Server for multiple Clients"
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
