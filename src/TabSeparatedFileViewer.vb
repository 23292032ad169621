' Loads a tab-separated text file chosen by the user, keeps the data lines whose field count
' matches the header, then filters them by up to two regular expressions on chosen columns and
' shows the chosen columns in a virtual-mode grid. OpenFile_Click reads the header, fills the
' three list boxes and headerDict, and stores each good line as a string array in
' inputFileArrayList. Start_Click copies the list and text box choices into fields, then initData
' builds selectedLineList from inputFileArrayList and initGrid sizes the grid to match it. The
' grid then pulls every cell from selectedLineList through the CellValueNeeded handler, so
' Start_Click only runs after a header has passed its checks, which fileOK records.
Imports System.IO
Imports System.Text.RegularExpressions
Public Class TabSeparatedFileViewer
    ''' <summary>
    ''' Set to True once a header passes its checks; Start_Click refuses to run while it is False.
    ''' </summary>
    Dim fileOK As Boolean = False
    Dim fileReader As StreamReader
    ''' <summary>
    ''' Each element is the String() of one accepted data line, always the same length as
    ''' headerArray.
    ''' </summary>
    Public inputFileArrayList As New ArrayList
    ''' <summary>
    ''' Rows the grid shows: either the full line arrays from inputFileArrayList or shorter arrays
    ''' holding only the chosen columns, in arrShowColumns order.
    ''' </summary>
    Public selectedLineList As New ArrayList
    Dim line As String
    Dim lineArray() As String
    Dim headerArray() As String
    ''' <summary>
    ''' Maps the text of each list box item to its column index; initData looks up selected items
    ''' here, so keys must match item text exactly.
    ''' </summary>
    Dim headerDict As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' linesRead is bumped before the end-of-file check, so a header plus 3 data lines logs 4 lines
    ''' read.
    ''' </summary>
    Dim linesRead, linesSelected, badLines As Integer
    Dim selectedColumn0, selectedColumn1 As String
    Dim searchString1, searchString2 As String
    Dim r1, r2 As Regex
    Dim i As Integer
    Dim showAllColumns As Boolean
    ''' <summary>
    ''' A bound of -1 makes an empty array, so UBound + 1 is always the next free index when columns
    ''' are appended.
    ''' </summary>
    Dim arrShowColumns(-1) As Integer

    ''' <summary>
    ''' Virtual mode means the grid stores no values; each one is fetched from CellValueNeeded when
    ''' painted.
    ''' </summary>
    Private Sub TabSeparatedFileViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.Rows.Clear()
        DataGridView1.VirtualMode = True
        DataGridView1.ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.ColumnHeadersVisible = True
    End Sub

    Private Sub OpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenFile.Click


        ' Rows from the previous file are dropped before the dialog opens, so an open that fails
        ' leaves no data rows.
        inputFileArrayList.Clear()

        'get input tab separated file name
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "Text files (*.txt)|*.TXT"

        'open UI file requester
        OpenFileDialog1.ShowDialog()

        'read input tab separated file
        If OpenFileDialog1.FileName Is Nothing OrElse OpenFileDialog1.FileName.Length = 0 Then

            Form1.LogTxtBox.AppendText("ERROR ViewTabSeparatedFile: Empty filename" + vbCrLf)

            Exit Sub
        Else
            Form1.LogTxtBox.AppendText("ViewTabSeparatedFile: " + OpenFileDialog1.FileName + vbCrLf)


        End If

        If Not File.Exists(OpenFileDialog1.FileName) Then

            Form1.LogTxtBox.AppendText("ERROR ViewTabSeparatedFile: Bad filename" + vbCrLf)

            Exit Sub
        End If

        fileReader = New System.IO.StreamReader(OpenFileDialog1.FileName)
        linesRead = 0
        linesSelected = 0
        badLines = 0

        'read first line with fields names(header)
        line = fileReader.ReadLine()
        ' ReadLine returns Nothing at end of stream, so Nothing on the first read means there is
        ' no header.
        If line Is Nothing Then

            MsgBox("ERROR: Empty file!")
            fileReader.Close()
            Exit Sub
        End If

        ' The header must be at least 10 characters and hold a tab; "a<TAB>b" fails the length
        ' test.
        If line.Length < 10 Then
            MsgBox("ERROR: Header line is too short!")
            fileReader.Close()
            Exit Sub
        End If

        If InStr(line, vbTab) < 1 Then
            MsgBox("ERROR: Header line is not tab separated!")
            fileReader.Close()
            Exit Sub
        End If

        fileOK = True

        'is tab separated
        Dim delimString As String = vbTab


        'read the header line
        Dim headerStr As String = line  'tab separated header line

        ' Split keeps empty fields, so "A<TAB><TAB>B" yields three names, the middle one empty.
        headerArray = Split(headerStr, delimString)

        ' ListBox3 picks display columns with "Show All" at item 0; header i sits at item i + 1 in
        ' all three lists, which the duplicate renaming below relies on.
        ListBox3.SelectionMode = SelectionMode.MultiSimple
        ListBox3.Items.Clear()
        ListBox3.BeginUpdate()
        ListBox3.Items.Add("Show All")
        For i = 0 To UBound(headerArray)
            ListBox3.Items.Add(headerArray(i))
        Next
        ListBox3.EndUpdate()
        ListBox3.SetSelected(0, True)
        ListBox3.Enabled = True

        ListBox1.SelectionMode = SelectionMode.One
        ListBox1.Items.Clear()
        ListBox1.BeginUpdate()
        ' Item 0 text is compared literally in initData to switch the first filter off.
        ListBox1.Items.Add("Don't use regexp")
        For i = 0 To UBound(headerArray)
            ListBox1.Items.Add(headerArray(i))
        Next
        ListBox1.EndUpdate()

        ListBox1.SetSelected(0, True)
        ListBox1.Enabled = True
        TextBox1.Text = ""
        TextBox1.Enabled = True


        ListBox2.SelectionMode = SelectionMode.One
        ListBox2.Items.Clear()
        ListBox2.BeginUpdate()
        ListBox2.Items.Add("Don't use regexp")
        For i = 0 To UBound(headerArray)
            ListBox2.Items.Add(headerArray(i))
        Next
        ListBox2.EndUpdate()

        ListBox2.SetSelected(0, True)
        ListBox2.Enabled = True
        TextBox2.Text = ""
        TextBox2.Enabled = True

        'fill header dictionary
        headerDict.Clear()
        For i = LBound(headerArray) To UBound(headerArray)
            If headerDict.ContainsKey(headerArray(i)) Then
                ' A repeated header name is stored under the name plus "-" and its index, e.g. a
                ' second "Name" at index 3 becomes "Name-3", so Add does not throw on the
                ' duplicate key. The three lists show it under that key too.
                Dim repeatedKey As String = headerArray(i) + "-" + CStr(i)
                headerDict.Add(repeatedKey, i)
                ListBox1.Items(i + 1) = repeatedKey
                ListBox2.Items(i + 1) = repeatedKey
                ListBox3.Items(i + 1) = repeatedKey
            Else
                headerDict.Add(headerArray(i), i)
            End If
        Next

        'read entire input file
        Do
            ' Data lines face the same tab and length tests as the header, plus a field count
            ' check against it.
            line = fileReader.ReadLine()

            linesRead += 1

            If line Is Nothing Then
                Exit Do
            Else
                'check if line is tab separated
                If InStr(line, vbTab) < 1 Then

                    badLines += 1

                ElseIf line.Length < 10 Then

                    badLines += 1

                Else

                    'split input line
                    lineArray = Split(line, vbTab)

                    'check if line was split in proper number of fields
                    If lineArray.Length <> headerArray.Length Then

                        badLines += 1

                    Else

                        'add good input line fields to array list
                        inputFileArrayList.Add(lineArray)


                    End If 'end check if line was split in proper number of fields

                End If 'end check if line is tab separated

            End If

        Loop

        Form1.LogTxtBox.AppendText("Lines read: " + CStr(linesRead) + vbCrLf)
        Form1.LogTxtBox.AppendText("Lines skipped: " + CStr(badLines) + vbCrLf)
        Form1.LogTxtBox.AppendText(vbCrLf)

        fileReader.Close()

    End Sub

    Private Sub Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Start.Click

        If fileOK = False Then
            MsgBox("ERROR: Please open file first!")
            Exit Sub
        End If

        clearData()
        clearGrid()
        Dim selecteditem As String
        ' With SelectionMode.One the loop leaves the single selected item; if none is selected the
        ' previous value stays.
        If ListBox1.SelectedItems.Count >= 1 Then
            For Each selecteditem In ListBox1.SelectedItems
                selectedColumn0 = selecteditem
            Next
        End If

        searchString1 = TextBox1.Text
        If ListBox2.SelectedItems.Count >= 1 Then
            For Each selecteditem In ListBox2.SelectedItems
                selectedColumn1 = selecteditem
            Next
        End If

        searchString2 = TextBox2.Text

        ' When initData fails the grid stays empty, since clearGrid already ran.
        Try
            initData()
        Catch ex As ArgumentException
            MsgBox("ERROR: " & ex.Message)
            Exit Sub
        End Try
        initGrid()

    End Sub

    Private Sub clearData()
        'clear global data
        selectedLineList.Clear()
        linesSelected = 0

    End Sub

    ''' <summary>
    ''' Columns and counts are reset so initGrid can build a layout with a different column count.
    ''' </summary>
    Private Sub clearGrid()
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()
        DataGridView1.ColumnCount = 0
        DataGridView1.RowCount = 0

    End Sub


    ''' <summary>
    ''' Builds selectedLineList from inputFileArrayList; i counts lines examined and k lines kept,
    ''' both logged at the end.
    ''' </summary>
    Private Sub initData()

        Dim selectedColumn As String
        Dim i, j, k, n, columnNr As Integer

        Form1.LogTxtBox.AppendText("View tab separated file:" + vbCrLf)

        i = 0
        k = 0

        'init arrays
        ReDim arrShowColumns(-1)

        ' handle show all columns
        If ListBox3.SelectedItems.Count = 0 Then
            showAllColumns = True
        Else
            ' SelectedItems come in index order and "Show All" is item 0, so when it is selected
            ' the loop stops at once with showAllColumns True.
            For Each selectedColumn In ListBox3.SelectedItems
                If selectedColumn = "Show All" Then
                    showAllColumns = True
                    Exit For
                Else
                    showAllColumns = False
                    ' add selected column to array
                    columnNr = UBound(arrShowColumns) + 1
                    ReDim Preserve arrShowColumns(columnNr)
                    ' The item text may be a renamed duplicate such as "Name-3", which headerDict
                    ' holds under that key.
                    arrShowColumns(columnNr) = headerDict(selectedColumn)
                End If
            Next
        End If

        'log show columns
        Form1.LogTxtBox.AppendText("Show All Columns:" + vbTab + CStr(showAllColumns) + vbCrLf)
        If showAllColumns = False Then
            Form1.LogTxtBox.AppendText("Nr Of Columns:" + vbTab + CStr(UBound(arrShowColumns) + 1) + vbCrLf)
            For Each selectedColumn In ListBox3.SelectedItems
                Form1.LogTxtBox.AppendText("Column:" + vbTab + selectedColumn + vbCrLf)
            Next
            For j = 0 To UBound(arrShowColumns)
                Form1.LogTxtBox.AppendText("Column:" + vbTab + CStr(arrShowColumns(j)) + vbCrLf)
            Next

        End If

        ' For Each reuses the class field lineArray as its loop variable.
        For Each lineArray In inputFileArrayList

            i = i + 1

            'convert search strings to valid regular expression
            If searchString1 <> "" Then
                ' An invalid pattern makes the Regex constructor throw ArgumentException, which
                ' Start_Click shows as a message.
                r1 = New Regex(searchString1)
            End If
            If searchString2 <> "" Then
                r2 = New Regex(searchString2)
            End If

            'check column1 first
            If selectedColumn0 <> "Don't use regexp" Then
                columnNr = headerDict(selectedColumn0)
                If searchString1 <> "" AndAlso r1.IsMatch(lineArray(columnNr)) = 0 Then
                    Continue For
                End If
            End If

            'now check column2 
            If selectedColumn1 <> "Don't use regexp" Then
                columnNr = headerDict(selectedColumn1)
                If searchString2 <> "" AndAlso r2.IsMatch(lineArray(columnNr)) = 0 Then
                    Continue For
                End If
            End If

            If showAllColumns Then
                ' add selected line to array list
                selectedLineList.Add(lineArray)
            Else
                ' add selected columns to shortLineArray
                Dim shortLineArray(UBound(arrShowColumns)) As String
                For n = 0 To UBound(arrShowColumns)
                    shortLineArray(n) = lineArray(arrShowColumns(n))
                Next
                ' add selected line to array list
                selectedLineList.Add(shortLineArray)
            End If

            ' count number of selected lines
            k = k + 1

        Next

        'log selected search params and results
        Form1.LogTxtBox.AppendText("Selected column 1: " + selectedColumn0 + vbCrLf)
        Form1.LogTxtBox.AppendText("Search string 1: " + searchString1 + vbCrLf)
        Form1.LogTxtBox.AppendText("Selected column 2: " + selectedColumn1 + vbCrLf)
        Form1.LogTxtBox.AppendText("Search string 2: " + searchString2 + vbCrLf)
        Form1.LogTxtBox.AppendText("Lines read: " + CStr(i) + vbCrLf)
        Form1.LogTxtBox.AppendText("Lines selected: " + CStr(k) + vbCrLf)
        Form1.LogTxtBox.AppendText(vbCrLf)

    End Sub

    ''' <summary>
    ''' Names the columns and adds blank rows whose count equals selectedLineList.Count; values come
    ''' later from CellValueNeeded.
    ''' </summary>
    Private Sub initGrid()

        Dim i As Integer

        DataGridView1.VirtualMode = True
        DataGridView1.ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.ColumnHeadersVisible = True

        If showAllColumns Then
            ' set all columns
            DataGridView1.ColumnCount = headerArray.Length
            For i = 0 To headerArray.Length - 1
                DataGridView1.Columns(i).Name = headerArray(i)
            Next

            'fill all rows
            If selectedLineList.Count > 0 Then DataGridView1.Rows.Add()
            If selectedLineList.Count > 1 Then DataGridView1.Rows.AddCopies(0, selectedLineList.Count - 1)
        Else
            ' set chosen columns
            DataGridView1.ColumnCount = arrShowColumns.Length
            For i = 0 To arrShowColumns.Length - 1
                DataGridView1.Columns(i).Name = headerArray(arrShowColumns(i))
            Next

            'fill all rows
            If selectedLineList.Count > 0 Then DataGridView1.Rows.Add()
            If selectedLineList.Count > 1 Then DataGridView1.Rows.AddCopies(0, selectedLineList.Count - 1)
        End If
    End Sub

    ''' <summary>
    ''' Grid row and column indexes map straight onto selectedLineList, because initGrid sized rows
    ''' to its count and columns to each stored array's length.
    ''' </summary>
    Private Sub onCellValueNeddedHandler(ByVal sender As System.Object, ByVal evt As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView1.CellValueNeeded
        If selectedLineList.Count > 0 Then
            evt.Value = selectedLineList(evt.RowIndex)(evt.ColumnIndex)
        End If
    End Sub

    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click
        ' Setting DialogResult closes the form when it was shown with ShowDialog.
        DialogResult = Windows.Forms.DialogResult.OK
        Exit Sub
    End Sub

End Class
