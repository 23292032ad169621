' Classifies each user record of the loaded directory export as a person or non-person account and
' writes the results as a tab-separated report. Three button handlers each load a text list of
' first names, surnames or non-person keywords into a lower-cased dictionary through
' fillDictFromFile, and each sets a flag only when its list ends up non-empty. Run_Click will not
' start until all three flags are set. For every record whose objectClass column is "user", it
' calls analyzePersonalData, which scores name fields against the lists and applies an ordered
' decision table, then appends the results of analyzeIsActive and analyzeIsAdmin. Records, column
' indices, output naming and timing all come from shared members of Form1, so that form must have
' read an input file first.
Imports System.IO
Imports System.IO.StreamReader
Public Class PersonalAccounts

    ' Dictionaries for first names, surnames and non-personal description keywords
    Dim firstNamesDict As New Dictionary(Of String, Integer)
    Dim surNamesDict As New Dictionary(Of String, Integer)
    Dim keywordsDict As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Set only when the matching list loaded at least one entry; Run_Click requires all three to
    ''' be True.
    ''' </summary>
    Dim firstNamesOK As Boolean
    Dim surNamesOK As Boolean
    Dim keywordsOK As Boolean
    ''' <summary>
    ''' Shared by the three load handlers; each opens it, fills one dictionary and closes it within
    ''' the same click.
    ''' </summary>
    Dim fileReader As StreamReader
    Dim getname As String
    ''' <summary>
    ''' Advanced both by fillDictFromFile and by the record loop in Run_Click, which resets it to 0
    ''' first so its "Lines" log count covers input records only.
    ''' </summary>
    Dim lineNr As Integer
    ''' <summary>
    ''' Switches analyzePersonalData and composeUserPersonalHeader between the short report and the
    ''' per-test debug columns; Run_Click forces it to False on each run.
    ''' </summary>
    Dim debugThis As Boolean
    Dim outLine As String = ""

    ''' <summary>
    ''' Loads the first-name list. The OK flag is cleared before anything else, so a cancelled
    ''' dialog or a bad path leaves the list marked unusable even though the dictionary still holds
    ''' its previous entries.
    ''' </summary>
    Private Sub FirstNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNames.Click
        Dim dictReturnVal As Integer
        ' see if control is OK
        firstNamesOK = False
        ' read in name list
        OpenFileDialog1.CheckFileExists = True
        ' The filter limits the dialog to .txt files; each line of the chosen file becomes one
        ' dictionary key.
        OpenFileDialog1.Filter = "Text files (*.txt)|*.TXT"
        OpenFileDialog1.ShowDialog()
        ' A null or zero-length FileName, for example after the dialog is cancelled without an
        ' earlier selection, is logged and stops the load.
        If OpenFileDialog1.FileName Is Nothing Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        ElseIf OpenFileDialog1.FileName.Length = 0 Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        End If
        LogTextBox1.AppendText("First name file slected: " & vbCrLf)
        LogTextBox1.AppendText(OpenFileDialog1.FileName & vbCrLf & vbCrLf)
        ' Re-checks existence on disk before opening, so the StreamReader constructor is not
        ' reached for a missing file.
        If File.Exists(OpenFileDialog1.FileName) = False Then
            LogTextBox1.AppendText("ERROR: Bad filename" & vbCrLf)
            Return
        End If
        ' fill dictionary
        fileReader = New StreamReader(OpenFileDialog1.FileName)
        ' fillDictFromFile clears the dictionary first, so loading a new file replaces the old
        ' list rather than merging with it.
        dictReturnVal = fillDictFromFile(firstNamesDict, fileReader)
        ' An empty file gives a count of 0 and leaves the flag False, which keeps Run_Click
        ' blocked.
        If dictReturnVal > 0 Then
            firstNamesOK = True
        End If
        LogTextBox1.AppendText("Number of first names: " & CStr(firstNamesDict.Count) & vbCrLf & vbCrLf)
        fileReader.Close()
    End Sub
    ''' <summary>
    ''' Same sequence as FirstNames_Click, but it fills surNamesDict, which analyzePersonalData
    ''' checks both against substrings of account names and against words of personal fields.
    ''' </summary>
    Private Sub SurNames_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SurNames.Click
        Dim dictReturnVal As Integer
        ' see if control is OK
        surNamesOK = False
        ' read in name list
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "Text files (*.txt)|*.TXT"
        OpenFileDialog1.ShowDialog()
        If OpenFileDialog1.FileName Is Nothing Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        ElseIf OpenFileDialog1.FileName.Length = 0 Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        End If
        LogTextBox1.AppendText("Surname file slected: " & vbCrLf)
        LogTextBox1.AppendText(OpenFileDialog1.FileName & vbCrLf & vbCrLf)
        If File.Exists(OpenFileDialog1.FileName) = False Then
            LogTextBox1.AppendText("ERROR: Bad filename" & vbCrLf)
            Return
        End If
        ' fill dictionary
        fileReader = New StreamReader(OpenFileDialog1.FileName)
        dictReturnVal = fillDictFromFile(surNamesDict, fileReader)
        If dictReturnVal > 0 Then
            surNamesOK = True
        End If
        LogTextBox1.AppendText("Number of surnames: " & CStr(surNamesDict.Count) & vbCrLf & vbCrLf)
        fileReader.Close()
    End Sub
    ''' <summary>
    ''' Same sequence again for the keyword list; keywordsDict is matched against words taken from
    ''' the DN name, description and displayName.
    ''' </summary>
    Private Sub Keywords_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Keywords.Click
        Dim dictReturnVal As Integer
        ' see if control is OK
        keywordsOK = False
        ' read in keyword list
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.Filter = "Text files (*.txt)|*.TXT"
        OpenFileDialog1.ShowDialog()
        If OpenFileDialog1.FileName Is Nothing Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        ElseIf OpenFileDialog1.FileName.Length = 0 Then
            LogTextBox1.AppendText("ERROR: Empty filename" & vbCrLf)
            Return
        End If
        LogTextBox1.AppendText("Keyword file slected: " & vbCrLf)
        LogTextBox1.AppendText(OpenFileDialog1.FileName & vbCrLf & vbCrLf)
        If File.Exists(OpenFileDialog1.FileName) = False Then
            LogTextBox1.AppendText("ERROR: Bad filename" & vbCrLf)
            Return
        End If
        ' fill dictionary
        fileReader = New StreamReader(OpenFileDialog1.FileName)
        dictReturnVal = fillDictFromFile(keywordsDict, fileReader)
        If dictReturnVal > 0 Then
            keywordsOK = True
        End If
        LogTextBox1.AppendText("Number of non-person keywords: " & CStr(keywordsDict.Count) & vbCrLf & vbCrLf)
        fileReader.Close()
    End Sub
    ''' <summary>
    ''' Reads the reader line by line until ReadLine returns Nothing, adding each line lower-cased
    ''' with a value of 0. Duplicates, including ones that differ only in case, are kept once, and a
    ''' blank line adds the empty string as a key. The result is the number of distinct keys, which
    ''' the callers treat as the success test.
    ''' </summary>
    Public Function fillDictFromFile(ByVal dict As Dictionary(Of String, Integer), ByVal reader As StreamReader) As Integer
        ' Clearing here means the dictionary reflects only the current file.
        dict.Clear()
        While True
            getname = reader.ReadLine()
            ' Also runs on the final Nothing read, so lineNr ends one higher than the number of
            ' lines in the file.
            lineNr = lineNr + 1
            If getname Is Nothing Then
                Exit While
            Else
                ' add only if not already present
                If dict.ContainsKey(getname.ToLower) = False Then
                    dict.Add(getname.ToLower, 0)
                End If
            End If
        End While
        ' Count after de-duplication: a file with lines "Anna", "anna" and "Bob" returns 2.
        fillDictFromFile = dict.Count
    End Function
    ''' <summary>
    ''' Setting DialogResult is what lets the caller close the form and read the result.
    ''' </summary>
    Private Sub Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Finish.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Warns when the users file derived from the current input is not on disk. It only writes to
    ''' the log and does not block the buttons, so Run_Click still depends on Form1's in-memory
    ''' data.
    ''' </summary>
    Private Sub PersonalAccounts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim controlFileName As String
        ' Built from the input path parts held by Form1.control with "_21_users" inserted before
        ' the extension, e.g. directory C:\data, name export and extension .csv give
        ' C:\data\export_21_users.csv.
        controlFileName = Form1.control.directoryNameOnly & "\" & Form1.control.fileNameOnly & "_21_users" & Form1.control.fileExtensionOnly
        If File.Exists(controlFileName) = False Then
            LogTextBox1.Text = "ERROR: Please read a valid CSVDE file in memory first" & vbCrLf
        End If
        ' Same test as above, so when the file is missing this message overwrites the previous one
        ' and only this text remains in the log.
        If File.Exists(controlFileName) = False Then
            LogTextBox1.Text = "ERROR: Use ""File > Open"" first" & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Runs the classification over every record in Form1.inputFileArrayList and writes one line
    ''' per user to a report file next to the input. Records with any other objectClass are skipped
    ''' but still counted in lineNr. Elapsed time is measured on Form1's shared time fields and
    ''' logged at the end.
    ''' </summary>
    Private Sub Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Run.Click
        Dim line2File As System.IO.StreamWriter
        Dim recordObjectClass As String
        Dim line2Array() As String
        Dim usersWrittenCounter As Integer
        Dim outFileName As String
        Dim header As String = ""
        debugThis = False
        ' All three lists must have loaded at least one entry; otherwise a message is shown and
        ' the dialog result is set to OK, so the form closes without writing a file.
        If keywordsOK And firstNamesOK And surNamesOK Then
            ' passed
        Else
            MsgBox("ERROR: You need valid list of keywords or names.")
            Me.DialogResult = DialogResult.OK
            Exit Sub
        End If
        ' Uses the same directory, name and extension as the input, with "_14_personalaccounts"
        ' inserted before the extension; an existing file of that name is overwritten by the
        ' StreamWriter.
        outFileName = Form1.control.directoryNameOnly & "\" & Form1.control.fileNameOnly & "_14_personalaccounts" & Form1.control.fileExtensionOnly
        line2File = New System.IO.StreamWriter(outFileName)
        ' Uses time of day only, so a run that crosses midnight would produce a negative elapsed
        ' time from the subtraction below.
        Form1.startTime = Now.TimeOfDay
        LogTextBox1.AppendText("Start analyzing personal accounts:" & vbCrLf)
        ' The header has to match the column layout chosen by debugThis: 4 columns in normal mode,
        ' 9 in debug mode.
        header = composeUserPersonalHeader()
        line2File.WriteLine(header)
        ' Start the loop
        lineNr = 0
        usersWrittenCounter = 0
        ' inputFileArrayList holds one string array per record, indexed by the column positions
        ' that Form1 keeps, such as iobjectClass.
        For Each line2Array In Form1.inputFileArrayList
            ' The comparison in the Select Case is exact and case-sensitive, so only the literal
            ' value "user" is analysed.
            recordObjectClass = line2Array(Form1.iobjectClass)
            Select Case recordObjectClass
                Case "user"
                    usersWrittenCounter = usersWrittenCounter + 1
                    outLine = ""
                    ' In debug mode the line holds only analyzePersonalData's account, heuristic,
                    ' rule code and six test columns; the active and admin columns are added only
                    ' in normal mode, matching the header.
                    If debugThis Then
                        outLine = analyzePersonalData(line2Array)
                    Else
                        outLine = analyzePersonalData(line2Array)
                        outLine = outLine & vbTab & analyzeIsActive(line2Array)
                        outLine = outLine & vbTab & analyzeIsAdmin(line2Array)
                    End If
                    line2File.WriteLine(outLine)
                    ' Appends a progress dot after every 20th user, e.g. 45 users log two dots.
                    If usersWrittenCounter Mod 20 = 0 Then
                        LogTextBox1.AppendText(".")
                    End If

            End Select
            ' Counts every record, users or not, so after the loop it equals the number of records
            ' processed.
            lineNr = lineNr + 1
        Next line2Array
        Form1.endTime = Now.TimeOfDay
        LogTextBox1.AppendText(vbCrLf)
        LogTextBox1.AppendText("Finished analyzing users: " & vbCrLf)
        LogTextBox1.AppendText("Lines: " & CStr(lineNr) & vbCrLf)
        LogTextBox1.AppendText("Users: " & CStr(usersWrittenCounter) & vbCrLf)
        ' TimeSpan difference between the two times of day; TotalSeconds includes the fractional
        ' part.
        Form1.elapsedTime = Form1.endTime.Subtract(Form1.startTime)
        LogTextBox1.AppendText("Seconds used: " & Form1.elapsedTime.TotalSeconds.ToString & vbCrLf & vbCrLf)
        line2File.Close()
    End Sub

    ''' <summary>
    ''' Returns the tab-separated header for the report; the column order must stay in step with how
    ''' Run_Click and analyzePersonalData assemble each line.
    ''' </summary>
    Public Function composeUserPersonalHeader() As String
        If debugThis Then
            Return "accountName" & vbTab & _
            "isPerson" & vbTab & _
            "heuristic" & vbTab & _
            "test1:surnameInAccountname" & vbTab & _
            "test2:firstNameInList" & vbTab & _
            "test3:surNameInList" & vbTab & _
            "test4:personalFieldsPresent" & vbTab & _
            "test5:keywordInList" & vbTab & _
            "test6:nonpersonFieldsPresent"
        Else
            Return "accountName" & vbTab & _
            "isPerson" & vbTab & _
            "isActive" & vbTab & _
            "isAdmin"
        End If
    End Function
    ''' <summary>
    ''' Scores one record with six counters and turns them into a heuristic of "person",
    ''' "non_person" or "?". The counters are: surname hits among substrings of account-name fields
    ''' (nameDictense), first-name and surname hits among words of givenName, description and
    ''' displayName, filled personal attribute columns, keyword hits among words of the DN name,
    ''' description and displayName, and filled non-person columns. Columns missing from
    ''' Form1.headerDict are skipped, except DN, whose absence is logged as fatal and leaves the
    ''' account name as "ERROR". The result starts with the account name taken from DN.
    ''' </summary>
    Public Function analyzePersonalData(ByRef lineArray() As String) As String
        ' Reused for three passes and cleared between them: account-name substrings, then
        ' personal-name words, then keyword words.
        Dim namesDict As New Dictionary(Of String, Integer)
        Dim returnLine As String
        Dim wasWritten As Boolean = False
        Dim getValue As String
        Dim nameDictense As Integer = 0
        Dim firstNameInList As Integer
        Dim surNameInList As Integer
        Dim isKeyWordInList As Integer
        Dim personalFieldsPresent As Integer
        Dim nonPersonFieldsPresent As Integer
        ' Stays "X" only until the decision table runs; the final catch-all rule always replaces
        ' it.
        Dim heuristic As String = "X"
        Dim thisName As String
        Dim tellScore As String = ""
        Dim sAMAccountName As String
        Dim getPersonValue As String
        Dim getAccountValue As String
        Dim accountInList As Boolean
        Dim resultCode As String = "--"

        ' Set values
        nameDictense = 0
        firstNameInList = 0
        surNameInList = 0
        personalFieldsPresent = 0
        nonPersonFieldsPresent = 0
        isKeyWordInList = 0
        thisName = "X"
        tellScore = ""
        namesDict.Clear()

        ' Add user name from DN
        If Form1.headerDict.ContainsKey("DN") Then
            ' The value from DN is both the report's account name and the first input for
            ' substring matching.
            getValue = Form1.getNamefromDN(lineArray(Form1.iDN))
            sAMAccountName = getValue
            fillDictionaryFromAccountName(getValue, namesDict)
        Else
            LogTextBox1.AppendText("Fatal error: " & vbCrLf)
            LogTextBox1.AppendText("DN column is missing in input file " & vbCrLf)
            sAMAccountName = "ERROR"
        End If
        ' Add user name from distinguishedName
        If Form1.headerDict.ContainsKey("distinguishedName") Then
            ' The same getNamefromDN extraction is applied to distinguishedName; when both columns
            ' hold the same name, the early return in fillDictionaryFromAccountName stops it from
            ' being expanded again.
            getValue = Form1.getNamefromDN(lineArray(Form1.idistinguishedName))
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Add user name from name
        If Form1.headerDict.ContainsKey("name") Then
            getValue = lineArray(Form1.iname)
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Add user name from cn
        If Form1.headerDict.ContainsKey("cn") Then
            getValue = lineArray(Form1.icn)
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Add user name from displayName
        If Form1.headerDict.ContainsKey("displayName") Then
            getValue = lineArray(Form1.headerDict("displayName"))
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Add user name from userPrincipalName
        If Form1.headerDict.ContainsKey("userPrincipalName") Then
            getValue = ""
            getPersonValue = lineArray(Form1.headerDict("userPrincipalName"))
            If Not getPersonValue = "" And getPersonValue.Contains("@") Then
                Dim myString() As String = Split(getPersonValue, "@")
                getValue = myString(0)
            Else
                getValue = getPersonValue
            End If
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Add user name from sAMAccountName
        If Form1.headerDict.ContainsKey("sAMAccountName") Then
            getValue = lineArray(Form1.headerDict("sAMAccountName"))
            If Not getValue = "" Then
                fillDictionaryFromAccountName(getValue, namesDict)
            End If
        End If

        ' Check if surname in account name
        tellScore = ""
        ' Counts every key in the set that is a known surname, so one name can score more than
        ' once when several of its substrings are surnames; rule 16 later depends on this count
        ' being exactly 1.
        For Each thisName In namesDict.Keys
            If surNamesDict.ContainsKey(thisName) Then
                nameDictense = nameDictense + 1
                If tellScore = "" Then
                    tellScore = thisName
                Else
                    tellScore = tellScore & "+" & thisName
                End If
            End If
        Next
        If debugThis Then
            ' The integer counters are used as Booleans here: any non-zero count writes the
            ' matched names joined by "+", and zero writes a placeholder.
            If nameDictense Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "---"
            End If
        End If

        ' now reuse dictionary to add givenName
        namesDict.Clear()

        ' Add personName from givenName
        If Form1.headerDict.ContainsKey("givenName") Then
            ' This second pass splits fields into whole words instead of substrings, so only
            ' complete words can match the first-name and surname lists.
            getValue = lineArray(Form1.headerDict("givenName"))
            If Not getValue = "" Then
                fillDictionaryFromPersonalName(getValue, namesDict)
            End If
        End If

        ' Add personName from description
        If Form1.headerDict.ContainsKey("description") Then
            getValue = lineArray(Form1.headerDict("description"))
            If Not getValue = "" Then
                fillDictionaryFromPersonalName(getValue, namesDict)
            End If
        End If

        ' Add personName from displayName
        If Form1.headerDict.ContainsKey("displayName") Then
            getValue = lineArray(Form1.headerDict("displayName"))
            If Not getValue = "" Then
                fillDictionaryFromPersonalName(getValue, namesDict)
            End If
        End If

        ' Check if first name in personName
        tellScore = ""
        ' Uses the same word set as the surname check below, so a word present in both lists
        ' raises both counters.
        For Each thisName In namesDict.Keys
            If firstNamesDict.ContainsKey(thisName) Then
                firstNameInList = firstNameInList + 1
                If tellScore = "" Then
                    tellScore = thisName
                Else
                    tellScore = tellScore & "+" & thisName
                End If
            End If
        Next
        If debugThis Then
            analyzePersonalData = analyzePersonalData & vbTab
            If firstNameInList Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "---"
            End If
        End If

        ' Check if surname in name in list of surnames
        tellScore = ""
        For Each thisName In namesDict.Keys
            If surNamesDict.ContainsKey(thisName) Then
                surNameInList = surNameInList + 1
                If tellScore = "" Then
                    tellScore = thisName
                Else
                    tellScore = tellScore & "+" & thisName
                End If
            End If
        Next
        If debugThis Then
            analyzePersonalData = analyzePersonalData & vbTab
            If surNameInList Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "---"
            End If
        End If

        ' Check if personal fields in name of person are not empty
        tellScore = ""
        ' Counts how many of the four attribute columns (givenName, physicalDeliveryOfficeName,
        ' initials, title) are non-empty, giving a value from 0 to 4; the values themselves are
        ' not compared with any list.
        If Form1.headerDict.ContainsKey("givenName") Then
            getValue = lineArray(Form1.headerDict("givenName"))
            If Not getValue = "" Then
                personalFieldsPresent = personalFieldsPresent + 1
                If tellScore = "" Then
                    tellScore = "givenName"
                Else
                    tellScore = tellScore & "+givenName"
                End If
            End If
        End If
        If Form1.headerDict.ContainsKey("physicalDeliveryOfficeName") Then
            getValue = lineArray(Form1.headerDict("physicalDeliveryOfficeName"))
            If Not getValue = "" Then
                personalFieldsPresent = personalFieldsPresent + 1
                If tellScore = "" Then
                    tellScore = "physDelivOfficeN"
                Else
                    tellScore = tellScore & "+physDelivOfficeN"
                End If
            End If
        End If
        If Form1.headerDict.ContainsKey("initials") Then
            getValue = lineArray(Form1.headerDict("initials"))
            If Not getValue = "" Then
                personalFieldsPresent = personalFieldsPresent + 1
                If tellScore = "" Then
                    tellScore = "initials"
                Else
                    tellScore = tellScore & "+initials"
                End If
            End If
        End If
        If Form1.headerDict.ContainsKey("title") Then
            getValue = lineArray(Form1.headerDict("title"))
            If Not getValue = "" Then
                personalFieldsPresent = personalFieldsPresent + 1
                If tellScore = "" Then
                    tellScore = "title"
                Else
                    tellScore = tellScore & "+ititle"
                End If
            End If
        End If
        If debugThis Then
            analyzePersonalData = analyzePersonalData & vbTab
            If personalFieldsPresent Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "-"
            End If
        End If

        ' now reuse dictionary to parse fields for non-person terms
        namesDict.Clear()

        ' Add personName from DN
        If Form1.headerDict.ContainsKey("DN") Then
            ' The third pass splits the DN name into words, unlike the first pass, which took its
            ' substrings, so keywords only match whole words.
            getValue = Form1.getNamefromDN(lineArray(Form1.iDN))
            sAMAccountName = getValue
            fillDictionaryFromPersonalName(getValue, namesDict)
        End If
        ' Add personName from description
        If Form1.headerDict.ContainsKey("description") Then
            getValue = lineArray(Form1.headerDict("description"))
            If Not getValue = "" Then
                fillDictionaryFromPersonalName(getValue, namesDict)
            End If
        End If

        ' Add personName from displayName
        If Form1.headerDict.ContainsKey("displayName") Then
            getValue = lineArray(Form1.headerDict("displayName"))
            If Not getValue = "" Then
                fillDictionaryFromPersonalName(getValue, namesDict)
            End If
        End If

        ' Check if personName in keywords
        tellScore = ""
        ' Each distinct word found in keywordsDict adds one, so a description that repeats a
        ' keyword counts it once.
        For Each thisName In namesDict.Keys
            If keywordsDict.ContainsKey(thisName) Then
                isKeyWordInList = isKeyWordInList + 1
                If tellScore = "" Then
                    tellScore = thisName
                Else
                    tellScore = tellScore & "+" & thisName
                End If
            End If
        Next
        If debugThis Then
            analyzePersonalData = analyzePersonalData & vbTab
            If isKeyWordInList Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "-"
            End If
        End If

        ' Check if non person fields in name of person are not empty
        tellScore = ""
        ' Only isCriticalSystemObject is checked, so this counter is 0 or 1, and any non-empty
        ' value sends the record to rule 05.
        If Form1.headerDict.ContainsKey("isCriticalSystemObject") Then
            getValue = lineArray(Form1.headerDict("isCriticalSystemObject"))
            If Not getValue = "" Then
                nonPersonFieldsPresent = nonPersonFieldsPresent + 1
                If tellScore = "" Then
                    tellScore = "isCritSysObj"
                Else
                    tellScore = tellScore & "+isCritSysObj"
                End If
            End If
        End If
        If debugThis Then
            analyzePersonalData = analyzePersonalData & vbTab
            If nonPersonFieldsPresent Then
                analyzePersonalData = analyzePersonalData & tellScore
            Else
                analyzePersonalData = analyzePersonalData & "-"
            End If
        End If

        ' Start applying the decision table: the first matching rule wins
        wasWritten = True

        ' set resultcode
        resultCode = "--"
        ' Nothing found at all
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList = 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            ' Each rule requires wasWritten to be True and clears it when it matches, so later
            ' rules are skipped. For example, counts of 1 account-name surname hit, 1 first name,
            ' 1 surname, 2 personal fields and no keywords or non-person fields fail rules 01 to
            ' 08 and stop at rule 09 with "person".
            heuristic = "?"
            resultCode = "01"
            wasWritten = False
        End If

        ' No first or surnames found but surname in account name
        If wasWritten And nameDictense > 0 And firstNameInList = 0 And surNameInList = 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "?"
            resultCode = "02"
            wasWritten = False
        End If

        ' First name found but nothing else
        If wasWritten And nameDictense = 0 And firstNameInList > 0 And surNameInList = 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "?"
            resultCode = "03"
            wasWritten = False
        End If
        ' Surname found but nothing else
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            ' Rules 01 to 04 mark a record "?" when exactly one kind of name evidence was found
            ' and every other counter is 0.
            heuristic = "?"
            resultCode = "04"
            wasWritten = False
        End If

        ' Non-person field filled
        If wasWritten And Not nonPersonFieldsPresent = 0 Then
            ' Checked before any of the name rules, so a filled non-person column outweighs all
            ' name matches.
            heuristic = "non_person"
            resultCode = "05"
            wasWritten = False
        End If

        ' More than 4 non-person keywords
        If wasWritten And isKeyWordInList > 4 Then
            ' Five or more keyword hits give "non_person" whatever names were found; as a result,
            ' the later rules that test for more than 3 keywords can only match exactly 4.
            heuristic = "non_person"
            resultCode = "06"
            wasWritten = False
        End If
        ' first name, surname and personal fields but more than 3 keywords
        If wasWritten And firstNameInList > 0 And surNameInList > 0 And personalFieldsPresent > 0 And isKeyWordInList > 3 Then
            ' Reached only with exactly 4 keyword hits, because rule 06 has already taken 5 or
            ' more.
            heuristic = "?"
            resultCode = "07"
            wasWritten = False
        End If
        ' Surname in account name, first name, surname, personal fields and keywords
        If wasWritten And nameDictense >= 1 And firstNameInList >= 1 And surNameInList >= 1 And personalFieldsPresent >= 1 And isKeyWordInList >= 1 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "08"
            wasWritten = False
        End If
        ' Surname in account name, first name, surname and personal fields but no keywords such as staff
        If wasWritten And nameDictense >= 1 And firstNameInList >= 1 And surNameInList >= 1 And personalFieldsPresent >= 1 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            ' Identical to rule 08 except that it requires no keywords, so full name evidence
            ' without keywords is classed "person".
            heuristic = "person"
            resultCode = "09"
            wasWritten = False
        End If
        ' Surname in account name, surname and personal fields but no first name or keywords
        If wasWritten And nameDictense > 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent > 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "10"
            wasWritten = False
        End If
        ' Surname in account name, first name and surname but no personal fields or keywords
        If wasWritten And nameDictense > 0 And firstNameInList > 0 And surNameInList > 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "11"
            wasWritten = False
        End If
        ' Surname in account name and surname but no first name, personal fields or keywords
        If wasWritten And nameDictense > 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent = 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "12"
            wasWritten = False
        End If
        ' Surname in account name, first name and personal fields but no keywords
        If wasWritten And nameDictense > 0 And firstNameInList > 0 And surNameInList = 0 And personalFieldsPresent > 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "13"
            wasWritten = False
        End If
        ' Exactly one personal field and keywords but no names
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList = 0 And personalFieldsPresent = 1 And isKeyWordInList > 0 And nonPersonFieldsPresent = 0 Then
            ' Keywords plus a single filled personal column and no names at all point away from a
            ' person.
            heuristic = "non_person"
            resultCode = "14"
            wasWritten = False
        End If
        ' First name, surname and personal fields but no keywords
        If wasWritten And nameDictense = 0 And firstNameInList > 0 And surNameInList > 0 And personalFieldsPresent > 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "15"
            wasWritten = False
        End If
        ' Exactly one surname and one personal field
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList = 1 And personalFieldsPresent = 1 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            ' Rule 16 needs exactly one surname word and exactly one personal field; two surname
            ' hits drop through to later rules.
            heuristic = "?"
            resultCode = "16"
            wasWritten = False
        End If
        ' Non-person keywords and less than three first names
        If wasWritten And firstNameInList < 3 And isKeyWordInList > 3 Then
            ' Like rule 07, this can only match 4 keyword hits, here combined with fewer than 3
            ' first-name hits.
            heuristic = "non_person"
            resultCode = "17"
            wasWritten = False
        End If

        ' Surname in account name, first name and surname
        If wasWritten And nameDictense > 0 And firstNameInList > 0 And surNameInList > 0 Then
            heuristic = "person"
            resultCode = "18"
            wasWritten = False
        End If
        ' or first name and surname
        If wasWritten And firstNameInList > 0 And surNameInList > 0 Then
            heuristic = "person"
            resultCode = "19"
            wasWritten = False
        End If
        ' or surname in account name and surname
        If wasWritten And nameDictense > 0 And surNameInList > 0 Then
            heuristic = "person"
            resultCode = "20"
            wasWritten = False
        End If
        ' or surname in account name and first name
        If wasWritten And nameDictense > 0 And firstNameInList > 0 Then
            heuristic = "person"
            resultCode = "21"
            wasWritten = False
        End If
        ' only keywords
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList = 0 And personalFieldsPresent >= 0 And isKeyWordInList > 0 And nonPersonFieldsPresent = 0 Then
            ' The personal-field condition (>= 0) holds for any count, so any record with
            ' keywords, no name hits and no non-person field ends here; rule 23 can therefore
            ' match only records that have surname hits.
            heuristic = "non_person"
            resultCode = "22"
            wasWritten = False
        End If
        ' only keywords and surname found
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent = 0 And isKeyWordInList > 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "non_person"
            resultCode = "23"
            wasWritten = False
        End If

        ' Surname and personal fields but no first name or keywords
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent > 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "24"
            wasWritten = False
        End If
        ' First name and personal fields but no surname or keywords
        If wasWritten And nameDictense = 0 And firstNameInList > 0 And surNameInList = 0 And personalFieldsPresent > 0 And isKeyWordInList = 0 And nonPersonFieldsPresent = 0 Then
            heuristic = "person"
            resultCode = "25"
            wasWritten = False
        End If
        ' Surname, one personal field and more than one keyword
        If wasWritten And nameDictense = 0 And firstNameInList = 0 And surNameInList > 0 And personalFieldsPresent = 1 And isKeyWordInList > 1 And nonPersonFieldsPresent = 0 Then
            heuristic = "non_person"
            resultCode = "26"
            wasWritten = False
        End If
        ' no match
        If wasWritten Then
            ' Catch-all: anything no earlier rule matched becomes "?" with code 99, so every
            ' record leaves with a heuristic and a code.
            heuristic = "?"
            resultCode = "99"
            wasWritten = False
        End If
        ' In debug mode the accumulated test columns follow the account name, heuristic and rule
        ' code; otherwise only the account name and heuristic are returned, and Run_Click appends
        ' the rest.
        If debugThis Then
            analyzePersonalData = sAMAccountName & vbTab & heuristic & vbTab & resultCode & vbTab & analyzePersonalData
        Else
            analyzePersonalData = sAMAccountName & vbTab & heuristic
        End If
        Return analyzePersonalData
    End Function
    ''' <summary>
    ''' Returns "active" only when the userAccountControl decoding reports the account as neither
    ''' disabled nor locked; any other text from the two Form1 helpers counts against it.
    ''' </summary>
    Public Function analyzeIsActive(ByRef lineArray() As String) As String
        Dim value1 As String
        Dim value2 As String
        Dim disabled As Boolean
        Dim locked As Boolean
        ' The helper's text is searched for "not_disabled"; InStr returns 0 when it is absent, and
        ' the account is then treated as disabled.
        value1 = Form1.getUserDisabledFromUserAccountControl(lineArray(Form1.iuserAccountControl))
        If InStr(value1, "not_disabled") > 0 Then
            disabled = False
        Else
            disabled = True
        End If
        ' The lock test also uses badPwdCount and the threshold held in
        ' Form1.control.badPasswordCount.
        value2 = Form1.getUserLockedOutFromUserAccountControlAndBadPwdCount(lineArray(Form1.iuserAccountControl), _
        lineArray(Form1.ibadPwdCount), Form1.control.badPasswordCount)
        If InStr(value2, "not_locked") > 0 Then
            locked = False
        Else
            locked = True
        End If
        ' Both conditions must be clear; a disabled but unlocked account reports "not_active".
        If disabled = False And locked = False Then
            Return "active"
        Else
            Return "not_active"
        End If
    End Function
    ''' <summary>
    ''' An empty adminCount gives "not_admin", and so does any count of 0 or below; only a positive
    ''' count gives "admin".
    ''' </summary>
    Public Function analyzeIsAdmin(ByRef lineArray() As String) As String
        If Not lineArray(Form1.iadminCount) = "" Then
            ' CInt throws on text that is not numeric, so a malformed adminCount value stops the
            ' run instead of being treated as "not_admin".
            If CInt(lineArray(Form1.iadminCount)) > 0 Then
                Return "admin"
            End If
        End If
        Return "not_admin"
    End Function

    ''' <summary>
    ''' Adds the lower-cased name and every substring left after cutting up to 3 characters in total
    ''' from its two ends, so a surname embedded in an account name can match a list entry. Names of
    ''' 3 characters or fewer are added whole only. If the full name is already a key, for example
    ''' as a substring added from an earlier field, the function returns without generating its
    ''' substrings.
    ''' </summary>
    Public Sub fillDictionaryFromAccountName(ByVal account As String, ByRef dictionary As Dictionary(Of String, Integer))
        Dim startPos, middleLength As Integer
        Dim endPos As Integer
        Dim maximumLenght As Integer
        Dim getSubstring As String
        Dim borderWidth As Integer = 3
        ' Lower-casing matches the keys that fillDictFromFile stores.
        account = account.ToLower
        If dictionary.ContainsKey(account) Then
            ' no need to do anything if name already in list
            Return
        Else
            dictionary.Add(account, 0)
        End If
        ' start from the beginning with length 1 to the end
        maximumLenght = account.Length - borderWidth
        ' For "asmith" (length 6) this gives 3, so up to 3 characters are cut in total. For "abcd"
        ' it gives 1, so borderWidth drops to 1 and only "abcd", "abc" and "bcd" are produced.
        If maximumLenght <= 0 Then
            Return
        ElseIf maximumLenght <= borderWidth Then
            borderWidth = maximumLenght
        ElseIf maximumLenght > borderWidth Then
            borderWidth = borderWidth
        End If
        ' depth 1: start from the left
        For startPos = 0 To borderWidth
            ' depth 2: from shortest to longest substring
            For middleLength = 0 To borderWidth
                ' depth 3: check whether substring still fits
                If startPos + middleLength <= borderWidth Then
                    ' initiate substring as whole name then cut it to the substring and add it to the dictionary
                    getSubstring = account
                    ' startPos characters come off the left and middleLength off the right, with
                    ' their sum at most borderWidth. For "asmith" that yields the 10 strings
                    ' asmith, asmit, asmi, asm, smith, smit, smi, mith, mit and ith, so "smith"
                    ' can hit the surname list.
                    endPos = getSubstring.Length
                    ' take substring from left (if startpos>0)
                    If startPos Then
                        ' Removing from the already-cut string is safe because startPos plus
                        ' middleLength never exceeds borderWidth, which is at most the name length
                        ' minus 3, so at least 3 characters always remain.
                        getSubstring = account.Remove(0, startPos)
                        endPos = getSubstring.Length
                    End If
                    ' take substring from right (if middleLength>0)
                    If middleLength Then
                        ' endPos is the length after the left cut, so this removes exactly
                        ' middleLength characters from the right.
                        getSubstring = getSubstring.Remove(endPos - middleLength)
                    End If
                    ' add substring to the dictionary
                    If dictionary.ContainsKey(getSubstring) Then
                        ' do nothing
                        ' account in the list already
                    Else
                        ' Substrings repeated across startPos and middleLength pairs, or left by
                        ' earlier fields, are added only once.
                        dictionary.Add(getSubstring, 0)
                    End If
                End If
            Next middleLength
        Next startPos
    End Sub
    ''' <summary>
    ''' Lower-cases the value, replaces the characters that the regular expression matches with
    ''' spaces, and adds each non-empty word as a key. A value that contains no space after the
    ''' replacement is added whole.
    ''' </summary>
    Public Sub fillDictionaryFromPersonalName(ByVal account As String, ByRef dictionary As Dictionary(Of String, Integer))
        Dim tempName As String
        Dim accountSplit() As String
        Dim accountNameCounter As Integer
        account = account.ToLower
        ' The bracketed pattern is a character class, and any character it matches becomes a word
        ' break.
        tempName = System.Text.RegularExpressions.Regex.Replace(account, "[,-_\/\{]", " ")
        ' InStr returns a 1-based position or 0, so a value is split only when it actually
        ' contains a space.
        If InStr(tempName, " ") > 0 Then
            accountSplit = Split(tempName, " ")
            For accountNameCounter = 0 To UBound(accountSplit)
                ' Consecutive separators leave empty elements after Split, e.g. "anna  berg" gives
                ' "anna", "" and "berg"; the empty ones are skipped.
                If Not accountSplit(accountNameCounter) = "" Then
                    If dictionary.ContainsKey(accountSplit(accountNameCounter)) Then
                    Else
                        dictionary.Add(accountSplit(accountNameCounter), 0)
                    End If
                End If
            Next accountNameCounter
        Else
            ' An unsplit value is added as it is, which can include the empty string when the
            ' whole value consisted of matched characters.
            If dictionary.ContainsKey(tempName) Then
            Else
                dictionary.Add(tempName, 0)
            End If
        End If
    End Sub
End Class
