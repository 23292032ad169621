<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindPasswords
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Run = New System.Windows.Forms.Button()
        Me.Finish = New System.Windows.Forms.Button()
        Me.LogTextBox1 = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 26)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Lists the users whose attributes match the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "regular expression, such as a password in a description"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(20, 45)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(248, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Run
        '
        Me.Run.Location = New System.Drawing.Point(20, 75)
        Me.Run.Name = "Run"
        Me.Run.Size = New System.Drawing.Size(79, 28)
        Me.Run.TabIndex = 2
        Me.Run.Text = "Run"
        Me.Run.UseVisualStyleBackColor = True
        '
        'Finish
        '
        Me.Finish.Location = New System.Drawing.Point(105, 75)
        Me.Finish.Name = "Finish"
        Me.Finish.Size = New System.Drawing.Size(79, 28)
        Me.Finish.TabIndex = 3
        Me.Finish.Text = "Finish"
        Me.Finish.UseVisualStyleBackColor = True
        '
        'LogTextBox1
        '
        Me.LogTextBox1.Location = New System.Drawing.Point(20, 115)
        Me.LogTextBox1.Multiline = True
        Me.LogTextBox1.Name = "LogTextBox1"
        Me.LogTextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogTextBox1.Size = New System.Drawing.Size(248, 146)
        Me.LogTextBox1.TabIndex = 4
        '
        'FindPasswords
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.LogTextBox1)
        Me.Controls.Add(Me.Finish)
        Me.Controls.Add(Me.Run)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FindPasswords"
        Me.Text = "FindPasswords"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Run As System.Windows.Forms.Button
    Friend WithEvents Finish As System.Windows.Forms.Button
    Friend WithEvents LogTextBox1 As System.Windows.Forms.TextBox
End Class
