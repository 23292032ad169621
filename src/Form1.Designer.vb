<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnyTabseparatedFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileViewerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoreanalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PersonalAccountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.LogTxtBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FindPasswordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ResultsToolStripMenuItem, Me.MoreanalysisToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(355, 26)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 22)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ResultsToolStripMenuItem
        '
        Me.ResultsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AnyTabseparatedFileToolStripMenuItem, Me.FileViewerToolStripMenuItem})
        Me.ResultsToolStripMenuItem.Name = "ResultsToolStripMenuItem"
        Me.ResultsToolStripMenuItem.Size = New System.Drawing.Size(49, 22)
        Me.ResultsToolStripMenuItem.Text = "&View"
        '
        'AnyTabseparatedFileToolStripMenuItem
        '
        Me.AnyTabseparatedFileToolStripMenuItem.Name = "AnyTabseparatedFileToolStripMenuItem"
        Me.AnyTabseparatedFileToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AnyTabseparatedFileToolStripMenuItem.Text = "&Any tabseparated file"
        '
        'FileViewerToolStripMenuItem
        '
        Me.FileViewerToolStripMenuItem.Name = "FileViewerToolStripMenuItem"
        Me.FileViewerToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.FileViewerToolStripMenuItem.Text = "&Current input file"
        '
        'MoreanalysisToolStripMenuItem
        '
        Me.MoreanalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PersonalAccountsToolStripMenuItem, Me.FindPasswordsToolStripMenuItem})
        Me.MoreanalysisToolStripMenuItem.Name = "MoreanalysisToolStripMenuItem"
        Me.MoreanalysisToolStripMenuItem.Size = New System.Drawing.Size(63, 22)
        Me.MoreanalysisToolStripMenuItem.Text = "&Special"
        '
        'PersonalAccountsToolStripMenuItem
        '
        Me.PersonalAccountsToolStripMenuItem.Name = "PersonalAccountsToolStripMenuItem"
        Me.PersonalAccountsToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.PersonalAccountsToolStripMenuItem.Text = "&Personal accounts"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(48, 22)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "csvde.txt"
        '
        'LogTxtBox
        '
        Me.LogTxtBox.Location = New System.Drawing.Point(16, 140)
        Me.LogTxtBox.Margin = New System.Windows.Forms.Padding(4)
        Me.LogTxtBox.Multiline = True
        Me.LogTxtBox.Name = "LogTxtBox"
        Me.LogTxtBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogTxtBox.Size = New System.Drawing.Size(316, 235)
        Me.LogTxtBox.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 46)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(276, 85)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "1: Use File > Open to process csvde file" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    Output files are written to input directory" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2: U" & _
    "se View to browse through output" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    Or use a spreadsheet" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3: Use Special to find personal accounts"
        '
        'FindPasswordsToolStripMenuItem
        '
        Me.FindPasswordsToolStripMenuItem.Name = "FindPasswordsToolStripMenuItem"
        Me.FindPasswordsToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.FindPasswordsToolStripMenuItem.Text = "Find passwords"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 391)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LogTxtBox)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Form1"
        Me.Text = "Analyze csvde dump file"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents LogTxtBox As System.Windows.Forms.TextBox
    Friend WithEvents ResultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileViewerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoreanalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PersonalAccountsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnyTabseparatedFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FindPasswordsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
