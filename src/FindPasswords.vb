' Searches the user records that Form1 has loaded for attribute values matching a pattern, and
' writes each hit as a tab-separated row. Run checks that a file has been opened and that the
' pattern is non-empty and valid. It then writes the report and logs its counts. It reads Form1's
' shared state: the inputFileArrayList rows, the iobjectClass and iDN column indexes, and
' headerArray, whose entries line up with each row's columns by position.
Imports System.IO
Imports System.Text.RegularExpressions
''' <summary>
''' Form that goes through the user records of Form1.inputFileArrayList and writes one tab-separated
''' row per attribute value that matches the regular expression, as admins often leave a password
''' in a description.
''' </summary>
Public Class FindPasswords

    Private Sub FindPasswords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The alternation matches a value containing any of the three words, so "Pwd is abc"
        ' matches through pwd.
        TextBox1.Text = "password|passwd|pwd"
    End Sub

    Private Sub Finish_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finish.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Writes to directory\name_15_passwords plus extension, beside _14_personalaccounts. The
    ''' pattern is matched without regard to case.
    ''' </summary>
    Private Sub Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Run.Click
        Dim line2File As System.IO.StreamWriter
        Dim line2Array() As String
        Dim pattern As Regex
        Dim iattribute As Integer
        Dim usersRead As Integer = 0
        Dim matchesWritten As Integer = 0
        Dim outFileName As String

        If Form1.control.headerOK = False Then
            LogTextBox1.AppendText("ERROR: Use ""File > Open"" first" & vbCrLf)
            Return
        End If
        If TextBox1.Text = "" Then
            LogTextBox1.AppendText("ERROR: Empty search pattern" & vbCrLf)
            Return
        End If
        Try
            ' An invalid pattern such as "(" throws ArgumentException here; it is logged and no
            ' file is created.
            pattern = New Regex(TextBox1.Text, RegexOptions.IgnoreCase)
        Catch ex As ArgumentException
            LogTextBox1.AppendText("ERROR: " & ex.Message & vbCrLf)
            Return
        End Try
        outFileName = Form1.control.directoryNameOnly & "\" & Form1.control.fileNameOnly & "_15_passwords" & Form1.control.fileExtensionOnly
        ' An existing report of the same name is overwritten.
        line2File = New System.IO.StreamWriter(outFileName)
        line2File.WriteLine("accountName" & vbTab & "attribute" & vbTab & "value")
        For Each line2Array In Form1.inputFileArrayList
            ' Only rows whose objectClass column is exactly "user" are searched or counted.
            If line2Array(Form1.iobjectClass) = "user" Then
                usersRead = usersRead + 1
                ' Every column is tested, so one user can add several rows, one per matching
                ' column.
                For iattribute = 0 To line2Array.Length - 1
                    If pattern.IsMatch(line2Array(iattribute)) Then
                        line2File.WriteLine(Form1.getNamefromDN(line2Array(Form1.iDN)) & vbTab & _
                                            Form1.headerArray(iattribute) & vbTab & line2Array(iattribute))
                        matchesWritten = matchesWritten + 1
                    End If
                Next
            End If
        Next line2Array
        line2File.Close()
        LogTextBox1.AppendText("Users read: " & CStr(usersRead) & vbCrLf)
        LogTextBox1.AppendText("Matches written: " & CStr(matchesWritten) & vbCrLf)
        LogTextBox1.AppendText("Output file: " & outFileName & vbCrLf & vbCrLf)
    End Sub
End Class
