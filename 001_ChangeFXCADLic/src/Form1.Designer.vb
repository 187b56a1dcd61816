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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TrialButton = New System.Windows.Forms.Button()
        Me.SNButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TrialLblCurrent = New System.Windows.Forms.Label()
        Me.SNLblCurrent = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(579, 352)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(94, 29)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TrialButton
        '
        Me.TrialButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TrialButton.Location = New System.Drawing.Point(87, 159)
        Me.TrialButton.Name = "TrialButton"
        Me.TrialButton.Size = New System.Drawing.Size(107, 48)
        Me.TrialButton.TabIndex = 1
        Me.TrialButton.Text = "Trial"
        Me.TrialButton.UseVisualStyleBackColor = True
        '
        'SNButton
        '
        Me.SNButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SNButton.Location = New System.Drawing.Point(456, 159)
        Me.SNButton.Name = "SNButton"
        Me.SNButton.Size = New System.Drawing.Size(107, 48)
        Me.SNButton.TabIndex = 2
        Me.SNButton.Text = "Serial Number"
        Me.SNButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(204, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(247, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Choose your F/X CAD License Type"
        '
        'TrialLblCurrent
        '
        Me.TrialLblCurrent.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.TrialLblCurrent.AutoSize = True
        Me.TrialLblCurrent.BackColor = System.Drawing.Color.Transparent
        Me.TrialLblCurrent.Location = New System.Drawing.Point(70, 136)
        Me.TrialLblCurrent.Name = "TrialLblCurrent"
        Me.TrialLblCurrent.Size = New System.Drawing.Size(148, 18)
        Me.TrialLblCurrent.TabIndex = 4
        Me.TrialLblCurrent.Text = "Current License Type"
        Me.TrialLblCurrent.Visible = False
        '
        'SNLblCurrent
        '
        Me.SNLblCurrent.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.SNLblCurrent.AutoSize = True
        Me.SNLblCurrent.BackColor = System.Drawing.Color.Transparent
        Me.SNLblCurrent.Location = New System.Drawing.Point(440, 136)
        Me.SNLblCurrent.Name = "SNLblCurrent"
        Me.SNLblCurrent.Size = New System.Drawing.Size(148, 18)
        Me.SNLblCurrent.TabIndex = 5
        Me.SNLblCurrent.Text = "Current License Type"
        Me.SNLblCurrent.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 210)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(268, 18)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "- Requires an Autodesk Account Sign In"
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(12, 241)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(312, 18)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "- May show discounts not relevant to F/X CAD"
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(385, 210)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(284, 18)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "- Requires immediate Serial Number Entry"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Resources.background_22
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(685, 393)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SNLblCurrent)
        Me.Controls.Add(Me.TrialLblCurrent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SNButton)
        Me.Controls.Add(Me.TrialButton)
        Me.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Change F/X CAD License Type"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents TrialButton As Button
    Friend WithEvents SNButton As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents TrialLblCurrent As Label
    Friend WithEvents SNLblCurrent As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
End Class
