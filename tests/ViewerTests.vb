Imports System.IO
Imports Xunit

''' <summary>View > Current input file (FileBrowser) and View > Any tabseparated file (TabSeparatedFileViewer).</summary>
Public Class ViewerTests

    <Fact>
    Public Sub CurrentInputFileFiltersRowsInMemory()
        Dim folder As String = NewFolder()
        Dim rows As New List(Of String)
        Dim messages As New List(Of String)
        RunProgram(Sub()
                       ' The dump must be open first, since this viewer only shows the input file
                       ' held in memory.
                       OpenDump(SampleDump.Write(folder))
                       WithAnswers(AddressOf MainForm.FileViewerToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim browser As analyzecsvde.FileBrowser = DirectCast(dialog, analyzecsvde.FileBrowser)
                                       ' Rows are limited to objectClass user, and the pattern is
                                       ' matched against the cn column.
                                       browser.ListBox5.SelectedItem = "user"
                                       browser.ListBox1.SelectedItem = "cn"
                                       ' Smith|Admin matches John Smith and Admin One; u1042,
                                       ' whose cn is ksmith, is left out, as lowercase smith does
                                       ' not match Smith.
                                       browser.TextBox1.Text = "Smith|Admin"
                                       browser.Go.PerformClick()
                                       For Each row As DataGridViewRow In browser.DataGridView1.Rows
                                           ' Cell 0 holds the DN and cell 2 the cn, as the grid
                                           ' keeps the dump's column order.
                                           rows.Add(row.Cells(0).Value & "|" & row.Cells(2).Value)
                                       Next
                                       ' An unbalanced parenthesis is an invalid pattern, answered
                                       ' by one error message box rather than a log line.
                                       browser.TextBox1.Text = "Smith("
                                       browser.Go.PerformClick()
                                       browser.Ok.PerformClick()
                                   End Sub,
                                   ReadMessage(messages))
                   End Sub)

        Assert.Equal({"CN=John Smith,OU=Staff,DC=example,DC=com|John Smith", "CN=Admin One,OU=Admins,DC=example,DC=com|Admin One"}, rows)
        Assert.StartsWith("ERROR: ", Assert.Single(messages))
    End Sub

    <Fact>
    Public Sub CurrentInputFileBeforeOpenGivesAMessage()
        Dim messages As New List(Of String)
        ' Without File > Open the only dialog is the message box, so the viewer form itself is
        ' never a step here.
        RunProgram(Sub() WithAnswers(AddressOf MainForm.FileViewerToolStripMenuItem.PerformClick, ReadMessage(messages)))

        Assert.StartsWith("This viewer only shows the active input file", Assert.Single(messages))
    End Sub

    <Fact>
    Public Sub TabSeparatedFileShowsChosenColumnsOfMatchingRows()
        Dim input As String = Path.Combine(NewFolder(), "people.txt")
        ' The line x, y has one field fewer than the header and is not expected in the grid.
        File.WriteAllLines(input, {"name" & vbTab & "city" & vbTab & "age", "Anna" & vbTab & "Paris" & vbTab & "31",
                                   "Bert" & vbTab & "Lyon" & vbTab & "45", "x" & vbTab & "y", "Carl" & vbTab & "Paris" & vbTab & "27"})
        Dim grid As New List(Of String)
        Dim messages As New List(Of String)
        RunProgram(Sub()
                       WithAnswers(AddressOf MainForm.AnyTabseparatedFileToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim viewer As analyzecsvde.TabSeparatedFileViewer = DirectCast(dialog, analyzecsvde.TabSeparatedFileViewer)
                                       ' OpenFile's file dialog is answered by ChooseFile(input)
                                       ' from the timer of the current step.
                                       viewer.OpenFile.PerformClick()
                                       ' With item 0 cleared and items 1 and 3 selected, the grid
                                       ' shows the columns name and age.
                                       viewer.ListBox3.SetSelected(0, False)
                                       viewer.ListBox3.SetSelected(1, True)
                                       viewer.ListBox3.SetSelected(3, True)
                                       viewer.ListBox1.SelectedItem = "city"
                                       ' The anchors keep only rows whose city is exactly Paris,
                                       ' so Anna and Carl.
                                       viewer.TextBox1.Text = "^Paris$"
                                       viewer.Start.PerformClick()
                                       ' The first entry holds the column names, and the rest hold
                                       ' the two cells of each row.
                                       grid.Add(String.Join("|", viewer.DataGridView1.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Name)))
                                       For Each row As DataGridViewRow In viewer.DataGridView1.Rows
                                           grid.Add(row.Cells(0).Value & "|" & row.Cells(1).Value)
                                       Next
                                       ' The invalid pattern gives the one error message box that
                                       ' ReadMessage takes.
                                       viewer.TextBox1.Text = "Paris("
                                       viewer.Start.PerformClick()
                                       viewer.Ok.PerformClick()
                                   End Sub,
                                   ChooseFile(input), ReadMessage(messages))
                   End Sub)

        Assert.Equal({"name|age", "Anna|31", "Carl|27"}, grid)
        Assert.StartsWith("ERROR: ", Assert.Single(messages))
    End Sub

    <Fact>
    Public Sub TabSeparatedStartBeforeOpenGivesAMessageAndNoRows()
        Dim messages As New List(Of String)
        ' Starting at -1 shows that the grid was read; the assert then needs it to be empty.
        Dim rowCount As Integer = -1
        RunProgram(Sub()
                       WithAnswers(AddressOf MainForm.AnyTabseparatedFileToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim viewer As analyzecsvde.TabSeparatedFileViewer = DirectCast(dialog, analyzecsvde.TabSeparatedFileViewer)
                                       ' Start with no file opened answers with a message box and
                                       ' fills no rows.
                                       viewer.Start.PerformClick()
                                       rowCount = viewer.DataGridView1.Rows.Count
                                       viewer.Ok.PerformClick()
                                   End Sub,
                                   ReadMessage(messages))
                   End Sub)

        Assert.Equal("ERROR: Please open file first!", Assert.Single(messages))
        Assert.Equal(0, rowCount)
    End Sub
End Class
