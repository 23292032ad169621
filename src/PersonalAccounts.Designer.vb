<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PersonalAccounts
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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.FirstNames = New System.Windows.Forms.Button()
        Me.SurNames = New System.Windows.Forms.Button()
        Me.Keywords = New System.Windows.Forms.Button()
        Me.LogTextBox1 = New System.Windows.Forms.TextBox()
        Me.Finish = New System.Windows.Forms.Button()
        Me.Run = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FirstNames
        '
        Me.FirstNames.Location = New System.Drawing.Point(20, 25)
        Me.FirstNames.Name = "FirstNames"
        Me.FirstNames.Size = New System.Drawing.Size(79, 28)
        Me.FirstNames.TabIndex = 0
        Me.FirstNames.Text = "FirstNames"
        Me.FirstNames.UseVisualStyleBackColor = True
        '
        'SurNames
        '
        Me.SurNames.Location = New System.Drawing.Point(105, 25)
        Me.SurNames.Name = "SurNames"
        Me.SurNames.Size = New System.Drawing.Size(79, 28)
        Me.SurNames.TabIndex = 1
        Me.SurNames.Text = "SurNames"
        Me.SurNames.UseVisualStyleBackColor = True
        '
        'Keywords
        '
        Me.Keywords.Location = New System.Drawing.Point(189, 25)
        Me.Keywords.Name = "Keywords"
        Me.Keywords.Size = New System.Drawing.Size(79, 28)
        Me.Keywords.TabIndex = 2
        Me.Keywords.Text = "Keywords"
        Me.Keywords.UseVisualStyleBackColor = True
        '
        'LogTextBox1
        '
        Me.LogTextBox1.Location = New System.Drawing.Point(20, 133)
        Me.LogTextBox1.Multiline = True
        Me.LogTextBox1.Name = "LogTextBox1"
        Me.LogTextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogTextBox1.Size = New System.Drawing.Size(248, 146)
        Me.LogTextBox1.TabIndex = 3
        '
        'Finish
        '
        Me.Finish.Location = New System.Drawing.Point(105, 87)
        Me.Finish.Name = "Finish"
        Me.Finish.Size = New System.Drawing.Size(79, 28)
        Me.Finish.TabIndex = 4
        Me.Finish.Text = "Finish"
        Me.Finish.UseVisualStyleBackColor = True
        '
        'Run
        '
        Me.Run.Location = New System.Drawing.Point(20, 87)
        Me.Run.Name = "Run"
        Me.Run.Size = New System.Drawing.Size(79, 28)
        Me.Run.TabIndex = 5
        Me.Run.Text = "Run"
        Me.Run.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "1: First read the name- and keyword lists"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "2: Then start the analysis (run)"
        '
        'PersonalAccounts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 291)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Run)
        Me.Controls.Add(Me.Finish)
        Me.Controls.Add(Me.LogTextBox1)
        Me.Controls.Add(Me.Keywords)
        Me.Controls.Add(Me.SurNames)
        Me.Controls.Add(Me.FirstNames)
        Me.Name = "PersonalAccounts"
        Me.Text = "PersonalAccounts"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FirstNames As System.Windows.Forms.Button
    Friend WithEvents SurNames As System.Windows.Forms.Button
    Friend WithEvents Keywords As System.Windows.Forms.Button
    Friend WithEvents LogTextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Finish As System.Windows.Forms.Button
    Friend WithEvents Run As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
