''' <summary>
''' Modal dialog in which the operator checks the dump date that Form1 guessed from the largest
''' whenChanged. The selected date goes back to Form1.newdumpdate when the dialog closes.
''' </summary>
Public Class CheckDumpDate

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Runs for OK and for the close box alike, so Form1 always gets the selected date.
    ''' </summary>
    Private Sub CheckDumpDate_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Form1.newdumpdate = MonthCalendar1.SelectionStart.Date
    End Sub
End Class
