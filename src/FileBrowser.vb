' Filters the rows of an input file held by Form1 and shows them in a grid. Load fills the column
' and object-class pickers from Form1's dictionaries. Go_Click reads the pickers and search boxes
' into fields, then initData copies each matching row into fileLineList and logs a summary.
' initGrid then sizes the virtual-mode grid, and CellValueNeeded reads each cell from fileLineList
' on demand, so clearData and clearGrid must run first on every search.
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Public Class FileBrowser

    ''' <summary>
    ''' Holds the selected rows, each a string array in header order; the grid's row index maps
    ''' directly into this list.
    ''' </summary>
    Dim fileLineList As New ArrayList()
    ''' <summary>
    ''' Used as the loop variable in initData, so it holds the last row read after a search.
    ''' </summary>
    Dim lineArray() As String
    Dim headerColumns() As String
    Dim currentLine As Integer
    Dim nrOfLines As Integer
    Dim selectedObject As String
    Dim selectedColumn0 As String
    Dim selectedColumn1 As String
    Dim selectedColumn2 As String
    Dim selectedColumn3 As String
    ''' <summary>
    ''' Default True so a search with no object class chosen keeps rows of every class.
    ''' </summary>
    Dim selectObjectAll As Boolean = True
    Dim selectColumnAll As Boolean = True
    Dim searchString1 As String
    Dim searchString2 As String
    Dim r1 As System.Text.RegularExpressions.Regex
    Dim r2 As System.Text.RegularExpressions.Regex
    Dim i As Integer

    Private Sub FileBrowser_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DataGridView1.Rows.Clear()
        DataGridView1.VirtualMode = True
        DataGridView1.ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.ColumnHeadersVisible = True


        '  ListBox1 Don't use regex + attribute names
        ListBox1.SelectionMode = SelectionMode.One
        ListBox1.BeginUpdate()
        ' Index 0 is the sentinel that initData compares against to skip a column filter, so this
        ' text must match the literal used there.
        ListBox1.Items.Add("Don't use regexp")
        For Each attribute As String In Form1.headerDict.Keys
            ListBox1.Items.Add(attribute)
        Next
        ListBox1.EndUpdate()
        ' Preselecting the sentinel means Go_Click always finds a selection on first use.
        ListBox1.SetSelected(0, True)
        ListBox1.Enabled = True
        'TextBox1
        TextBox1.Text = ""
        TextBox1.Enabled = True
        'list 2
        ListBox2.SelectionMode = SelectionMode.One
        ListBox2.BeginUpdate()
        ListBox2.Items.Add("Don't use regexp")
        For Each attribute As String In Form1.headerDict.Keys
            ListBox2.Items.Add(attribute)
        Next
        ListBox2.EndUpdate()
        ListBox2.SetSelected(0, True)
        ListBox2.Enabled = True
        'TextBox2
        TextBox2.Text = ""
        TextBox2.Enabled = True
        ListBox5.SelectionMode = SelectionMode.One
        ListBox5.BeginUpdate()
        ListBox5.Items.Add("Show all objects")
        For Each objectClass As String In Form1.objectCountDict.Keys
            ListBox5.Items.Add(objectClass)
        Next
        ListBox5.EndUpdate()
        ListBox5.SetSelected(0, True)
        ListBox5.Enabled = True


    End Sub

    Private Sub initData()

        ' Looks up the row field used by the object-class filter, so the header must contain
        ' "objectClass".
        Dim objectIndex As Integer = Form1.headerDict.Item("objectClass")
        currentLine = 0
        nrOfLines = 0
        For Each lineArray In Form1.inputFileArrayList
            ' Counts every row before filtering, so "Lines read" is the input size and "Lines
            ' selected" is the filtered count.
            currentLine = currentLine + 1
            If searchString1 <> "" Then
                ' An invalid pattern makes the Regex constructor throw; Go_Click shows the message and
                ' ends the search before any summary is logged.
                r1 = New System.Text.RegularExpressions.Regex(searchString1)
            End If
            If searchString2 <> "" Then
                r2 = New System.Text.RegularExpressions.Regex(searchString2)
            End If

            'apply object filter
            If selectObjectAll Or lineArray(objectIndex) = selectedObject Then
                'handle case when user does not want to filter on column 1
                If selectedColumn0 <> "Don't use regexp" Then
                    Dim selectedColumnIndex0 = Form1.headerDict.Item(selectedColumn0)
                    'apply regexp filter on column1 (when column1 != don't use regex)
                    If searchString1 <> "" Then
                        If Not r1.IsMatch((lineArray(selectedColumnIndex0))) Then
                            Continue For
                        End If
                    End If
                End If
                'handle case when user does not want to filter on column 2
                If selectedColumn1 <> "Don't use regexp" Then
                    Dim selectedColumnIndex1 = Form1.headerDict.Item(selectedColumn1)
                    'apply regexp filter on column 2 (when column2 != don't use regexp)
                    If searchString2 <> "" Then
                        If Not r2.IsMatch((lineArray(selectedColumnIndex1))) Then
                            Continue For
                        End If
                    End If
                End If
                fileLineList.Add(lineArray)
                nrOfLines = nrOfLines + 1
            End If
        Next
        Form1.LogTxtBox.AppendText("View inputfile:" + vbNewLine)
        Form1.LogTxtBox.AppendText("Object selection: " + selectedObject + vbNewLine)
        Form1.LogTxtBox.AppendText("Selected column 1: " + selectedColumn0 + vbNewLine)
        Form1.LogTxtBox.AppendText("Search string 1: " + searchString1 + vbNewLine)
        Form1.LogTxtBox.AppendText("Selected column 2: " + selectedColumn1 + vbNewLine)
        Form1.LogTxtBox.AppendText("Search string 2: " + searchString2 + vbNewLine)
        Form1.LogTxtBox.AppendText("Lines read: " + CStr(currentLine) + vbNewLine)
        Form1.LogTxtBox.AppendText("Lines selected: " + CStr(nrOfLines) + vbNewLine)
        Form1.LogTxtBox.AppendText(vbNewLine)
    End Sub

    Private Sub clearData()

        fileLineList.Clear()
        nrOfLines = 0
    End Sub

    Private Sub initGrid()

        DataGridView1.VirtualMode = True
        DataGridView1.ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.RowHeadersVisible = False
        DataGridView1.ColumnHeadersVisible = True
        ' The grid columns follow Form1.headerArray, so each stored row needs at least this many
        ' entries or CellValueNeeded will index past its end.
        DataGridView1.ColumnCount = Form1.headerArray.Length
        Dim i As Integer
        For i = 0 To Form1.headerArray.Length - 1
            DataGridView1.Columns(i).Name = Form1.headerArray(i)
        Next
        If (fileLineList.Count > 0) Then
            ' One row is added and then copied, so the grid row count equals the list count: 5
            ' selected rows give row 0 plus 4 copies.
            DataGridView1.Rows.Add()
        End If
        If (fileLineList.Count > 1) Then
            DataGridView1.Rows.AddCopies(0, fileLineList.Count - 1)
        End If

    End Sub

    Private Sub clearGrid()

        ' Rows and columns are removed so that initGrid rebuilds the grid from an empty state on
        ' each search.
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()
        DataGridView1.ColumnCount = 0
        DataGridView1.RowCount = 0


    End Sub

    Private Sub onCellValueNeddedHandler(ByVal sender As Object, _
    ByVal evt As DataGridViewCellValueEventArgs) Handles DataGridView1.CellValueNeeded

        ' if file is ampty, do nothing
        If (fileLineList.Count <= 0) Then
            Return
        End If

        ' In virtual mode the grid holds no data, so each visible cell is read here by row and
        ' column index from the stored string arrays.
        evt.Value = fileLineList(evt.RowIndex)(evt.ColumnIndex)


    End Sub


    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ok.Click

        ' Closes the form and reports OK to the caller when the form was shown as a dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Go_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Go.Click

        ' Earlier results are discarded first, so repeated searches do not add to the previous
        ' rows.
        clearData()
        clearGrid()

        Dim lbItem As String
        'get currently selected list items and text box values
        If ListBox1.SelectedItems.Count >= 1 Then
            ' With single selection this loop keeps the one chosen item.
            For Each lbItem In ListBox1.SelectedItems
                selectedColumn0 = lbItem
            Next
        End If
        searchString1 = TextBox1.Text
        If ListBox2.SelectedItems.Count >= 1 Then
            For Each lbItem In ListBox2.SelectedItems
                selectedColumn1 = lbItem
            Next
        End If
        searchString2 = TextBox2.Text

        'get selected object class from listbox
        If ListBox5.SelectedItems.Count >= 1 Then
            For Each lbItem In ListBox5.SelectedItems
                selectedObject = lbItem
            Next
            ' The sentinel entry turns the object filter off; any other entry limits rows to that
            ' class.
            If selectedObject = "Show all objects" Then
                selectObjectAll = True
            Else
                selectObjectAll = False
            End If
        Else
            selectObjectAll = True

        End If
        Try
            initData()
        Catch ex As ArgumentException
            ' The ArgumentException caught here comes from an invalid regex pattern; initGrid is
            ' skipped, so the grid stays empty.
            MsgBox("ERROR: " & ex.Message)
            Exit Sub
        End Try
        initGrid()

    End Sub
End Class
