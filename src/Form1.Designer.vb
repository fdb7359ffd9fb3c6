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
        Me.test = New System.Windows.Forms.Button()
        Me.L1 = New System.Windows.Forms.Label()
        Me.L2 = New System.Windows.Forms.Label()
        Me.L3 = New System.Windows.Forms.Label()
        Me.L4 = New System.Windows.Forms.Label()
        Me.L5 = New System.Windows.Forms.Label()
        Me.T1 = New System.Windows.Forms.TextBox()
        Me.T2 = New System.Windows.Forms.TextBox()
        Me.T3 = New System.Windows.Forms.TextBox()
        Me.T4 = New System.Windows.Forms.TextBox()
        Me.T5 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'test
        '
        Me.test.Location = New System.Drawing.Point(312, 150)
        Me.test.Name = "test"
        Me.test.Size = New System.Drawing.Size(165, 30)
        Me.test.TabIndex = 4
        Me.test.Text = "Connect"
        Me.test.UseVisualStyleBackColor = True
        '
        'L1
        '
        Me.L1.AutoSize = True
        Me.L1.Location = New System.Drawing.Point(12, 9)
        Me.L1.Name = "L1"
        Me.L1.Size = New System.Drawing.Size(72, 13)
        Me.L1.TabIndex = 6
        Me.L1.Text = "Server-Name:"
        '
        'L2
        '
        Me.L2.AutoSize = True
        Me.L2.Location = New System.Drawing.Point(12, 35)
        Me.L2.Name = "L2"
        Me.L2.Size = New System.Drawing.Size(94, 13)
        Me.L2.TabIndex = 8
        Me.L2.Text = "Datenbank-Name:"
        '
        'L3
        '
        Me.L3.AutoSize = True
        Me.L3.Location = New System.Drawing.Point(12, 61)
        Me.L3.Name = "L3"
        Me.L3.Size = New System.Drawing.Size(88, 13)
        Me.L3.TabIndex = 12
        Me.L3.Text = "Datenbank-User:"
        '
        'L4
        '
        Me.L4.AutoSize = True
        Me.L4.Location = New System.Drawing.Point(12, 87)
        Me.L4.Name = "L4"
        Me.L4.Size = New System.Drawing.Size(78, 13)
        Me.L4.TabIndex = 14
        Me.L4.Text = "User-Passwort:"
        '
        'L5
        '
        Me.L5.AutoSize = True
        Me.L5.Location = New System.Drawing.Point(12, 113)
        Me.L5.Name = "L5"
        Me.L5.Size = New System.Drawing.Size(101, 13)
        Me.L5.TabIndex = 10
        Me.L5.Text = "Datenbank-Tabelle:"
        '
        'T1
        '
        Me.T1.Location = New System.Drawing.Point(117, 6)
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(360, 20)
        Me.T1.TabIndex = 5
        Me.T1.Text = "192.168.15.103"
        '
        'T2
        '
        Me.T2.Location = New System.Drawing.Point(117, 32)
        Me.T2.Name = "T2"
        Me.T2.Size = New System.Drawing.Size(360, 20)
        Me.T2.TabIndex = 7
        Me.T2.Text = "sampledb"
        '
        'T3
        '
        Me.T3.Location = New System.Drawing.Point(117, 58)
        Me.T3.Name = "T3"
        Me.T3.Size = New System.Drawing.Size(360, 20)
        Me.T3.TabIndex = 11
        Me.T3.Text = "root"
        '
        'T4
        '
        Me.T4.Location = New System.Drawing.Point(117, 84)
        Me.T4.Name = "T4"
        Me.T4.Size = New System.Drawing.Size(360, 20)
        Me.T4.TabIndex = 13
        Me.T4.Text = "YOUR_PASSWORD"
        '
        'T5
        '
        Me.T5.Location = New System.Drawing.Point(117, 110)
        Me.T5.Name = "T5"
        Me.T5.Size = New System.Drawing.Size(360, 20)
        Me.T5.TabIndex = 9
        Me.T5.Text = "adressen"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 198)
        Me.Controls.Add(Me.L4)
        Me.Controls.Add(Me.T4)
        Me.Controls.Add(Me.L3)
        Me.Controls.Add(Me.T3)
        Me.Controls.Add(Me.L5)
        Me.Controls.Add(Me.T5)
        Me.Controls.Add(Me.L2)
        Me.Controls.Add(Me.T2)
        Me.Controls.Add(Me.L1)
        Me.Controls.Add(Me.T1)
        Me.Controls.Add(Me.test)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.Text = "MySQL"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents test As System.Windows.Forms.Button
    Friend WithEvents T1 As System.Windows.Forms.TextBox
    Friend WithEvents L1 As System.Windows.Forms.Label
    Friend WithEvents L2 As System.Windows.Forms.Label
    Friend WithEvents T2 As System.Windows.Forms.TextBox
    Friend WithEvents L5 As System.Windows.Forms.Label
    Friend WithEvents T5 As System.Windows.Forms.TextBox
    Friend WithEvents L3 As System.Windows.Forms.Label
    Friend WithEvents T3 As System.Windows.Forms.TextBox
    Friend WithEvents L4 As System.Windows.Forms.Label
    Friend WithEvents T4 As System.Windows.Forms.TextBox

End Class
