' Reads a comma-separated csvde dump of a directory, checks its header and maps each column name
' to its position, keeps the well-formed rows in memory, and writes a set of tab-separated reports
' next to the input file. The File > Open handler drives everything. It fills the shared
' column-index fields and the control value, reads the rows while estimating the dump date, lets
' the operator confirm that date, and then makes one pass over the kept rows per object kind. Each
' writer method reads the shared index fields and adds to the shared statistics value, and the
' summary file is written last from what those passes collected. Helper functions turn
' userAccountControl bits, 100-nanosecond timestamps, whenCreated strings, SIDs and DNs into
' readable text, and all of them depend on the header mapping being filled first.
Imports System.IO
Imports System.Text

''' <summary>
''' Holds the parsed dump and every intermediate result in form fields, so the writer methods share
''' state through the form instead of through parameters. The public fields, such as
''' inputFileArrayList, headerDict, dumpdate and newdumpdate, can be reached from other forms.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' csvdeControls store general info for dump file
    ''' </summary>
    ''' <remarks></remarks>
    Structure csvdeControls
        ''' Full filename
        Dim fileName As String
        ''' Directoryname
        Dim directoryNameOnly As String
        ''' Filename root
        Dim fileNameOnly As String
        ''' Filename extension
        Dim fileExtensionOnly As String
        ''' Header in dump file correct
        Dim headerOK As Boolean
        ''' Has dump file logintimestamp field
        Dim lastLogonTimestampPresent As Boolean
        ''' Badpassword count to lockout user
        Dim badPasswordCount As Integer
        ''' Max days allowed for password age
        Dim maxPasswordAge As Integer
    End Structure

    ''' <summary>
    ''' csvdeStatistics store statistics, which are written to _11_statistics 
    ''' and used in other processing
    ''' </summary>
    ''' <remarks></remarks>
    Structure csvdeStatistics
        ''' <summary>
        ''' User counters. nrOfUsers is raised in the first pass over the rows and the others inside
        ''' writeUserData; all are reset before that pass, so a second File &gt; Open starts from
        ''' zero. Active plus NotActive adds up to the number of user rows.
        ''' </summary>
        Dim nrOfUsers As Integer
        Dim nrOfUsersActive As Integer
        Dim nrOfUsersNotActive As Integer
        Dim nrOfUsersLockedOut As Integer
        Dim nrOfUsersDisabled As Integer
        Dim nrOfUsersPasswordCannotChange As Integer
        Dim nrOfUsersPasswordCannotExpire As Integer
        Dim nrOfUsersAccountExpires As Integer
        ''' Nr of groups summed over all users, for mean membercount
        Dim nrOfGroupsPerUserTotal As Long
        ''' Nr of groups squared summed over all users, for sigma membercount
        Dim nrOfGroupsPerUserSquaredTotal As Long
        ''' dict with nr of groups per username (key), groups collected from memberOf
        Dim nrOfGroupsPerUserDict As SortedDictionary(Of String, Integer)
        ''' <summary>
        ''' Counted in the first pass. The split below is counted in the group pass over the same
        ''' rows, and each group adds to exactly one of the two, so security plus distribution
        ''' equals this count.
        ''' </summary>
        Dim nrOfGroups As Integer 'from DataFile groups
        Dim nrOfGroupsSecurity As Integer
        Dim nrOfGroupsDistribution As Integer

        ''' Nr of users sumemd over all groups, for mean membercount
        Dim nrOfUsersPerGroupTotal As Long
        ''' Nr of users squared summed over all groups, for sigma membercount
        Dim nrOfUsersPerGroupSquaredTotal As Long
        ''' dict with nr of users per groupname (key), users collected from member
        Dim nrOfUsersPerGroupDict As SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' nrOfComputers is counted in the first pass and the rest in writeComputerData; Active
        ''' plus NotActive equals the number of computer rows.
        ''' </summary>
        Dim nrOfComputers As Integer
        Dim nrOfComputersDisabled As Integer
        Dim nrOfComputersLockedOut As Integer
        Dim nrOfComputersActive As Integer
        Dim nrOfComputersNotActive As Integer
        Dim nrOfComputersPasswordCannotExpire As Integer
        Dim nrOfComputersPasswordCannotChange As Integer
        Dim nrOfComputersAccountExpires As Integer
        ''' OS-versions combined name, count
        Dim osVersionsComputers As SortedDictionary(Of String, Integer)

        ''' <summary>
        ''' Plain counts from the first pass; only the trusted-domain rows get a file of their own.
        ''' </summary>
        Dim nrOfPrintQueues As Integer
        Dim nrOfTrustedDomains As Integer
        Dim nrOfDomainPolicies As Integer
        Dim nrOfPolicies As Integer

        ''' These admin accounts are collecte din group analysis
        Dim specialAdminAccounts As SortedDictionary(Of String, String)

        ''' sorted dict lastlogontimestamp (days ago) , DN 
        Dim nrOfSleepingUsers As Integer
        ''' <summary>
        ''' Keyed by days since last logon, so users with the same day count share one entry and
        ''' their DNs are appended with a newline and a tab, which prints one DN per indented line.
        ''' </summary>
        Dim sleepingUsers As SortedDictionary(Of Integer, String)
        ''' sorted dict Name , description
        Dim nrOfSleepingUsersNeverLoggedOn As Integer
        ''' <summary>
        ''' Keyed by DN; the value is always 0 and only the keys are printed.
        ''' </summary>
        Dim sleepingUsersNeverLoggedOn As SortedDictionary(Of String, Integer)
        ''' dict password-set-days-ago , DN
        Dim nrOfSleepingUsersOldPassword As Integer
        ''' <summary>
        ''' Keyed by password age in days; DNs with the same age are joined the same way as
        ''' sleepingUsers.
        ''' </summary>
        Dim sleepingUsersOldPassword As SortedDictionary(Of Integer, String)
        ''' sorted dict lastlogondate (days ago) name
        Dim nrOfSleepingComputers As Integer
        ''' <summary>
        ''' Computers whose last logon is 150 or more days before the dump date, joined per day
        ''' count like the user lists.
        ''' </summary>
        Dim sleepingComputers As SortedDictionary(Of Integer, String)

        ''' sorted dict OU with users
        Dim UsersPerOU As SortedDictionary(Of String, Integer)
        ''' sorted dict OU with computers
        Dim ComputersPerOU As SortedDictionary(Of String, Integer)
        ''' sorted dict filer servername with nr of users
        Dim UsersPerFileServer As SortedDictionary(Of String, Integer)

        ''' sorted dict creation date, DN
        Dim nrOfChangemgmtUsers As Integer
        Dim nrOfChangemgmtGroups As Integer
        Dim nrOfChangemgmtComputers As Integer
        Dim nrOfChangemgmtOUs As Integer
        Dim nrOfChangemgmtPolicies As Integer
        ''' <summary>
        ''' Keyed by creation day at midnight. Objects created on the same day share one entry, and
        ''' each later DN is appended after a newline and a tab.
        ''' </summary>
        Dim changemgmtUsers As SortedDictionary(Of Date, String)
        Dim changemgmtGroups As SortedDictionary(Of Date, String)
        Dim changemgmtComputers As SortedDictionary(Of Date, String)
        Dim changemgmtOUs As SortedDictionary(Of Date, String)
        Dim changemgmtPolicies As SortedDictionary(Of Date, String)
    End Structure

    ''' <summary>
    ''' Handle from FreeFile, used only to test that the chosen file opens before anything else is
    ''' done.
    ''' </summary>
    Private fileNumber As Integer
    ''' <summary>
    ''' Input arraylist is filled with all rows from inputfile
    ''' </summary>
    ''' <remarks></remarks>
    Public inputFileArrayList As New ArrayList
    ''' <summary>
    ''' headerDict has headerfieldname, columnindex pairs. 
    ''' rows in inputFileArrayList are themselves arrays of string
    ''' </summary>
    ''' <remarks></remarks>
    Public headerDict As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Number of header fields; a data row that splits into a different count is rejected as a
    ''' header/line mismatch.
    ''' </summary>
    Private headerLength As Integer
    ''' <summary>
    ''' Header fields in file order. Written as the first row of the tab-separated copy and used as
    ''' the column titles of the file statistics.
    ''' </summary>
    Public headerArray() As String

    ''' <summary>
    ''' Current row when reading from file, used for loopcounting and dictionary keyvalue
    ''' </summary>
    ''' <remarks></remarks>
    Private line As String
    ''' <summary>
    ''' Current line number when filling inputFileArrayList
    ''' </summary>
    ''' <remarks></remarks>
    Private lineNr As Integer
    ''' <summary>
    ''' Current row's fields. It is also the loop variable of every For Each pass over
    ''' inputFileArrayList, so the writer methods receive whatever row the pass is on.
    ''' </summary>
    Private lineArray() As String
    ''' <summary>
    ''' objectCountDict is a dictionary of the objectclasses in the input file,
    ''' with a count of the number of objects. Used in file analysis and 
    ''' for deciding on processing actions
    ''' </summary>
    ''' <remarks></remarks>
    Public objectCountDict As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Date, actual last changedate found in file, used to estimate
    ''' todays date when calculating days since last action
    ''' </summary>
    ''' <remarks></remarks>
    Public guessForTodayDate As String
    ''' <summary>
    ''' Date, dump-date found in file, used to estimate todays date
    ''' when calculating days since last action
    ''' </summary>
    ''' <remarks></remarks>
    Public dateFromField As String
    ''' <summary>
    ''' Date, guessForTodayDate converted to date and checked by operators
    ''' </summary>
    ''' <remarks></remarks>
    Public dumpdate As DateTime
    ''' <summary>
    ''' Date, corrected by operator compared to dumpdate
    ''' </summary>
    ''' <remarks></remarks>
    Public newdumpdate As DateTime
    ''' <summary>
    ''' Complete name of output file
    ''' </summary>
    ''' <remarks></remarks>
    Private outputFileName As String
    ''' <summary>
    ''' start- end- and elapsedtime used when processing a file
    ''' </summary>
    ''' <remarks></remarks>
    Public startTime As TimeSpan
    Public endTime As TimeSpan
    Public elapsedTime As TimeSpan
    ''' <summary>
    ''' Sum of the time spent inside makeTabSeparated over all calls; the open handler does not
    ''' reset it, so it keeps growing across files.
    ''' </summary>
    Public totalTimeTabSeparated As TimeSpan

    ''' <summary>
    ''' Column positions looked up in headerDict when the header is read. Rows are string arrays
    ''' indexed by these values, and -1 marks an optional column that is absent.
    ''' </summary>
    Public iobjectClass As Integer
    Public iname As Integer
    Public icn As Integer
    Public idistinguishedName As Integer
    Public iDN As Integer
    Public igivenName As Integer
    Public isn As Integer
    Public idescription As Integer
    Public iuserAccountControl As Integer
    Public ibadPwdCount As Integer
    Public iadminCount As Integer

    ''' <summary>
    ''' Several of these, such as igroupType, imember, igPLink and iflatName, are looked up only
    ''' just before the pass that needs them. Those columns are therefore required only when that
    ''' pass runs, and iflatName only when a trustedDomain row exists.
    ''' </summary>
    Private idisplayName As Integer
    Private iinitials As Integer
    Private iwhenCreated As Integer
    Private ilastLogonTimestamp As Integer
    Private ipwdLastSet As Integer
    Private iobjectSid As Integer
    Private iwhenChanged As Integer
    Private iaccountExpires As Integer
    Private ilogonHours As Integer
    Private iuserWorkstations As Integer
    Private ihomeDrive As Integer
    Private ihomeDirectory As Integer
    Private iscriptPath As Integer
    Private igroupType As Integer
    Private imember As Integer
    Private imemberOf As Integer
    Private igPLink As Integer
    Private ioperatingSystem As Integer
    Private ioperatingSystemServicePack As Integer
    Private ioperatingSystemVersion As Integer
    Private iflatName As Integer

    ''' <summary>
    ''' Value-type structure. Its dictionaries are created fresh at the start of the pass that fills
    ''' them, so the statistics section must run after every pass whose dictionary it prints.
    ''' </summary>
    Private statistics As csvdeStatistics
    ''' <summary>
    ''' Only fileName is cleared at the start of an open. headerOK, the lastLogonTimestamp flag and
    ''' the policy numbers keep their last values until overwritten.
    ''' </summary>
    Public control As csvdeControls

    ''' <summary>
    ''' Runs the whole analysis for one dump. It validates the file, reads the header, reads and
    ''' filters the rows, confirms the dump date, makes one pass per object kind with each pass
    ''' writing its own numbered output file, and finally writes the statistics. Each step reads
    ''' form fields set by earlier steps, so passes must not be reordered without checking which
    ''' index fields, control values and dictionaries they use.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        'start with clean control
        control.fileName = ""

        ' The open file dialog
        OpenFileDialog1.CheckFileExists = True
        ' Only .txt files are listed, and CheckFileExists makes the dialog refuse names that do
        ' not exist.
        OpenFileDialog1.Filter = "Text files (*.txt)|*.TXT"
        ' The dialog result is not examined; whether to continue is decided by the FileName test
        ' that follows.
        OpenFileDialog1.ShowDialog()

        ' Check that the filename is not nothing
        If OpenFileDialog1.FileName Is Nothing OrElse OpenFileDialog1.FileName.Length = 0 Then
            ' Replaces the log text instead of appending, so each attempt starts a fresh log.
            LogTxtBox.Text = "ERROR: Invalid filename (empty string)" + vbNewLine
            Exit Sub
        Else
            LogTxtBox.Text = "File slected: " + vbNewLine
            LogTxtBox.AppendText(OpenFileDialog1.FileName + vbNewLine + vbNewLine)
        End If

        ' Try to open the file. If file cannot be opened, then an exception is thrown.
        Try
            ' Opening with the legacy VB file functions is only a probe. A locked or unreadable
            ' file fails here, with its message logged, before any output file is created.
            fileNumber = FreeFile()
            FileOpen(fileNumber, OpenFileDialog1.FileName, OpenMode.Input)
            ' fileName is set only after the probe succeeds, and the later check uses an empty
            ' value to refuse to go on.
            control.fileName = OpenFileDialog1.FileName
        Catch ex As System.Exception
            LogTxtBox.AppendText("ERROR: Cannot open file:" + vbNewLine + OpenFileDialog1.FileName + vbNewLine + ex.Message + vbNewLine)
            Exit Sub
        End Try

        ' Close the file and reopen, so only one file handle is used
        FileClose(fileNumber)

        ' Determine the file name
        Dim fileName1 As String
        fileName1 = control.fileName

        ' ****************** Read first line of the inputfile and process *******************

        ' Open file
        Dim objReader1 As New System.IO.StreamReader(fileName1)

        ' Count objectclasses
        objectCountDict.Clear()


        ' Read first line from file and check header
        line = objReader1.ReadLine()
        'check for wrong header
        control.headerOK = checkHeaderForEssentialFields(line)

        'clear headerDict and if header is OK read the indexnrs
        headerDict.Clear()
        ' checkHeaderForEssentialFields only tests that names occur as substrings somewhere in the
        ' header line. Every exact name looked up below must therefore still be a header field, or
        ' the dictionary lookup throws.
        If control.headerOK Then
            LogTxtBox.AppendText("Header format OK:" + vbNewLine)
            LogTxtBox.AppendText(line + vbNewLine + vbNewLine)
            'split the header and determine loop length
            headerArray = Split(line, ",")
            ' Split is done on plain commas. Header names are used as they appear, with no quote
            ' handling.
            headerLength = headerArray.Length
            For iHeader As Integer = 0 To headerArray.Length - 1
                ' Keys are the exact, case-sensitive field names. A header that repeats a name
                ' makes Add throw.
                headerDict.Add(headerArray(iHeader), iHeader)
            Next

            'fill the most important columns numbers using the headerDict
            'This is important, all the rest depends on it
            'Get value for key and assign to variable of same name
            idisplayName = headerDict("displayName")
            ' Required columns. Every writer indexes rows by these positions without checking them
            ' again.
            iDN = headerDict("DN")
            igivenName = headerDict("givenName")
            iwhenCreated = headerDict("whenCreated")
            iwhenChanged = headerDict("whenChanged")
            iuserAccountControl = headerDict("userAccountControl")
            iaccountExpires = headerDict("accountExpires")
            iname = headerDict("name")
            iobjectClass = headerDict("objectClass")
            idescription = headerDict("description")
            isn = headerDict("sn")
            iobjectSid = headerDict("objectSid")
            ibadPwdCount = headerDict("badPwdCount")
            ipwdLastSet = headerDict("pwdLastSet")
            ioperatingSystem = headerDict("operatingSystem")
            ioperatingSystemVersion = headerDict("operatingSystemVersion")
            iadminCount = headerDict("adminCount")
            imemberOf = headerDict("memberOf")

            'need flag for last logon, because it is often dropped
            If InStr(line, "lastLogonTimestamp", CompareMethod.Text) = 0 Then
                ' With no lastLogonTimestamp column, the flag makes the user and computer headers
                ' and rows leave out both logon columns, and the statistics write section 15
                ' instead of sections 13 and 14.
                control.lastLogonTimestampPresent = False
                ilastLogonTimestamp = -1
            Else
                control.lastLogonTimestampPresent = True
                ilastLogonTimestamp = headerDict("lastLogonTimestamp")
            End If

            'the belowfields are not essential and may not be present
            If headerDict.ContainsKey("initials") Then
                ' Optional columns get -1 when absent. composeUserHeader and writeUserData test
                ' the same -1 values, so the header and the row columns stay aligned.
                iinitials = headerDict("initials")
            Else
                iinitials = -1
            End If

            If headerDict.ContainsKey("logonHours") Then
                ilogonHours = headerDict("logonHours")
            Else
                ilogonHours = -1
            End If

            If headerDict.ContainsKey("userWorkstations") Then
                iuserWorkstations = headerDict("userWorkstations")
            Else
                iuserWorkstations = -1
            End If

            If headerDict.ContainsKey("homeDrive") Then
                ihomeDrive = headerDict("homeDrive")
            Else
                ihomeDrive = -1
            End If

            If headerDict.ContainsKey("homeDirectory") Then
                ihomeDirectory = headerDict("homeDirectory")
            Else
                ihomeDirectory = -1
            End If

            If headerDict.ContainsKey("scriptPath") Then
                iscriptPath = headerDict("scriptPath")
            Else
                iscriptPath = -1
            End If

            If headerDict.ContainsKey("operatingSystemServicePack") Then
                ioperatingSystemServicePack = headerDict("operatingSystemServicePack")
            Else
                ioperatingSystemServicePack = -1
            End If

            ' Kept for reference only; the analysis in this form finds objects through iDN.
            If headerDict.ContainsKey("cn") Then
                icn = headerDict("cn")
            Else
                icn = -1
            End If

            If headerDict.ContainsKey("distinguishedName") Then
                idistinguishedName = headerDict("distinguishedName")
            Else
                idistinguishedName = -1
            End If

        Else
            ' headerOK is set to False again so the check below stops the run and the file viewer
            ' refuses to open.
            LogTxtBox.AppendText("ERROR: Wrong header format:" + vbNewLine)
            LogTxtBox.AppendText(line + vbNewLine + vbNewLine)
            control.headerOK = False
        End If
        ' The header reader is closed because the file is read again from the top for the data
        ' rows.
        objReader1.Close()

        ' filestatistics - stores objectclass and nr of attributes
        Dim objectAttributeCount As New Dictionary(Of String, Integer())

        ' Check file oke
        If control.fileName = "" Or control.headerOK = False Then
            ' Reached when the probe open failed earlier or the header check failed, because
            ' fileName stays empty in the first case.
            MsgBox("Please select a valid csvde input file: " & vbNewLine & "Use FILE > OPEN first." & vbNewLine)
            Exit Sub
        End If

        ' input file is OK, start

        ' Determine dirname, filenameroot and extension
        control.directoryNameOnly = Path.GetDirectoryName(control.fileName)
        ' Output names are built as directory, backslash, root, suffix and the input's extension.
        ' For example, dumps\csvde.txt gives dumps\csvde_21_users.txt, so each run overwrites the
        ' previous run's outputs for the same input.
        control.fileNameOnly = Path.GetFileNameWithoutExtension(control.fileName)
        control.fileExtensionOnly = Path.GetExtension(control.fileName)

        ' Create output file
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_91_tabseparated" & control.fileExtensionOnly
        ' A StreamWriter created this way overwrites any existing file of that name.
        Dim objWriteTabSepFile As New System.IO.StreamWriter(outputFileName)

        ' Create output file
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_94_badinputlines" & control.fileExtensionOnly
        Dim objWriteBadFile As New System.IO.StreamWriter(outputFileName)

        ' Re-open file
        Dim objReader As New System.IO.StreamReader(fileName1)
        ' Cleared so that a second open does not add rows to those of the first file.
        inputFileArrayList.Clear()

        'get start time
        startTime = Now.TimeOfDay

        ' Fill arrayList to analyze entire file, maybe not the best way to
        ' handle the input but it works.
        LogTxtBox.AppendText("Reading file: " + vbNewLine)
        ' Legend for the progress characters appended while reading.
        LogTxtBox.AppendText(" . = read 100  lines" + vbNewLine)
        LogTxtBox.AppendText(" , = read 1000 lines" + vbNewLine)
        LogTxtBox.AppendText(" < = too short line " + vbNewLine)
        LogTxtBox.AppendText(" H = header/line length mismatch" + vbNewLine + vbNewLine)

        ' lineNr counts data rows only; the header row read next is skipped because it was handled
        ' above.
        lineNr = 0
        ' Discards the header row.
        line = objReader.ReadLine()

        'write header to file
        objWriteTabSepFile.WriteLine(Join(headerArray, vbTab))
        ' Must run after the directory and root names are set, because it builds the _93_header
        ' name from them.
        processHeader()

        Dim strObjectClass As String

        ' Reads the remaining lines until ReadLine returns Nothing at end of file.
        Do
            line = objReader.ReadLine()

            ' Test for null if end-of-file reached
            If line Is Nothing Then Exit Do
            lineNr = lineNr + 1

            'Show progress
            If (lineNr Mod 1000) = 0 Then
                ' Multiples of 1000 print a comma instead of a dot, so nine dots are followed by
                ' one comma.
                LogTxtBox.AppendText(",")
            ElseIf (lineNr Mod 100) = 0 Then
                LogTxtBox.AppendText(".")
            End If

            'Test minimum length of line
            If line.Length < 20 Then
                ' Lines under 20 characters are logged and skipped before splitting. They still
                ' count in lineNr, so they appear among the bad lines in the summary.
                LogTxtBox.AppendText("<")
                objWriteBadFile.WriteLine("Too short : " & line.Length & " at lineNr: " & lineNr)
                objWriteBadFile.WriteLine("Line      : " & line)
                Continue Do
            End If

            ' line is long enough, and can be processed.
            ' Make tab separated string
            Dim strTabseparated As String
            ' Commas outside quotes become tabs and the quote characters are dropped, so a quoted
            ' field that contains a comma stays one field after the split on tab.
            strTabseparated = makeTabSeparated(line)
            lineArray = strTabseparated.Split(Convert.ToChar(vbTab))
            ' Written before the length test, so the _91 copy also holds rows that are rejected
            ' just below.
            objWriteTabSepFile.WriteLine(Join(lineArray, vbTab))

            'Test lineArray, 1 for headers on every invidual line
            If lineArray.Length <> headerLength Then
                ' A row whose field count differs from the header would misplace every indexed
                ' column, so it is logged to _94 and left out of the analysis.
                LogTxtBox.AppendText("H")
                objWriteBadFile.WriteLine("Header/line length mismatch : " & headerLength & " <> " & lineArray.Length)
                objWriteBadFile.WriteLine("Line                        : " & line)
                Continue Do
            End If

            ' Add useful lines to fileArrayList
            inputFileArrayList.Add(lineArray)

            ' first line = first changedate
            If lineNr = 1 Then
                ' The first kept data row seeds both the current and the latest whenChanged
                ' values.
                dateFromField = lineArray(iwhenChanged)
                guessForTodayDate = lineArray(iwhenChanged)
            Else
                dateFromField = lineArray(iwhenChanged)
                ' whenChanged strings start with yyyymmddhhmmss, so an ordinal comparison follows
                ' time order. The result is below 1 when the current guess sorts before or equal
                ' to this row's value, so the latest whenChanged in the file is kept as the
                ' dump-date guess.
                If StrComp(guessForTodayDate, dateFromField, CompareMethod.Binary) < 1 Then
                    guessForTodayDate = dateFromField
                End If
            End If

            ' This value is not used further in the read loop; collectFileStatistics reads the
            ' class from the row itself.
            strObjectClass = lineArray(iobjectClass)
            'Object Count and Attribute Count by filling dictionaries
            collectFileStatistics(lineArray, iobjectClass, objectCountDict, objectAttributeCount)

            ' Loop until end of input-file
        Loop

        objReader.Close()

        ' ******************* Progress Information --  Read file *******************

        LogTxtBox.AppendText(vbNewLine + vbNewLine)

        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished reading file: " + vbNewLine)
        LogTxtBox.AppendText("Input lines: " & lineNr & vbNewLine)
        LogTxtBox.AppendText("Useful lines: " & inputFileArrayList.Count & vbNewLine)
        ' Input lines minus kept lines, which covers both too-short and mismatched rows.
        LogTxtBox.AppendText("Bad lines: " & lineNr - inputFileArrayList.Count & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        LogTxtBox.AppendText(vbNewLine)

        ' decodeWhenCreated keeps only the date part, as yyyy-mm-dd.
        LogTxtBox.AppendText("Guess for file dump date: " + decodeWhenCreated(guessForTodayDate) + vbNewLine)
        ' The yyyy-mm-dd string is converted implicitly to a DateTime at midnight of that day.
        dumpdate = decodeWhenCreated(guessForTodayDate)
        ' The operator sees the guessed date marked as today in the calendar.
        Dim CheckDumpDate As New CheckDumpDate
        CheckDumpDate.MonthCalendar1.SetDate(dumpdate)
        CheckDumpDate.MonthCalendar1.ShowTodayCircle = True
        CheckDumpDate.MonthCalendar1.TodayDate = dumpdate
        CheckDumpDate.MonthCalendar1.ShowToday = False
        'show dialog for operator
        CheckDumpDate.ShowDialog()

        'use operator date if different
        If newdumpdate <> dumpdate Then
            ' After the dialog closes, a newdumpdate that differs from the guess replaces it.
            ' Every days-ago and recently-created calculation below uses dumpdate.
            dumpdate = newdumpdate
            LogTxtBox.AppendText("Corrected guess for file dump date: " & dumpdate.Date & vbNewLine)
        End If

        LogTxtBox.AppendText(vbNewLine)

        ' ********************* Close open files *********************
        objWriteTabSepFile.Close()
        ' Both writers are closed here, before the analysis passes reuse outputFileName.
        objWriteBadFile.Close()

        ' *************************************************************
        ' *** Start: file statistics ***
        ' *************************************************************
        ' Create output file statistics and open a writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_92_filestatistics" & control.fileExtensionOnly
        ' Needs objectCountDict and objectAttributeCount, which the read loop filled.
        Dim objWriteFileStatistics As New System.IO.StreamWriter(outputFileName)
        writeFileStatistics(objWriteFileStatistics, objectCountDict, objectAttributeCount)
        objWriteFileStatistics.Close()
        ' *************************************************************
        ' *** End: file statistics ***
        ' *************************************************************

        ' *************************************************************
        ' *** Start: user analysis ***
        ' *************************************************************
        ' Create output file
        Dim strRecord As String = ""
        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start analyzing users:" + vbNewLine)
        ' Open a writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_21_users" & control.fileExtensionOnly
        ' The users file gets its header now and one row per user during the first pass.
        Dim writeUsers As New System.IO.StreamWriter(outputFileName)
        strRecord = composeUserHeader()
        writeUsers.WriteLine(strRecord)


        ' Analyze the arrayList
        lineNr = 0
        'Initialize counters
        statistics.nrOfUsers = 0
        ' statistics is a form field, so every counter and dictionary this pass touches is reset
        ' or recreated to avoid carrying totals from a previous file.
        statistics.nrOfGroups = 0
        statistics.nrOfComputers = 0
        statistics.nrOfPrintQueues = 0
        statistics.nrOfTrustedDomains = 0
        statistics.nrOfPolicies = 0
        statistics.nrOfDomainPolicies = 0
        statistics.nrOfUsersNotActive = 0
        statistics.nrOfUsersActive = 0
        statistics.nrOfUsersDisabled = 0
        statistics.nrOfUsersLockedOut = 0
        statistics.nrOfUsersPasswordCannotChange = 0
        statistics.nrOfUsersPasswordCannotExpire = 0
        statistics.nrOfUsersAccountExpires = 0
        'create userlist
        statistics.nrOfSleepingUsers = 0
        ' These dictionaries must exist before the pass, because writeUserData adds to them
        ' without creating them.
        statistics.sleepingUsers = New SortedDictionary(Of Integer, String)
        statistics.nrOfChangemgmtUsers = 0
        statistics.changemgmtUsers = New SortedDictionary(Of Date, String)
        statistics.UsersPerOU = New SortedDictionary(Of String, Integer)
        statistics.UsersPerFileServer = New SortedDictionary(Of String, Integer)
        statistics.nrOfSleepingUsersNeverLoggedOn = 0
        statistics.sleepingUsersNeverLoggedOn = New SortedDictionary(Of String, Integer)
        statistics.nrOfSleepingUsersOldPassword = 0
        statistics.sleepingUsersOldPassword = New SortedDictionary(Of Integer, String)
        ' Sums over all users that feed the mean and sigma of groups per user in statistics
        ' section 01.
        statistics.nrOfGroupsPerUserSquaredTotal = 0
        statistics.nrOfGroupsPerUserTotal = 0
        statistics.nrOfGroupsPerUserDict = New SortedDictionary(Of String, Integer)

        ' input is filled and understood: start analysis of objects
        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            ' Exact, case-sensitive match on the objectClass field. A domainDNS row also sets
            ' control.badPasswordCount and control.maxPasswordAge, so user rows read before it is
            ' met are judged with the values control held until then.
            Select Case strObjectClass
                ' Domain policies
                Case "domainDNS"
                    'write domain policies to separate file
                    writeDomainPolicy(lineArray)
                    ' Users
                Case "user"
                    ' collect user data in outputfile and
                    ' count number of user objects
                    writeUserData(lineArray, writeUsers)
                    ' Counts every user row, whether active or not.
                    statistics.nrOfUsers = statistics.nrOfUsers + 1
                    ' Groups
                Case "group"
                    ' Groups, computers and the other kinds are only counted in this pass; their
                    ' detailed rows are written in the passes that follow.
                    statistics.nrOfGroups = statistics.nrOfGroups + 1
                    ' Computers
                Case "computer"
                    statistics.nrOfComputers = statistics.nrOfComputers + 1
                    ' Printqueues
                Case "printQueue"
                    statistics.nrOfPrintQueues = statistics.nrOfPrintQueues + 1
                    'trustedDomains do not have users, so no username is gathered
                Case "trustedDomain"
                    statistics.nrOfTrustedDomains = statistics.nrOfTrustedDomains + 1
                    ' Domainpolicies
                Case "domainPolicy"
                    statistics.nrOfDomainPolicies = statistics.nrOfDomainPolicies + 1
                    ' Group policies
                Case "groupPolicyContainer"
                    statistics.nrOfPolicies = statistics.nrOfPolicies + 1
                Case Else
                    'other objects are not analyzed
            End Select

            'Show progress
            lineNr = lineNr + 1

        Next

        ' These timestamps are time-of-day values, so a pass that crosses midnight reports a
        ' negative duration.
        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing users: " + vbNewLine)
        LogTxtBox.AppendText("Lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeUsers.Close()
        ' *************************************************************
        ' *** End: user analysis ***
        ' *************************************************************

        ' *************************************************************
        ' *** Start: group analysis ***
        ' *************************************************************
        ' Create output strings
        Dim strOutputLine1 As String
        strOutputLine1 = ""

        'membersList changed to member for groups in memberlist, and memberOf for groups in memberOf
        igroupType = headerDict("groupType")
        ' Looked up only now, so a dump without groupType or member columns gets through the user
        ' pass and then throws here.
        imember = headerDict("member")

        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start analyzing groups: " + vbNewLine)
        ' Create output file and open writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_22_groups_with_members" & control.fileExtensionOnly
        ' Two outputs from one pass: one row per member in _22 and one row per parent group in
        ' _23.
        Dim writeGroupsWithMembers As New System.IO.StreamWriter(outputFileName)
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_23_groups_with_memberof" & control.fileExtensionOnly
        Dim writeGroupsWithMemberOf As New System.IO.StreamWriter(outputFileName)

        'write header for group member and memberOf output
        strOutputLine1 = "groupName" + vbTab + "description" + vbTab + "groupOU" + vbTab + _
                         "groupType" + vbTab + "groupScope" + vbTab + "whenCreated" + vbTab + _
                         "nrOfMembers" + vbTab + "memberNr" + vbTab + "memberName" + vbTab + _
                         "memberOU"
        ' The first six column titles are shared by both files, because writeGroupDataWithMembers
        ' builds that part once per group.
        writeGroupsWithMembers.WriteLine(strOutputLine1)
        strOutputLine1 = "groupName" + vbTab + "description" + vbTab + "groupOU" + vbTab + _
                         "groupType" + vbTab + "groupScope" + vbTab + "whenCreated" + vbTab + _
                         "nrOfParents" + vbTab + "parentNr" + vbTab + "parentGroup_Name" + vbTab + _
                         "parentGroup_OU"
        writeGroupsWithMemberOf.WriteLine(strOutputLine1)

        ' Reset here and not before the first pass, because only writeGroupDataWithMembers adds to
        ' these.
        statistics.nrOfGroupsSecurity = 0
        statistics.nrOfGroupsDistribution = 0

        'create dict for changemanagement on new groups
        statistics.nrOfChangemgmtGroups = 0
        ' Filled by writeGroupDataWithMembers for groups created in the days before the dump date.
        statistics.changemgmtGroups = New SortedDictionary(Of Date, String)

        'create special administrator dict
        statistics.specialAdminAccounts = New SortedDictionary(Of String, String)

        'create group member statistics, initialize
        statistics.nrOfUsersPerGroupSquaredTotal = 0
        ' Sums that feed the users-per-group mean and sigma in statistics section 02.
        statistics.nrOfUsersPerGroupTotal = 0
        statistics.nrOfUsersPerGroupDict = New SortedDictionary(Of String, Integer)

        lineNr = 0
        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            ' Only group rows reach the writer; every other class is skipped in this pass.
            If strObjectClass = "group" Then
                ' collect data in outputfile
                writeGroupDataWithMembers(lineArray, writeGroupsWithMembers, writeGroupsWithMemberOf)
            End If

            'Show progress
            lineNr = lineNr + 1

        Next

        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing groups: " + vbNewLine)
        LogTxtBox.AppendText("Lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeGroupsWithMembers.Close()
        writeGroupsWithMemberOf.Close()
        ' *************************************************************
        ' *** End: group analysis ***
        ' *************************************************************


        ' *************************************************************
        ' *** Start: GroupPolicy analysis ***
        ' *************************************************************
        ' read groupPolicyContainers from file

        ' Create output string
        Dim strOutputLine3 As String
        strOutputLine3 = ""

        'For displayname lookup for GPLinks in OU's create dictionary
        Dim ObjectDict As New Dictionary(Of String, String)

        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start analyzing GroupPolicies: " + vbNewLine)
        ' Create output file and open writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_26_grouppolicies" & control.fileExtensionOnly
        ' Rows from this pass also fill ObjectDict, which the OU pass reads to name linked
        ' policies.
        Dim writeGroupPolicies As New System.IO.StreamWriter(outputFileName)

        'write header for group policy output
        strOutputLine3 = "GPO_Name" + vbTab + "GPO_SID" + vbTab + "description" + vbTab _
                        + "whenCreated" + vbTab + "whenChanged"
        writeGroupPolicies.WriteLine(strOutputLine3)
        ' Looked up again; it holds the same position that was set when the header was read.
        iwhenChanged = headerDict("whenChanged")
        statistics.nrOfChangemgmtPolicies = 0
        statistics.changemgmtPolicies = New SortedDictionary(Of Date, String)

        lineNr = 0

        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            ' This pass must run before the OU pass. writeGPOData fills ObjectDict with display
            ' names keyed by lower-case GUID, and without it every OU link would show
            ' gpo_name_notfound.
            If strObjectClass = "groupPolicyContainer" Then
                'Get Group policy name 
                writeGPOData(lineArray, writeGroupPolicies, ObjectDict)
            End If
            'Show progress
            lineNr = lineNr + 1

        Next

        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing GroupPolicies: " + vbNewLine)
        LogTxtBox.AppendText("Total lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeGroupPolicies.Close()
        ' *************************************************************
        ' *** End: Group policy analysis ***
        ' *************************************************************

        ' *************************************************************
        ' *** Start: OU analysis ***
        ' *************************************************************
        ' Create output string
        Dim strOutputLine4 As String
        strOutputLine4 = ""

        'get start time
        startTime = Now.TimeOfDay

        ' Create output file and open writer
        LogTxtBox.AppendText("Start analyzing OU's: " + vbNewLine)
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_25_organisationalunits" & control.fileExtensionOnly
        Dim writeOUs As New System.IO.StreamWriter(outputFileName)

        'write header for OU output
        strOutputLine4 = "OU" + vbTab + "description" + vbTab _
                        + "whenCreated" + vbTab + "nr_of_GPLinks" + vbTab + "GPLink_nr" + vbTab _
                        + "GPO_Name" + vbTab + "GPO_SID" + vbTab + "SID_Nr"
        writeOUs.WriteLine(strOutputLine4)
        ' Looked up only when this pass starts, so the gPLink column is required from here on.
        igPLink = headerDict("gPLink")
        statistics.nrOfChangemgmtOUs = 0
        statistics.changemgmtOUs = New SortedDictionary(Of Date, String)

        lineNr = 0

        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            ' Only organizationalUnit rows are written. Their names are built by getOUfromDN from
            ' their own DN.
            If strObjectClass = "organizationalUnit" Then
                'Get OU data with linked group policies
                writeOUData(lineArray, writeOUs, ObjectDict)
            End If
            'Show progress
            lineNr = lineNr + 1

        Next

        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing OU's: " + vbNewLine)
        LogTxtBox.AppendText("Total lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeOUs.Close()
        ' *************************************************************
        ' *** End: OU analysis ***
        ' *************************************************************

        ' *************************************************************
        ' *** Start: computer analysis ***
        ' *************************************************************
        ' Create output strings
        Dim strOutputLine5 As String
        strOutputLine5 = ""

        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start analyzing Computers: " + vbNewLine)
        ' Create output file and open writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_24_computers" & control.fileExtensionOnly
        Dim writeComputers As New System.IO.StreamWriter(outputFileName)
        ' composeComputerHeader and writeComputerData test the same flags, so the header columns
        ' match the row columns.
        strOutputLine5 = composeComputerHeader()
        writeComputers.WriteLine(strOutputLine5)

        ' Computer counters and dictionaries are reset here because writeComputerData is their
        ' only writer.
        statistics.nrOfComputersDisabled = 0
        statistics.nrOfComputersLockedOut = 0
        statistics.nrOfComputersActive = 0
        statistics.nrOfComputersNotActive = 0
        statistics.nrOfComputersPasswordCannotExpire = 0
        statistics.nrOfComputersPasswordCannotChange = 0
        statistics.nrOfComputersAccountExpires = 0
        ' Keys combine the operating system, version and service pack text, and section 03 of the
        ' statistics lists each key with its count.
        statistics.osVersionsComputers = New SortedDictionary(Of String, Integer)

        'create computerlist
        statistics.nrOfSleepingComputers = 0
        statistics.sleepingComputers = New SortedDictionary(Of Integer, String)

        'create changemgmtlist
        statistics.nrOfChangemgmtComputers = 0
        statistics.changemgmtComputers = New SortedDictionary(Of Date, String)

        'create OU-list
        statistics.ComputersPerOU = New SortedDictionary(Of String, Integer)

        lineNr = 0
        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            ' Only computer rows are analysed; nrOfComputers was already counted in the first
            ' pass.
            If strObjectClass = "computer" Then
                ' collect computer data in outputfile
                writeComputerData(lineArray, writeComputers)
            End If

            'Show progress
            lineNr = lineNr + 1

        Next

        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing Computers: " + vbNewLine)
        LogTxtBox.AppendText("Total lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeComputers.Close()

        ' *************************************************************
        ' *** End: computer analysis ***
        ' *************************************************************

        ' ****************************************************************
        ' Start: trusted domains output (small file)
        ' ****************************************************************
        Dim strOutputLine6 As String
        strOutputLine6 = ""

        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start analyzing trusted domains: " + vbNewLine)
        ' Create output file and open writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_13_trusteddomains" & control.fileExtensionOnly
        Dim writeTrustedDomains As New System.IO.StreamWriter(outputFileName)
        strOutputLine6 = "name" + vbTab + "flatname" + vbTab + "whenCreated"
        writeTrustedDomains.WriteLine(strOutputLine6)

        lineNr = 0
        For Each lineArray In inputFileArrayList
            strObjectClass = lineArray(iobjectClass)
            If strObjectClass = "trustedDomain" Then
                ' collect trusted domain data in outputfile
                iflatName = headerDict("flatName")
                ' flatName is looked up inside the loop, so the column is needed only when a
                ' trustedDomain row exists. whenCreated is reduced to yyyy-mm-dd.
                writeTrustedDomains.WriteLine(lineArray(iname) & vbTab & _
                                               lineArray(iflatName) & vbTab & _
                                               decodeWhenCreated(lineArray(iwhenCreated)))
            End If
            'Show progress
            lineNr = lineNr + 1
        Next
        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished analyzing trusted domains: " + vbNewLine)
        LogTxtBox.AppendText("Total lines: " & lineNr & vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeTrustedDomains.Close()

        ' ****************************************************************
        ' End: trusted domains output (small file)
        ' ****************************************************************

        ' *************************************************************
        ' *** Start: statistics ***
        ' *************************************************************
        ' write statistics we have, others do not exist
        Dim strStatistics As String = ""
        ' Each section of the statistics file starts with a two-digit number followed by this
        ' separator, so readers can split the file by section.
        Dim strLine As String = " =========" + vbTab + "==========="

        'get start time
        startTime = Now.TimeOfDay

        LogTxtBox.AppendText("Start writing statistics: " + vbNewLine)
        ' Create output file and open writer
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_11_statistics" & control.fileExtensionOnly
        ' The summary file is written in numbered sections from the counters and dictionaries that
        ' the earlier passes filled.
        Dim writeStatistics As New System.IO.StreamWriter(outputFileName)
        writeStatistics.WriteLine("Statistics:" & vbTab & "Data")
        writeStatistics.WriteLine("01" & strLine)
        writeStatistics.WriteLine("Users:" & vbTab & statistics.nrOfUsers)
        writeStatistics.WriteLine("Users Active:" & vbTab & statistics.nrOfUsersActive)
        writeStatistics.WriteLine("Users Not Active:" & vbTab & statistics.nrOfUsersNotActive)
        writeStatistics.WriteLine("Users Disabled:" & vbTab & statistics.nrOfUsersDisabled)
        writeStatistics.WriteLine("Users Locked Out:" & vbTab & statistics.nrOfUsersLockedOut)
        writeStatistics.WriteLine("Users Cannot Change Password:" & vbTab & statistics.nrOfUsersPasswordCannotChange)
        writeStatistics.WriteLine("Users Password Never Expires:" & vbTab & statistics.nrOfUsersPasswordCannotExpire)
        writeStatistics.WriteLine("Users Account Expires:" & vbTab & statistics.nrOfUsersAccountExpires)

        'calculate meanmemebercount
        ' sigma = sqrt ( nrOfUsers*nrOfGroupsPerUserSquaredTotal - SQR(nrOfGroupsPerUserTotal))
        '            / SQR(nrOfUsers))
        Dim mean1 As Long
        Dim sigma1 As Long
        Dim sigmaPart1 As Long
        Dim sigmaPart2 As Long
        Dim sigmaPart3 As Long

        ' Dividing two Long values with the / operator gives a Double, and CInt rounds half to
        ' even: a total of 7 over 2 users gives 4, and 5 over 2 gives 2.
        mean1 = CInt(statistics.nrOfGroupsPerUserTotal / statistics.nrOfUsers)
        ' Population standard deviation as sqrt((n * sum of squares - square of sum) / n squared).
        ' For groups-per-user values 1, 2 and 3: 3 * 14 = 42, 6 * 6 = 36, 3 * 3 = 9, and sqrt(6 /
        ' 9) is about 0.82.
        sigmaPart1 = statistics.nrOfUsers * statistics.nrOfGroupsPerUserSquaredTotal
        sigmaPart2 = statistics.nrOfGroupsPerUserTotal * statistics.nrOfGroupsPerUserTotal
        sigmaPart3 = statistics.nrOfUsers * statistics.nrOfUsers

        ' The square root is assigned to a Long, so it is rounded: the 0.82 of the example becomes
        ' 1.
        sigma1 = Math.Sqrt((sigmaPart1 - sigmaPart2) / sigmaPart3)

        writeStatistics.WriteLine("Mean Groups per User:" & vbTab & mean1)
        writeStatistics.WriteLine("Sigma Groups per User:" & vbTab & CInt(sigma1))
        ' Saved because mean1 and sigma1 are reused for the users-per-group figures, while section
        ' 21 still needs the groups-per-user values.
        Dim meanGroupsPerUser As Long = mean1
        Dim sigmaGroupsPerUser As Long = sigma1
        writeStatistics.WriteLine("02" & strLine)
        writeStatistics.WriteLine("Groups:" & vbTab & statistics.nrOfGroups)
        writeStatistics.WriteLine("Groups Security:" & vbTab & statistics.nrOfGroupsSecurity)
        writeStatistics.WriteLine("Groups Distribution:" & vbTab & statistics.nrOfGroupsDistribution)

        'calculate meanmembercount
        ' sigma = sqrt ( nrOfGroups*nrOfUsersPerGroupSquaredTotal - SQR(nrOfUsersPerGroupTotal))
        '            / SQR(nrOfGroups))
        mean1 = CInt(statistics.nrOfUsersPerGroupTotal / statistics.nrOfGroups)
        ' nrOfUsersPerGroupTotal counts every member entry of a group, including nested groups and
        ' computers. Groups without members add nothing to it but still count in nrOfGroups, which
        ' lowers the mean.
        writeStatistics.WriteLine("Mean Users per Group:" & vbTab & mean1)
        ' Same formula as for groups per user, with groups as the population.
        sigmaPart1 = statistics.nrOfGroups * statistics.nrOfUsersPerGroupSquaredTotal
        sigmaPart2 = statistics.nrOfUsersPerGroupTotal * statistics.nrOfUsersPerGroupTotal
        sigmaPart3 = statistics.nrOfGroups * statistics.nrOfGroups

        sigma1 = Math.Sqrt((sigmaPart1 - sigmaPart2) / sigmaPart3)

        writeStatistics.WriteLine("Sigma Users per Group:" & vbTab & CInt(sigma1))
        writeStatistics.WriteLine("03" & strLine)

        writeStatistics.WriteLine("Computers:" & vbTab & statistics.nrOfComputers)
        'write os and version counts
        If statistics.osVersionsComputers.Count > 0 Then
            ' SortedDictionary enumerates its keys in sorted order, so the operating-system lines
            ' come out alphabetically.
            For Each key As String In statistics.osVersionsComputers.Keys
                writeStatistics.WriteLine(key & ":" & vbTab & statistics.osVersionsComputers(key))
            Next
        End If
        writeStatistics.WriteLine("Printqueues:" & vbTab & statistics.nrOfPrintQueues)
        writeStatistics.WriteLine("04" & strLine)

        writeStatistics.WriteLine("Computers Active:" & vbTab & statistics.nrOfComputersActive)
        writeStatistics.WriteLine("Computers Not Active:" & vbTab & statistics.nrOfComputersNotActive)
        writeStatistics.WriteLine("Computers Disabled:" & vbTab & statistics.nrOfComputersDisabled)
        writeStatistics.WriteLine("Computers Locked Out:" & vbTab & statistics.nrOfComputersLockedOut)
        writeStatistics.WriteLine("Computers Cannot Change Password:" & vbTab & statistics.nrOfComputersPasswordCannotChange)
        writeStatistics.WriteLine("Computers Password Never Expires:" & vbTab & statistics.nrOfComputersPasswordCannotExpire)
        writeStatistics.WriteLine("Computers Account Expires:" & vbTab & statistics.nrOfComputersAccountExpires)

        writeStatistics.WriteLine("05" & strLine)
        writeStatistics.WriteLine("Trusted Domains:" & vbTab & statistics.nrOfTrustedDomains)
        writeStatistics.WriteLine("Domain Policies:" & vbTab & statistics.nrOfDomainPolicies)
        writeStatistics.WriteLine("Group Policies:" & vbTab & statistics.nrOfPolicies)

        writeStatistics.WriteLine("06" & strLine)
        ' Keys are the group name and member text joined by a tab, so each line holds the
        ' admin-group name, a tab and one member.
        If statistics.specialAdminAccounts.Count > 0 Then
            writeStatistics.WriteLine("Special Administrative Accounts:" & vbTab & statistics.specialAdminAccounts.Count)
            For Each key As String In statistics.specialAdminAccounts.Keys
                writeStatistics.WriteLine(key)
            Next key
        End If

        writeStatistics.WriteLine("07" & strLine)
        ' Keys are OU paths built by getOUfromDN, or not_in_OU for users outside any OU.
        writeStatistics.WriteLine("Nr of OU's that contain Users:" & vbTab & statistics.UsersPerOU.Count)
        'print list ou per name
        If statistics.UsersPerOU.Count > 0 Then
            For Each key As String In statistics.UsersPerOU.Keys
                If statistics.UsersPerOU(key) > 0 Then
                    writeStatistics.WriteLine(key & ":" & vbTab & statistics.UsersPerOU(key))
                End If
            Next key
        End If

        writeStatistics.WriteLine("08" & strLine)
        writeStatistics.WriteLine("Nr of OU's that contain Computers:" & vbTab & statistics.ComputersPerOU.Count)
        'print list ou per name
        If statistics.ComputersPerOU.Count > 0 Then
            For Each key As String In statistics.ComputersPerOU.Keys
                If statistics.ComputersPerOU(key) > 0 Then
                    writeStatistics.WriteLine(key & ":" & vbTab & statistics.ComputersPerOU(key))
                End If
            Next key
        End If
        'print list if file servers
        If statistics.UsersPerFileServer.Count > 0 Then
            ' UsersPerFileServer gets an entry for every user whenever the homeDirectory column
            ' exists, including a no_homedirectory entry, so this section appears whenever that
            ' column is present.
            writeStatistics.WriteLine("09" & strLine)
            writeStatistics.WriteLine("Nr of File Servers:" & vbTab & statistics.UsersPerFileServer.Count)
            writeStatistics.WriteLine("Nr of File Server Users:" & vbTab)
            For Each key As String In statistics.UsersPerFileServer.Keys
                If statistics.UsersPerFileServer(key) > 0 Then
                    writeStatistics.WriteLine(key & vbTab & statistics.UsersPerFileServer(key))
                End If
            Next key
        End If

        writeStatistics.WriteLine("10" & strLine)
        writeStatistics.WriteLine("*** Important:" & vbTab & "***")
        ' Printed in the current culture's short date format, unlike the unpadded year-month-day
        ' lists further down.
        writeStatistics.WriteLine("Guess for file dump date:" & vbTab & dumpdate.Date)
        writeStatistics.WriteLine("Date calculations depend on this!" & vbTab)

        writeStatistics.WriteLine("11" & strLine)
        ' Despite the label, the users listed here are those with a pwdLastSet of 0, as decided in
        ' writeUserData.
        writeStatistics.WriteLine("Active accounts - never logged on:" & vbTab & statistics.nrOfSleepingUsersNeverLoggedOn)
        If statistics.nrOfSleepingUsersNeverLoggedOn > 0 Then
            For Each key As String In statistics.sleepingUsersNeverLoggedOn.Keys
                writeStatistics.WriteLine(vbTab & key)
            Next
        End If

        writeStatistics.WriteLine("12" & strLine)
        ' Each line is a password age in days followed by the DNs with that age. The test in
        ' writeUserData is age greater than twice control.maxPasswordAge.
        writeStatistics.WriteLine("Active accounts - password older > 2*pwd-age:" & vbTab & statistics.nrOfSleepingUsersOldPassword)
        'print list
        If statistics.nrOfSleepingUsersOldPassword > 0 Then
            For Each key1 As Integer In statistics.sleepingUsersOldPassword.Keys
                writeStatistics.WriteLine(key1 & ":" & vbTab & statistics.sleepingUsersOldPassword(key1))
            Next key1
        End If

        ' The logon-based sections exist only when the dump had a lastLogonTimestamp column;
        ' otherwise section 15 says so.
        If control.lastLogonTimestampPresent = True Then
            writeStatistics.WriteLine("13" & strLine)
            ' writeUserData lists active users whose last logon was 100 or more days before the
            ' dump date, because its test is greater than 99.
            writeStatistics.WriteLine("Active accounts - not logged in > 100 days:" & vbTab & statistics.nrOfSleepingUsers)
            'print userlist
            If statistics.sleepingUsers.Count > 0 Then
                For Each key2 As Integer In statistics.sleepingUsers.Keys
                    writeStatistics.WriteLine(key2 & ":" & vbTab & statistics.sleepingUsers(key2))
                Next key2
            End If

            writeStatistics.WriteLine("14" & strLine)
            ' writeComputerData's test is greater than 149, so this lists computers at 150 or more
            ' days, whether active or not.
            writeStatistics.WriteLine("Computers - not logged in > 150 days:" & vbTab & statistics.nrOfSleepingComputers)
            'print computerlist
            If statistics.sleepingComputers.Count > 0 Then
                For Each key3 As Integer In statistics.sleepingComputers.Keys
                    writeStatistics.WriteLine(key3 & ":" & vbTab & statistics.sleepingComputers(key3))
                Next key3
            End If
        Else
            writeStatistics.WriteLine("15" & strLine)
            writeStatistics.WriteLine("The *lastLogonTimestamp* is not present." & vbTab)
        End If

        writeStatistics.WriteLine("16" & strLine)
        writeStatistics.WriteLine("Recently created Users:" & vbTab & statistics.nrOfChangemgmtUsers)
        'print changemgmtlist
        If statistics.changemgmtUsers.Count > 0 Then
            For Each key4 As DateTime In statistics.changemgmtUsers.Keys
                ' Month and day are not zero-padded, so the fifth day of the first month prints as
                ' year-1-5. The DNs for that day follow, each on its own indented line.
                writeStatistics.WriteLine(key4.Year & "-" & key4.Month & "-" & key4.Day & ":" & vbNewLine & vbTab _
                                          & statistics.changemgmtUsers.Item(key4))
            Next key4
        End If

        writeStatistics.WriteLine("17" & strLine)
        writeStatistics.WriteLine("Recently created Groups:" & vbTab & statistics.nrOfChangemgmtGroups)
        'print changemgmtlist
        If statistics.changemgmtGroups.Count > 0 Then
            For Each key5 As DateTime In statistics.changemgmtGroups.Keys
                writeStatistics.WriteLine(key5.Year & "-" & key5.Month & "-" & key5.Day & ":" & vbNewLine & vbTab _
                                          & statistics.changemgmtGroups.Item(key5))
            Next key5
        End If

        writeStatistics.WriteLine("18" & strLine)
        writeStatistics.WriteLine("Recently created Computers:" & vbTab & statistics.nrOfChangemgmtComputers)
        'print changemgmtlist
        If statistics.changemgmtComputers.Count > 0 Then
            For Each key6 As DateTime In statistics.changemgmtComputers.Keys
                writeStatistics.WriteLine(key6.Year & "-" & key6.Month & "-" & key6.Day & ":" & vbNewLine & vbTab _
                                          & statistics.changemgmtComputers.Item(key6))
            Next key6
        End If

        writeStatistics.WriteLine("19" & strLine)
        writeStatistics.WriteLine("Recently created OU's:" & vbTab & statistics.nrOfChangemgmtOUs)
        'print changemgmtlist
        If statistics.changemgmtOUs.Count > 0 Then
            For Each key7 As DateTime In statistics.changemgmtOUs.Keys
                writeStatistics.WriteLine(key7.Year & "-" & key7.Month & "-" & key7.Day & ":" & vbNewLine & vbTab _
                                          & statistics.changemgmtOUs.Item(key7))
            Next key7
        End If

        writeStatistics.WriteLine("20" & strLine)
        writeStatistics.WriteLine("Recently created Policies:" & vbTab & statistics.nrOfChangemgmtPolicies)
        'print changemgmtlist
        If statistics.changemgmtPolicies.Count > 0 Then
            For Each key8 As DateTime In statistics.changemgmtPolicies.Keys
                writeStatistics.WriteLine(key8.Year & "-" & key8.Month & "-" & key8.Day & ":" & vbNewLine & vbTab _
                                          & statistics.changemgmtPolicies.Item(key8))
            Next key8
        End If

        writeStatistics.WriteLine("21" & strLine)
        writeStatistics.WriteLine("Active users, many memberships:" & vbTab & "> 2sigma")
        ' nrOfGroupsPerUserDict holds active users only, keyed by DN, while the mean and sigma
        ' used in the threshold were computed over all users.
        For Each key9 As String In statistics.nrOfGroupsPerUserDict.Keys

            ' The threshold is the groups-per-user mean + 2*sigma of section 01. With mean 2
            ' and sigma 1, only counts of 5 or more are listed.
            If statistics.nrOfGroupsPerUserDict(key9) > meanGroupsPerUser + sigmaGroupsPerUser * 2 Then
                writeStatistics.WriteLine(statistics.nrOfGroupsPerUserDict(key9) & vbTab & key9)
            End If
        Next key9

        writeStatistics.WriteLine("22" & strLine)
        writeStatistics.WriteLine("Active users, few memberships:" & vbTab & "< 3")
        For Each key10 As String In statistics.nrOfGroupsPerUserDict.Keys

            ' Fixed threshold: active users with 0, 1 or 2 memberships.
            If statistics.nrOfGroupsPerUserDict(key10) < 3 Then
                writeStatistics.WriteLine(statistics.nrOfGroupsPerUserDict(key10) & vbTab & key10)
            End If
        Next key10

        writeStatistics.WriteLine("23" & strLine)
        writeStatistics.WriteLine("Groups with many members:" & vbTab & "> 2sigma")
        For Each key11 As String In statistics.nrOfUsersPerGroupDict.Keys

            ' mean1 and sigma1 now hold the users-per-group figures. With mean 4 and sigma 3, only
            ' groups with more than 10 member entries are listed.
            If statistics.nrOfUsersPerGroupDict(key11) > mean1 + sigma1 * 2 Then
                writeStatistics.WriteLine(statistics.nrOfUsersPerGroupDict(key11) & vbTab & key11)
            End If
        Next key11

        writeStatistics.WriteLine("24" & strLine)
        writeStatistics.WriteLine("Groups with no members:" & vbTab & "= 0")
        For Each key12 As String In statistics.nrOfUsersPerGroupDict.Keys

            ' Groups whose member field was empty were stored with 0 by writeGroupDataWithMembers.
            If statistics.nrOfUsersPerGroupDict(key12) = 0 Then
                writeStatistics.WriteLine(statistics.nrOfUsersPerGroupDict(key12) & vbTab & key12)
            End If
        Next key12

        writeStatistics.WriteLine("END" & strLine)
        endTime = Now.TimeOfDay
        LogTxtBox.AppendText("Finished writing statistics: " + vbNewLine)
        elapsedTime = endTime.Subtract(startTime)
        LogTxtBox.AppendText("Seconds used: " + elapsedTime.TotalSeconds.ToString + vbNewLine + vbNewLine)
        ' Close open file
        writeStatistics.Close()
        ' *************************************************************
        ' *** End: statistics ***
        ' *************************************************************


    End Sub

    ''' <summary>
    ''' Shows usage instructions in a message box.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        Dim msg As String
        ' The number ranges listed here match the numeric suffixes that the open handler gives its
        ' output files; the _91 to _94 files are not listed.
        msg = "Step 1 - Create the dumpfile:" & vbNewLine & vbNewLine & _
            "Dump the contents of Windows Active Directory" & vbNewLine & _
            "by giving the following command on a Domain Controller." & vbNewLine & vbNewLine & _
            "csvde -f csvde.txt" & vbNewLine & vbNewLine & _
            "The filedump takes a few minutes but does not create an unacceptable load." & vbNewLine & _
            "Depending on the number of object the dumpfile can be 1 to 100 Mb in size." & vbNewLine & _
            "You need Administrator access to run csvde. Ask your local admin to do this." & vbNewLine & vbNewLine & _
            "Step 2 - Analyze the dumpfile:" & vbNewLine & vbNewLine & _
            "Use:  File > Open  from the menu." & vbNewLine & _
            "CSVDE File will be analyzed and" & vbNewLine & _
            "a series of output files will be created." & vbNewLine & _
            "The analysis can be done with normal user access." & vbNewLine & vbNewLine & _
            "Progress- and error messages will be printed to the text box." & vbNewLine & vbNewLine & _
            "The files are grouped by subject:" & vbNewLine & _
            "11-13: Overall statistics and domain policy" & vbNewLine & _
            "21-23: Users and groups" & vbNewLine & _
            "24: Computers" & vbNewLine & _
            "25-26: Organizational units and policies" & vbNewLine & vbNewLine & _
            "analyzecsvde.exe, pre release, version 1.0" & vbNewLine & _
            "Tom Maker, tom.maker@mail.example" & vbNewLine & _
            "Software delivered AS IS, no guarantees given!"

        ' Displays the MessageBox.
        MsgBox(msg)
    End Sub

    ''' <summary>
    ''' End stops the application at once, without raising the usual form-closing events.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        End
    End Sub


    ''' <summary>
    ''' Returns False when any listed name is missing. InStr with CompareMethod.Text matches
    ''' case-insensitively anywhere in the line, so short names such as DN, cn, sn and name also
    ''' match inside longer field names like displayName or distinguishedName.
    ''' </summary>
    Public Function checkHeaderForEssentialFields(ByVal header As String) As Boolean
        Dim result As Boolean
        ' return false if one or more of the fields is not present
        result = True
        ' A line without any comma cannot be a multi-column csvde header.
        If InStr(header, ",", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "DN", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "cn", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "whenCreated", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "objectClass", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "objectSid", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "displayName", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "memberOf", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "userAccountControl", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "accountExpires", CompareMethod.Text) = 0 Then
            result = False
        End If
        ' Also matched inside displayName, so this test passes whenever displayName is present.
        If InStr(header, "name", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "description", CompareMethod.Text) = 0 Then
            result = False
        End If
        If InStr(header, "sn", CompareMethod.Text) = 0 Then
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' A single-pass state machine over the characters. A double quote toggles inQuote and is
    ''' dropped, a comma outside quotes becomes a tab, and a comma inside quotes is kept. For
    ''' example, a,"b,c",d becomes a, tab, b,c, tab, d. A doubled quote inside a quoted field
    ''' toggles twice and vanishes.
    ''' </summary>
    Public Function makeTabSeparated(ByVal inputString As String) As String

        Dim nQuotes As Integer = 0
        Dim c As Integer
        ' These locals hide the form's startTime and endTime, so timing each call does not disturb
        ' the phase timer in the open handler.
        Dim diffTime As TimeSpan
        Dim endTime As TimeSpan
        Dim startTime As TimeSpan
        Dim inQuote As Boolean = False
        Dim enteredTextBuilder As StringBuilder

        Dim tmpUidNumber As String = ""

        inQuote = False

        'start new BuilderString
        enteredTextBuilder = New StringBuilder()
        ' Only the accumulated total is kept; the per-call duration is not logged.
        startTime = Now.TimeOfDay

        Dim reader As New System.IO.StringReader(inputString)
        Do

            ' StringReader.Read returns -1 at the end of the string, which ends the loop.
            c = reader.Read()
            If c = -1 Then Exit Do

            Select Case Convert.ToChar(c)
                ' Chr(34) is the double-quote character.
                Case Convert.ToChar(Chr(34))
                    If Not inQuote Then
                        inQuote = True
                    Else
                        inQuote = False
                    End If
                ' Tabs already present in the data are copied unchanged, so they also become field
                ' separators when the caller splits on tab.
                Case Convert.ToChar(",")
                    If inQuote = False Then
                        enteredTextBuilder.Append(vbTab)
                    Else
                        enteredTextBuilder.Append(",")
                    End If
                Case Else
                    enteredTextBuilder.Append(Convert.ToChar(c))
            End Select
        Loop

        endTime = Now.TimeOfDay
        diffTime = endTime.Subtract(startTime)

        ' Adds this call's duration to the form-wide total.
        totalTimeTabSeparated = totalTimeTabSeparated.Add(diffTime)
        Return enteredTextBuilder.ToString()

    End Function

    ''' <summary>
    ''' Writes one line per header field, giving its position and name, in the dictionary's
    ''' enumeration order. It depends on headerDict, headerArray and the output directory fields
    ''' being set by the open handler.
    ''' </summary>
    Sub processHeader()
        ' Write all header fields with their position to the _93_header file
        Dim objWriteHeaderFile As System.IO.StreamWriter
        Dim header As String

        ' Guards against running before any header was read.
        If headerArray.Length = 0 Then
            Exit Sub
        End If
        If control.headerOK = False Then
            Exit Sub
        End If

        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_93_header" & control.fileExtensionOnly
        ' False means the file is overwritten, not appended to.
        objWriteHeaderFile = New System.IO.StreamWriter(outputFileName, False)
        objWriteHeaderFile.WriteLine("position" & vbTab & "attribute")

        'process the headers into attributes in arrays
        For Each header In headerDict.Keys

            ' The position is the zero-based column index used by every lineArray lookup.
            objWriteHeaderFile.WriteLine(headerDict(header) & vbTab & header)

        Next

        objWriteHeaderFile.Close()

    End Sub

    ''' <summary>
    ''' Handles a domainDNS row. It writes the domain's password and lockout policy to _12 and
    ''' stores the maximum password age and lockout threshold in control for the user and computer
    ''' writers. Each call recreates the file, so with several domainDNS rows the file describes the
    ''' last one met.
    ''' </summary>
    Sub writeDomainPolicy(ByVal lineArray() As String)
        ' some attributes are in seconds end need a conversion
        Dim strInRecord As String
        Dim ifield As Integer
        Dim ilong As Long
        Dim writeDomainPolicies As System.IO.StreamWriter
        '*************
        ' output file for domain policies
        outputFileName = control.directoryNameOnly & "\" & control.fileNameOnly & "_12_domainpolicy" & control.fileExtensionOnly
        ' The _12 file is opened and closed within this call.
        writeDomainPolicies = New System.IO.StreamWriter(outputFileName, False)
        'domain name
        ifield = headerDict("name")
        strInRecord = lineArray(ifield)
        writeDomainPolicies.WriteLine("Domain name" & vbTab & strInRecord)
        'domain distinguishedName
        ifield = headerDict("DN")
        strInRecord = lineArray(ifield)
        writeDomainPolicies.WriteLine("Domain DN" & vbTab & strInRecord)
        writeDomainPolicies.WriteLine()
        ' Password policies ******
        'minPwdLength
        ifield = headerDict("minPwdLength")
        ' minPwdLength and the policy columns below are looked up here, so a dump that has a
        ' domainDNS row must have all of them or the lookup throws.
        strInRecord = lineArray(ifield)
        writeDomainPolicies.WriteLine("Min password length" & vbTab & strInRecord)

        'pwdHistoryLength
        ifield = headerDict("pwdHistoryLength")
        strInRecord = lineArray(ifield)
        writeDomainPolicies.WriteLine("Password history" & vbTab & strInRecord)

        'maxPwdAge
        ifield = headerDict("maxPwdAge")
        strInRecord = lineArray(ifield)
        ' The value is a negative interval in 100-nanosecond ticks. Dividing by -864000000000,
        ' which is 86400 seconds times 10,000,000, gives positive days: -36288000000000 becomes
        ' 42.
        ilong = CLng(Val(strInRecord)) / -864000000000
        ' A result of 10,000,000 days or more is reported as forever valid instead of as a number.
        If ilong < 10000000 Then    ' forever valid is very large number
            writeDomainPolicies.WriteLine("Max password age (days)" & vbTab & ilong)
        Else
            writeDomainPolicies.WriteLine("Max password age (days)" & vbTab & "Forever valid")
        End If
        ' Stored even in the forever case. Twice that value then exceeds any realistic password
        ' age, so the old-password list stays empty; a value of 0 instead lists every active,
        ' expiring user whose password is more than 0 days old.
        control.maxPasswordAge = ilong

        'minPwdAge
        ifield = headerDict("minPwdAge")
        strInRecord = lineArray(ifield)
        ilong = CLng(Val(strInRecord)) / -864000000000
        writeDomainPolicies.WriteLine("Min password age (days)" & vbTab & ilong)

        'pwdProperties
        ifield = headerDict("pwdProperties")
        strInRecord = lineArray(ifield)
        ' Only 0 and 1 are named; any other pwdProperties value is written as it stands.
        ilong = Val(strInRecord)
        If ilong = 0 Then
            writeDomainPolicies.WriteLine("Password complexity" & vbTab & "Not enabled")
        ElseIf ilong = 1 Then
            writeDomainPolicies.WriteLine("Password complexity" & vbTab & "Enabled")
        Else
            writeDomainPolicies.WriteLine("Password complexity value (TODO)" & vbTab & strInRecord)
        End If

        ' Lockout policies ******
        'lockoutDuration
        ifield = headerDict("lockoutDuration")
        strInRecord = lineArray(ifield)
        ' Divided by -600000000, the number of 100-nanosecond ticks in a minute, so -18000000000
        ' becomes 30 minutes.
        ilong = CLng(Val(strInRecord)) / -600000000
        If ilong < 10000000 Then    ' forever
            writeDomainPolicies.WriteLine("Account lockout duration (minutes)" & vbTab & ilong)
        Else
            writeDomainPolicies.WriteLine("Account lockout duration (minutes)" & vbTab & "Forever")
        End If

        'lockoutThreshold
        ifield = headerDict("lockoutThreshold")
        strInRecord = lineArray(ifield)
        ilong = Val(strInRecord)
        ' A threshold of 0 means accounts never lock.
        If ilong = 0 Then
            writeDomainPolicies.WriteLine("Account lockout threshold" & vbTab & "No lockout")
        Else
            writeDomainPolicies.WriteLine("Account lockout threshold (attempts)" & vbTab & strInRecord)
        End If
        ' Stored for getUserLockedOutFromUserAccountControlAndBadPwdCount. With 0 stored, every
        ' account reports not_locked, whatever its flags say.
        control.badPasswordCount = ilong

        'lockOutObservationWindow
        ifield = headerDict("lockOutObservationWindow")
        strInRecord = lineArray(ifield)
        ilong = CLng(Val(strInRecord)) / -600000000
        writeDomainPolicies.WriteLine("Reset account lockout after (minutes)" & vbTab & ilong)
        '*************
        writeDomainPolicies.Close()
    End Sub

    ''' <summary>
    ''' collectFileStatistics makes a dictionary with all objectclasses and adds count for attributes
    ''' </summary>
    ''' <param name="lineArray">array wich one row from inputfile as string array</param>
    ''' <param name="iobjectClass">number of ObjectClass column in file</param>
    ''' <param name="objectCountDict">dictionary(objectclass, count), return parameter</param>
    ''' <param name="objectAttributeCount">dictionary( objectclass, array(attributecount(attribute )), return parameter</param>
    ''' <remarks>objectCountDict can be used to decide which object analysis actions to start</remarks>
    Sub collectFileStatistics(ByVal lineArray() As String, ByVal iobjectClass As Integer,
                          ByRef objectCountDict As Dictionary(Of String, Integer), ByRef objectAttributeCount As Dictionary(Of String, Integer()))
        ' Every row here has headerLength fields, because mismatched rows were rejected earlier.
        ' The arrays stored per class therefore all have the same size.
        Dim nrOfAttributes As Integer = lineArray.Length
        ' A VB array declared with an upper bound of nrOfAttributes has nrOfAttributes + 1
        ' elements, so each stored array ends with one extra slot that stays 0.
        Dim ihelpCopy(nrOfAttributes) As Integer
        Dim iattribute As Integer
        Dim objectClassName As String = lineArray(iobjectClass)

        'count objectclasses
        If objectCountDict.ContainsKey(objectClassName) Then
            ' Counts rows per objectClass; the first row of a class adds it with a count of 1.
            objectCountDict(objectClassName) += 1
        Else
            objectCountDict.Add(objectClassName, 1)
        End If
        '*************
        ' count of attibutes per objectclass
        If objectAttributeCount.ContainsKey(objectClassName) Then
            'add for filled fields
            ihelpCopy = objectAttributeCount(objectClassName)
            ' ihelpCopy now refers to the array already stored for this class, so the increments
            ' update that array in place.
            For iattribute = 0 To nrOfAttributes - 1
                If lineArray(iattribute).Length <> 0 Then
                    ihelpCopy(iattribute) += 1
                End If
            Next iattribute
            ' Stores the same array reference back under the same class.
            objectAttributeCount(objectClassName) = ihelpCopy

        Else
            ' The first row of a class starts a new array with 1 for each non-empty field and 0
            ' for each empty one.
            For iattribute = 0 To nrOfAttributes - 1
                'start count
                If lineArray(iattribute).Length = 0 Then
                    ihelpCopy(iattribute) = 0
                Else
                    ihelpCopy(iattribute) = 1
                End If
            Next iattribute
            objectAttributeCount.Add(objectClassName, ihelpCopy)
        End If
        '*************
    End Sub

    ''' <summary>
    ''' Writes one row per objectClass: its name, its row count and, for each header column, how
    ''' many of its rows had that field filled. For example, 3 user rows with a description in 2 of
    ''' them show 2 under description. The extra trailing slot of each array adds one final 0
    ''' column.
    ''' </summary>
    Sub writeFileStatistics(ByVal writer As System.IO.StreamWriter, ByVal objectDict As Dictionary(Of String, Integer),
                            ByVal attributeArrayDict As Dictionary(Of String, Integer()))
        Dim record As String
        Dim iattribute As Integer
        Dim objectName As String
        Dim attributes() As Integer

        ' write detailed Object statistics
        writer.WriteLine("Object" & vbTab & "ObjectCount" & vbTab & Join(headerArray, vbTab) & vbTab)
        '*************
        For Each objectName In objectDict.Keys
            ' Rows follow objectDict's enumeration order, and attributeArrayDict must hold an
            ' entry for every class in objectDict, which collectFileStatistics ensures by filling
            ' both together.
            record = ""
            record &= objectName & vbTab & objectDict(objectName)
            attributes = attributeArrayDict(objectName)
            ' UBound includes the extra trailing slot, so each row has one more count than there
            ' are header fields.
            For iattribute = 0 To UBound(attributes)
                record &= vbTab & attributes(iattribute)
            Next
            writer.WriteLine(record)
        Next

    End Sub


    ''' <summary>
    ''' Builds the column titles of the _21 users file. The order and the conditional columns must
    ''' match writeUserData field for field, because both test the same flags and -1 indexes.
    ''' </summary>
    Function composeUserHeader() As String
        Dim temp As String

        temp = "displayName" & vbTab & _
            "firstName" & vbTab & _
            "familyName" & vbTab & _
            "name" & vbTab & _
            "DN" & vbTab & _
            "description" & vbTab & _
            "Sid" & vbTab & _
            "whenCreated" & vbTab & _
            "accountDisabled" & vbTab & _
            "accountLockedout" & vbTab & _
            "accountActive" & vbTab & _
            "pwdSetDate" & vbTab & _
            "pwdSetDaysAgo" & vbTab

        ' Logon columns appear only when the dump has lastLogonTimestamp, as in writeUserData.
        If control.lastLogonTimestampPresent Then
            temp &= "lastlogonDate" & vbTab & _
                "lastlogonDaysAgo" & vbTab
        End If

        temp &= "pwdExpires" & vbTab & _
            "canChangePwd" & vbTab

        'check for accountExpires
        temp &= "accountExpires"
        'put the rest together
        If iinitials <> -1 Then
            ' Each optional column is added only when its index is not -1, in the same order that
            ' writeUserData appends the values.
            temp &= vbTab & "initials"
        End If

        If ilogonHours <> -1 Then
            temp &= vbTab & "logonHours"
        End If

        If iuserWorkstations <> -1 Then
            temp &= vbTab & "workstations"
        End If

        If ihomeDrive <> -1 Then
            temp &= vbTab & "homeDrive"
        End If

        If ihomeDirectory <> -1 Then
            temp &= vbTab & "homeDirectory"
        End If

        If iscriptPath <> -1 Then
            temp &= vbTab & "scriptPath"
        End If

        'add statistic columns
        temp &= vbTab & "isAdmin"
        ' The last three columns are the admin flag derived from adminCount, the raw adminCount
        ' and the memberOf count.
        temp &= vbTab & "adminCount"
        temp &= vbTab & "nrOfMemberships"
        Return (temp)

    End Function

    ''' <summary>
    ''' Writes one tab-separated row for a user and updates the user counters, the OU and
    ''' file-server counts, the recently-created list, the sleeping-user lists and the membership
    ''' totals. It relies on dumpdate having been confirmed and on control.badPasswordCount and
    ''' control.maxPasswordAge coming from the domainDNS row. The column order follows
    ''' composeUserHeader.
    ''' </summary>
    Sub writeUserData(ByRef lineArray() As String, ByVal writer As System.IO.StreamWriter)
        Dim builder As New StringBuilder
        Dim DN As String
        Dim whenCreated As Date
        ' This local hides the form field and is filled from it below, so all date tests in this
        ' method use the confirmed dump date.
        Dim dumpdate As Date
        Dim strLastLogonDate As String
        Dim strLogonDaysAgo As String
        Dim accountDisabled As String
        Dim accountLockedOut As String
        Dim accountActive As Boolean
        Dim accountLockedOutBool As Boolean
        Dim accountDisabledBool As Boolean
        Dim lastLogonDays As Integer
        Dim groupsPerUser As Integer
        Dim strServer As String

        ' Columns are appended in composeUserHeader order, each followed by a tab except the
        ' accountExpires value; the optional columns after it add their own leading tab.
        builder.Append(lineArray(idisplayName) + vbTab)

        ' add user to OU user dictionary
        DN = getOUfromDN(lineArray(iDN))
        ' DN is reused below as a scratch variable for several unrelated values, such as the SID
        ' text, dates and decoded flags.
        If statistics.UsersPerOU.ContainsKey(DN) Then
            statistics.UsersPerOU(DN) += 1
        Else
            statistics.UsersPerOU.Add(DN, 1)
        End If

        builder.Append(lineArray(igivenName) + vbTab)
        builder.Append(lineArray(isn) + vbTab)
        builder.Append(lineArray(iname) + vbTab)
        builder.Append(lineArray(iDN) + vbTab)
        builder.Append(lineArray(idescription) + vbTab)
        'convert hex SID -> decimal
        DN = HexStrToDecStr(lineArray(iobjectSid))
        ' HexStrToDecStr turns the binary objectSid text into the S-... dotted form.
        builder.Append(DN + vbTab)
        'convert whenCreated -> yyyy-mm-dd
        DN = decodeWhenCreated(lineArray(iwhenCreated))
        builder.Append(DN + vbTab)
        'change management
        whenCreated = convertCSVDEDateStringToDate((lineArray(iwhenCreated)))
        ' The form's confirmed dump date, midnight of the chosen day.
        dumpdate = Me.dumpdate
        ' The window keeps objects created on the dump day and the ten days before it. Both dates
        ' are midnight values and the test is strict, so day D-11 is left out.
        If whenCreated > dumpdate.AddDays(-11) Then
            ' Users created on the same day share one entry; a later DN is appended after a
            ' newline and a tab so the statistics print one per line.
            statistics.nrOfChangemgmtUsers = statistics.nrOfChangemgmtUsers + 1
            If statistics.changemgmtUsers.ContainsKey(whenCreated) Then
                statistics.changemgmtUsers(whenCreated) += "" & vbNewLine & vbTab & lineArray(iDN)
            Else
                statistics.changemgmtUsers.Add(whenCreated, lineArray(iDN))
            End If
        End If

        'userAccountControl disabled/enabled
        accountDisabled = getUserDisabledFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(accountDisabled + vbTab)
        ' Only the exact not_disabled text counts as enabled. The >>>...<<<error marker returned
        ' for a non-numeric userAccountControl therefore counts as disabled.
        If InStr(accountDisabled, "not_disabled") <= 0 Then
            statistics.nrOfUsersDisabled = statistics.nrOfUsersDisabled + 1
            accountDisabledBool = True
        Else
            accountDisabledBool = False
        End If
        'userAccountControl and BadPwdCount locked out/not locked out
        accountLockedOut = getUserLockedOutFromUserAccountControlAndBadPwdCount(lineArray(iuserAccountControl),
                                                                                lineArray(ibadPwdCount), control.badPasswordCount)
        builder.Append(accountLockedOut + vbTab)
        ' As above, anything other than not_locked, including the error marker, counts as locked.
        If InStr(accountLockedOut, "not_locked") <= 0 Then
            statistics.nrOfUsersLockedOut = statistics.nrOfUsersLockedOut + 1
            accountLockedOutBool = True
        Else
            accountLockedOutBool = False
        End If

        'account active or not (lockedout, disabled)
        If accountDisabledBool = False And accountLockedOutBool = False Then
            ' Active means neither disabled nor locked; that decides which users enter the
            ' sleeping-user and membership lists.
            builder.Append("active" + vbTab)
            statistics.nrOfUsersActive = statistics.nrOfUsersActive + 1
            accountActive = True
        Else
            builder.Append("not_active" + vbTab)
            statistics.nrOfUsersNotActive = statistics.nrOfUsersNotActive + 1
            accountActive = False
        End If

        ' get password set date and days agu
        DN = getPasswordSetDateFromPwdLastSetAndTodayDate(lineArray(ipwdLastSet), dumpdate, lineArray(iuserAccountControl))
        ' The pwdLastSet value is written as an unpadded year-month-day, or as a marker when it is
        ' short.
        builder.Append(DN + vbTab)
        DN = getPasswordSetDaysAgoFromPwdLastSetAndTodayDate(lineArray(ipwdLastSet), dumpdate, lineArray(iuserAccountControl))
        builder.Append(DN + vbTab)
        ' Only active users with a numeric password age are considered, and the _noexpire suffix
        ' excludes users whose password does not expire.
        If accountActive = True And _
            Not DN = "?_pwdlastset" And Not DN = "<<<error-todaydate" And _
            InStr(DN, "_noexpire") <= 0 Then

            'add user to sleeping user dictionaries
            If DN = "never_logged_on" Then
                ' never_logged_on here comes from a pwdLastSet of 0, not from logon data.
                statistics.nrOfSleepingUsersNeverLoggedOn = statistics.nrOfSleepingUsersNeverLoggedOn + 1
                statistics.sleepingUsersNeverLoggedOn.Add(lineArray(iDN), 0)
            Else
                ' The day count arrives as text and is converted implicitly to an Integer.
                lastLogonDays = DN
                ' With a maximum password age of 42, a password set 90 days before the dump date
                ' is listed, because 90 is greater than 84.
                If lastLogonDays > 2 * control.maxPasswordAge Then
                    statistics.nrOfSleepingUsersOldPassword = statistics.nrOfSleepingUsersOldPassword + 1
                    If statistics.sleepingUsersOldPassword.ContainsKey(lastLogonDays) Then
                        statistics.sleepingUsersOldPassword(lastLogonDays) += "" & vbNewLine & vbTab & lineArray(iDN)
                    Else
                        statistics.sleepingUsersOldPassword.Add(lastLogonDays, lineArray(iDN))
                    End If
                End If
            End If

        End If

        ' Skipped entirely when the dump has no lastLogonTimestamp column, so ilastLogonTimestamp
        ' = -1 is never used as an index.
        If control.lastLogonTimestampPresent Then
            'get lastLogonDate
            strLastLogonDate = getLastLogonDateFromTimestamp(lineArray(ilastLogonTimestamp))
            builder.Append(strLastLogonDate + vbTab)
            ' Days are counted from the dump date, not from the current date, so the result
            ' describes the moment of the dump.
            strLogonDaysAgo = getLastLogonDaysAgoFromTimestampAndTodayDate((lineArray(ilastLogonTimestamp)), dumpdate)
            builder.Append(strLogonDaysAgo + vbTab)

            'add user to sleeping user dictionary
            If accountActive = True And _
               Not strLogonDaysAgo = "?_lastlogon" And Not strLogonDaysAgo = "<<<error-todaydate" Then

                lastLogonDays = strLogonDaysAgo
                ' Greater than 99 means 100 or more days without a logon.
                If lastLogonDays > 99 Then
                    statistics.nrOfSleepingUsers = statistics.nrOfSleepingUsers + 1
                    If statistics.sleepingUsers.ContainsKey(lastLogonDays) Then
                        statistics.sleepingUsers(lastLogonDays) += "" & vbNewLine & vbTab & lineArray(iDN)
                    Else
                        statistics.sleepingUsers.Add(lastLogonDays, lineArray(iDN))
                    End If
                End If
            End If
        End If

        'userAccountControl pwdexpires/pwdnexpires
        DN = getPasswordExpiresFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(DN + vbTab)
        ' Counted from the don't-expire bit (65536) in userAccountControl.
        If InStr(DN, "not_pwdexpires") > 0 Then
            statistics.nrOfUsersPasswordCannotExpire = statistics.nrOfUsersPasswordCannotExpire + 1
        End If
        'userAccountControl canchangepwd/cannot change pwd
        DN = getCanChangePasswordFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(DN + vbTab)
        If InStr(DN, "not_canchangepwd") > 0 Then
            statistics.nrOfUsersPasswordCannotChange = statistics.nrOfUsersPasswordCannotChange + 1
        End If

        'when account expires
        DN = decodeAccountExpires(lineArray(iaccountExpires))
        builder.Append(DN)
        'statistic
        If InStr(DN, "not_acctexpires") <= 0 Then
            ' Any result other than not_acctexpires, which is a real expiry date, counts as an
            ' expiring account.
            statistics.nrOfUsersAccountExpires = statistics.nrOfUsersAccountExpires + 1
        End If

        'add remaining columns if present
        If iinitials <> -1 Then
            ' Optional columns follow composeUserHeader's order; each is prefixed with a tab
            ' because accountExpires was appended without one.
            builder.Append(vbTab & lineArray(iinitials))
        End If

        If ilogonHours <> -1 Then
            DN = decodeLogonHours(lineArray(ilogonHours))
            builder.Append(vbTab & DN)
        End If

        If iuserWorkstations <> -1 Then
            builder.Append(vbTab & lineArray(iuserWorkstations))
        End If

        If ihomeDrive <> -1 Then
            builder.Append(vbTab & lineArray(ihomeDrive))
        End If

        If ihomeDirectory <> -1 Then
            builder.Append(vbTab & lineArray(ihomeDirectory))
        End If

        If iscriptPath <> -1 Then
            builder.Append(vbTab & lineArray(iscriptPath))
        End If

        'add statistics columns
        If lineArray(iadminCount) <> "" Then
            ' A positive adminCount marks the user as admin; an empty field means not admin.
            If CType(lineArray(iadminCount), Integer) > 0 Then
                builder.Append(vbTab + "admin")
            Else
                builder.Append(vbTab + "not_admin")
            End If
        Else
            builder.Append(vbTab + "not_admin")
        End If

        builder.Append(vbTab & lineArray(iadminCount))
        'nr of memberships (from memberOf)
        groupsPerUser = getLengthMemberField(lineArray(imemberOf))
        ' The totals include every user, active or not, while the dictionary below keeps only
        ' active users.
        statistics.nrOfGroupsPerUserTotal = statistics.nrOfGroupsPerUserTotal + groupsPerUser
        statistics.nrOfGroupsPerUserSquaredTotal = statistics.nrOfGroupsPerUserSquaredTotal + (groupsPerUser * groupsPerUser)
        If accountActive = True Then
            ' Keyed by DN with the number of memberOf entries, for sections 21 and 22 of the
            ' statistics.
            statistics.nrOfGroupsPerUserDict.Add(lineArray(iDN), groupsPerUser)
        End If
        builder.Append(vbTab + CStr(groupsPerUser))

        'write user
        writer.WriteLine(builder.ToString)

        'add user to fileserver list
        If ihomeDirectory <> -1 Then
            ' Keys are a server name, or the whole homeDirectory text when
            ' getServerNameFromHomeDirectory finds no leading server part.
            strServer = getServerNameFromHomeDirectory(lineArray(ihomeDirectory))
            If ihomeDrive <> -1 Then
                ' With a homeDrive column, the drive text is appended after a space, so the same
                ' server with different drive letters gives separate keys.
                strServer += " " + lineArray(ihomeDrive)
            End If
            If statistics.UsersPerFileServer.ContainsKey(strServer) Then
                statistics.UsersPerFileServer(strServer) += 1
            Else
                statistics.UsersPerFileServer.Add(strServer, 1)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drops the first two characters and the last one of the csvde binary value, then reads each
    ''' pair of hex digits as one byte. Bytes 12-15, 16-19 and 20-23 are read as 32-bit values with
    ''' the highest index first, and so are bytes 24-27. Example: bytes 01 02 00 00 give
    ''' 513. The value must hold at least 28 bytes (56 hex digits after stripping) or the array
    ''' index throws. Input of 3 characters or fewer gives sid_?.
    ''' </summary>
    Function HexStrToDecStr(ByVal strSid As String) As String
        'input string 64-65-30-33-26-21-04-12-34-....
        Dim ascii() As Long
        Dim temp As Long
        Dim i As Integer
        Dim output As String = ""

        If strSid.Length <= 3 Then
            Return "sid_?"
        End If

        'remove  the B'............... from string
        Dim helpSid As String
        helpSid = strSid
        helpSid = helpSid.Remove(0, 2)
        helpSid = helpSid.Remove(helpSid.Length - 1, 1)
        strSid = helpSid

        ' After stripping, 2n hex digits give an array of n bytes; Len / 2 - 1 is the upper bound.
        ReDim ascii(Len(strSid) / 2 - 1)
        ' Translate each pair of hex digits to a number
        For i = 0 To UBound(ascii)
            ' The &h prefix makes CInt read the two characters as a hexadecimal number.
            ascii(i) = CInt("&h" & Mid(strSid, 2 * i + 1, 2))
        Next i
        ' Convert the hex SID to human readable SID
        ' 64-65-30-33-26-21-04-12-34-....
        ' ascii(0)=I    S-1-
        ' ascii(1)=1    S-1-
        ' ascii(2-7)*256^i  S-1-SID-
        ' ascii(8-11)*256^i S-1-SID-SIDSUB
        ' ascii(12-14)*256^i S-1-SID-SIDSUB-RID
        output = "S-" & ascii(0) & "-" & ascii(1) & "-" & ascii(8)
        temp = ascii(15)
        temp = (temp * 256) + ascii(14)
        temp = (temp * 256) + ascii(13)
        temp = (temp * 256) + ascii(12)
        output += "-" & temp
        temp = ascii(19)
        temp = (temp * 256) + ascii(18)
        temp = (temp * 256) + ascii(17)
        temp = (temp * 256) + ascii(16)
        output += "-" & temp
        temp = ascii(23)
        temp = (temp * 256) + ascii(22)
        temp = (temp * 256) + ascii(21)
        temp = (temp * 256) + ascii(20)
        output += "-" & temp
        temp = ascii(27)
        temp = (temp * 256) + ascii(26)
        temp = (temp * 256) + ascii(25)
        temp = (temp * 256) + ascii(24)
        output += "-" & temp

        Return (output)
    End Function

    ''' <summary>
    ''' Turns a whenCreated or whenChanged string that begins with yyyymmdd into yyyy-mm-dd,
    ''' ignoring the time part.
    ''' </summary>
    Function decodeWhenCreated(ByVal InputString As String) As String
        ' whenCreated has format 20121231230312.0Z
        Dim strOutput As String = ""
        Dim strISODate As String

        ' Values shorter than the eight date digits give the whenCreated_? marker instead.
        If InputString.Length < 8 Then
            Return "whenCreated_?"
        End If

        ' Execute decoding
        strISODate = Mid(InputString, 1, 4)
        strISODate += "-" & Mid(InputString, 5, 2)
        strISODate += "-" & Mid(InputString, 7, 2)

        strOutput = strISODate

        Return strOutput
    End Function

    ''' <summary>
    ''' Converts a lastLogonTimestamp, a count of 100-nanosecond ticks since the start of 1601, into
    ''' an unpadded year-month-day.
    ''' </summary>
    Function getLastLogonDateFromTimestamp(ByVal strLastLogon As String) As String

        Dim highDate As Date
        Dim tempDate As Date
        Dim tempTimespan As TimeSpan
        Dim lastlogonString As String

        ' Short values, such as 0 for an account that never logged on, give the ?_lastlogon
        ' marker.
        If strLastLogon.Length < 8 Then
            Return "?_lastlogon"
        End If

        ' Execute conversion
        tempTimespan = New TimeSpan(CType(strLastLogon, Long))
        ' TimeSpan ticks are also 100-nanosecond units, so adding the value to the 1601 base gives
        ' the logon moment.
        tempDate = #1/1/1601 12:00:00 AM#
        highDate = tempDate.Add(tempTimespan)

        lastlogonString = highDate.Year & "-" & highDate.Month & "-" & highDate.Day

        Return lastlogonString

    End Function

    ''' <summary>
    ''' Returns whole days between dateToday at midnight and the logon moment. TimeSpan.Days
    ''' truncates toward zero, so a logon later on the dump day itself gives 0, not -1. The day
    ''' count is returned as text and callers convert it back.
    ''' </summary>
    Function getLastLogonDaysAgoFromTimestampAndTodayDate(ByVal strLastLogon As String, ByVal dateToday As Date) As String

        Dim highDate As Date
        Dim tempDate As Date
        Dim tempTimespan As TimeSpan
        Dim days As Integer
        Dim timfra As TimeSpan
        Dim todayDate As Date

        ' A value shorter than 8 characters returns the marker, which callers test for before
        ' converting the result to a number.
        If strLastLogon.Length < 8 Then
            Return ("?_lastlogon")
        End If

        ' Execute conversion
        todayDate = dateToday
        tempTimespan = New TimeSpan(CType(strLastLogon, Long))
        tempDate = #1/1/1601 12:00:00 AM#
        highDate = tempDate.Add(tempTimespan)
        'days difference
        timfra = todayDate - highDate
        days = timfra.Days
        Return days

    End Function

    ''' <summary>
    ''' Converts pwdLastSet to an unpadded year-month-day. Short values are returned as markers that
    ''' writeUserData tests for.
    ''' </summary>
    Function getPasswordSetDateFromPwdLastSetAndTodayDate(ByVal strLastSet As String, ByVal dateToday As Date,
                                                          ByVal userAccountControl As String) As String

        Dim highDate As Date
        Dim tempDate As Date
        Dim todayDate As Date
        Dim timeSpanString As String
        Dim tempTimespan As TimeSpan
        Dim isPasswordExpires As Boolean

        ' Computed but not used when forming this method's result.
        If getPasswordExpiresFromUserAccountControl(userAccountControl) = "not_pwdexpires" Then
            isPasswordExpires = True
        Else
            isPasswordExpires = False
        End If

        ' Values of fewer than 8 characters are treated as special: 0 gives never_logged_on and
        ' any other short value gives ?_pwdlastset.
        If strLastSet.Length < 8 Then
            If CType(strLastSet, Long) = 0 Then
                Return "never_logged_on"
            End If
            Return "?_pwdlastset"
        End If

        ' get variables
        todayDate = dateToday

        ' Execute conversion
        tempTimespan = New TimeSpan(CType(strLastSet, Long))
        tempDate = #1/1/1601 12:00:00 AM#
        highDate = tempDate.Add(tempTimespan)
        timeSpanString = highDate.Year & "-" & highDate.Month & "-" & highDate.Day
        Return timeSpanString

    End Function

    ''' <summary>
    ''' Returns the number of whole days between the dump date and pwdLastSet, as text. The same
    ''' short-value markers apply as in the date version, and a _noexpire suffix is added for
    ''' accounts whose password does not expire.
    ''' </summary>
    Function getPasswordSetDaysAgoFromPwdLastSetAndTodayDate(ByVal strLastSet As String, ByVal dateToday As Date,
                                                             ByVal userAccountControl As String) As String

        Dim highDate As Date
        Dim tempDate As Date
        Dim todayDate As Date
        Dim timeSpanString As String
        Dim tempTimespan As TimeSpan
        Dim isPasswordExpires As Boolean

        ' isPasswordExpires is True when the don't-expire bit is set. A non-numeric
        ' userAccountControl returns error text, not not_pwdexpires, so it gets a plain number.
        If getPasswordExpiresFromUserAccountControl(userAccountControl) = "not_pwdexpires" Then
            isPasswordExpires = True
        Else
            isPasswordExpires = False
        End If

        If strLastSet.Length < 8 Then
            If CType(strLastSet, Long) = 0 Then
                Return "never_logged_on"
            End If
            Return "?_pwdlastset"
        End If

        ' get variables
        todayDate = dateToday

        ' Execute conversion
        tempTimespan = New TimeSpan(CType(strLastSet, Long))
        tempDate = #1/1/1601 12:00:00 AM#
        highDate = tempDate.Add(tempTimespan)
        ' calculate timespan and decode
        tempTimespan = todayDate - highDate

        ' For example, 400 days gives 400, or 400_noexpire when the don't-expire bit is set;
        ' writeUserData skips the suffixed form for the old-password list.
        If isPasswordExpires = False Then
            timeSpanString = tempTimespan.Days
        Else
            timeSpanString = tempTimespan.Days & "_noexpire"
        End If

        Return timeSpanString

    End Function

    ''' <summary>
    ''' Builds yyyy-mm-dd from the first eight characters and converts it with the current culture's
    ''' date parsing. It is used only for the recently-created tests.
    ''' </summary>
    Function convertCSVDEDateStringToDate(ByVal strDate As String) As Date
        Dim helpstring As String = ""
        Dim dtConverted As Date

        helpstring = Mid(strDate, 1, 4)
        helpstring += "-" & Mid(strDate, 5, 2)
        helpstring += "-" & Mid(strDate, 7, 2)

        ' IsDate guards the implicit conversion, so short or damaged whenCreated text does not
        ' throw.
        If IsDate(helpstring) = True Then
            dtConverted = helpstring
        Else
            ' On unparseable input a fixed constant date is returned. That date lies far before
            ' any realistic dump date, so such objects fall outside the recently-created window.
            helpstring = "2012-12-12"
            dtConverted = helpstring
        End If

        Return dtConverted

    End Function

    ''' <summary>
    ''' Decides whether an account counts as locked. A lockout threshold of 0 wins first; otherwise
    ''' the lockout bit (16) or a badPwdCount at or above the threshold makes the account locked.
    ''' For example, with a threshold of 5, 512 with 5 bad passwords is locked, and 528 (512 + 16)
    ''' is locked with any count.
    ''' </summary>
    Function getUserLockedOutFromUserAccountControlAndBadPwdCount(ByVal accountControl As String, ByVal badPwdCount As String,
                                                                  ByVal lockout As Integer) As String
        Dim flagLockedOutBU As Boolean = False
        Dim accountControlBU As Long
        Dim flag1Bin As Long
        Dim flag1Und As Long
        Dim output As String = ""

        'no lockout
        If lockout = 0 Then
            ' With no lockout policy, no account is reported as locked, whatever its bits or
            ' bad-password count.
            output = "not_locked"
            Return (output)
        End If

        'test if numeric
        If accountControl.Length < 0 Or Not IsNumeric(accountControl) Then
            ' Non-numeric input returns the value wrapped in >>> and <<<error. Callers look only
            ' for the not_locked substring, so such input counts as locked.
            output = ">>>" + accountControl + "<<<error"
            Return (output)
        End If

        ' Execute decoding
        accountControlBU = accountControl ' backup for calculation

        'Binary Locked out bit 4  16-> true
        flag1Bin = 16
        ' A bitwise And on the Long isolates the lockout bit; any non-zero result means it is set.
        flag1Und = accountControlBU And flag1Bin
        If flag1Und > 0 Then
            flagLockedOutBU = True
        Else
            flagLockedOutBU = False
        End If

        'badpwd, count from lockout options
        If flagLockedOutBU = False Then
            If badPwdCount <> "" Then
                ' Only tested when the lockout bit is clear; an empty badPwdCount leaves the
                ' account not locked.
                If CType(badPwdCount, Integer) >= lockout Then
                    flagLockedOutBU = True
                End If
            End If
        End If

        'return value
        If flagLockedOutBU = True Then
            Return ("locked")
        Else
            Return ("not_locked")
        End If

    End Function

    ''' <summary>
    ''' Tests the disabled bit (2): 514, which is 512 + 2, gives disabled and 512 gives
    ''' not_disabled. Non-numeric input returns the error marker.
    ''' </summary>
    Function getUserDisabledFromUserAccountControl(ByVal accountControl As String) As String

        Dim accountControlBU As Long
        Dim flag1Bin As Long
        Dim flag1Und As Long
        Dim output As String = ""

        If accountControl.Length < 0 Or Not IsNumeric(accountControl) Then
            output = ">>>" + accountControl + "<<<error"
            Return (output)
        End If

        ' Execute decoding
        accountControlBU = accountControl ' backup for calculation

        'Binary Account disable bit 1  2-> true
        flag1Bin = 2
        ' And with 2 keeps only the disabled bit.
        flag1Und = accountControlBU And flag1Bin

        If flag1Und > 0 Then
            output = "disabled"
        Else
            output = "not_disabled"
        End If
        Return output
    End Function

    ''' <summary>
    ''' Tests bit 64: 576, which is 512 + 64, gives not_canchangepwd.
    ''' </summary>
    Function getCanChangePasswordFromUserAccountControl(ByVal accountControl As String) As String

        Dim accountControlBU As Long
        Dim flag1Bin As Long
        Dim flag1Und As Long
        Dim output As String = ""

        If accountControl.Length < 0 Or Not IsNumeric(accountControl) Then
            output = ">>>" + accountControl + "<<<error"
            Return (output)
        End If

        ' Execute decoding
        accountControlBU = accountControl ' backup for calculation

        'Binary cannot change password bit 6  64-> true
        flag1Bin = 64
        ' The result is either 64 or 0.
        flag1Und = accountControlBU And flag1Bin

        If flag1Und > 0 Then
            output = "not_canchangepwd"
        Else
            output = "canchangepwd"
        End If
        Return output
    End Function

    ''' <summary>
    ''' Tests bit 65536: 66048, which is 65536 + 512, gives not_pwdexpires. The password-age
    ''' functions call this one to decide on the _noexpire suffix.
    ''' </summary>
    Function getPasswordExpiresFromUserAccountControl(ByVal accountControl As String) As String

        Dim accountControlBU As Long
        Dim flag1Bin As Long
        Dim flag1Und As Long
        Dim output As String = ""

        If accountControl.Length < 0 Or Not IsNumeric(accountControl) Then
            output = ">>>" + accountControl + "<<<error"
            Return (output)
        End If

        ' Execute decoding
        accountControlBU = accountControl ' backup for calculation
        'Binary Account dont pwd-expires bit 16 65536-> true
        flag1Bin = 65536
        ' And with 65536 keeps only the don't-expire bit.
        flag1Und = accountControlBU And flag1Bin

        If flag1Und > 0 Then
            output = "not_pwdexpires"
        Else
            output = "pwdexpires"
        End If
        Return output
    End Function

    ''' <summary>
    ''' Decodes all the flags at once into five tab-separated words by spreading the value over a
    ''' BitArray. For example, 514 sets bits 1 and 9 and gives not_active, disabled, not_lockedout,
    ''' can_changepwd and pwdexpires. Non-numeric input is logged with the current lineNr and
    ''' returns five placeholder words.
    ''' </summary>
    Function decodeUserAccountControl(ByVal accountControl As String) As String
        ' userAccountControl contains a number with many meanings:
        ' It is hard to decode, so brute force -> bits
        ' !! Do not use this function, too slow
        '**********************************************************************
        Dim accountControlBU As Long
        Dim i As Integer
        ' Holds 24 positions, indexed from bit 0.
        Dim bits As New BitArray(24, False)
        Dim output As String = ""

        If accountControl.Length < 0 Or Not IsNumeric(accountControl) Then
            output = "BAD INPUT:" + lineNr.ToString + Chr(13) + Chr(10)
            output += "decodeUserAccountControl" + Chr(13) + Chr(10)
            output += "accountControl: " + accountControl + Chr(13) + Chr(10)
            output += Chr(13) + Chr(10)
            LogTxtBox.AppendText(output)

            output = "active_?" & vbTab
            output &= "disabled_?" & vbTab
            output &= "lockedout_?" & vbTab
            output &= "changepwd_?" & vbTab
            output &= "pwdexpires_?"
            Return (output)
        End If


        ' Execute decoding
        ' ================
        '
        ' SCRIPT 0 0000000000000001
        ' ACCOUNTDISABLE 1 0000000000000010
        ' HOMEDIR_REQUIRED 8 0000000000001000
        ' PASSWD_NOTREQD 32 0000000000100000
        ' PASSWD_CANT_CHANGE 64 0000000001000000
        ' ENCRYPTED_TEXT_PWD_ALLOWED 128 0000000010000000
        ' TEMP_DUPLICATE_ACCOUNT 256 0000000100000000
        ' NORMAL_ACCOUNT 512 0000001000000000 typical user-account
        ' INTERDOMAIN_TRUST_ACCOUNT 2048 0000100000000000
        ' WORKSTATION_TRUST_ACCOUNT 4096 0001000000000000 computer
        ' SERVER_TRUST_ACCOUNT 8192 0010000000000000
        ' DONT_EXPIRE_PASSWORD 65536 
        ' MNS_LOGON_ACCOUNT 131072 
        ' SMARTCARD_REQUIRED 262144 
        ' TRUSTED_FOR_DELEGATION 524288 
        ' NOT_DELEGATED 1048576 
        ' USE_DES_KEY_ONLY 2097152 
        ' DONT_REQ_PREAUTH 4194304 
        ' PASSWORD_EXPIRED 8388608 
        ' TRUSTED_TO_AUTH_FOR_DELEGATION 16777216 
        ' PARTIAL_SECRETS_ACCOUNT 67108864 

        ' Execute decoding
        accountControlBU = accountControl ' backup for calculation
        i = 0
        Do
            ' Each round copies the lowest bit into position i and shifts right, stopping as soon
            ' as the remaining value is 0. An input of 0 therefore sets no bits.
            If accountControlBU Mod 2 = 1 Then
                'Put a 1 in result
                bits.Set(i, True)
            End If
            'Shift to the right
            accountControlBU = accountControlBU >> 1
            If accountControlBU = 0 Then
                Exit Do
            End If
            i += 1
        Loop
        '*************
        'account active=1/0
        If Not bits(1) And Not bits(4) Then
            ' Active here means neither the disabled bit (1) nor the lockout bit (4) is set.
            output = "active" & vbTab
        Else
            output = "not_active" & vbTab
        End If
        'account disabled=1/0
        If bits(1) Then
            output += "disabled" & vbTab
        Else
            output += "not_disabled" & vbTab
        End If
        'account lockedout=1/0
        If bits(4) Then
            output += "lockedout" & vbTab
        Else
            output += "not_lockedout" & vbTab
        End If
        'account can change pwd
        If bits(6) Then
            output += "cannot_changepwd" & vbTab
        Else
            output += "can_changepwd" & vbTab
        End If
        'account does not pwd-expire
        If bits(16) Then
            output += "not_pwdexpires"
        Else
            output += "pwdexpires"
        End If
        Return (output)

    End Function

    ''' <summary>
    ''' Turns accountExpires into an unpadded year-month-day. Both 0 and Long.MaxValue mean the
    ''' account does not expire; other values are ticks since the start of 1601. The text is
    ''' converted implicitly to a Long.
    ''' </summary>
    Function decodeAccountExpires(ByVal strAccountExpires As String) As String

        Dim highDate As Date
        Dim tempDate As Date
        Dim tempTimespan As TimeSpan
        Dim lvalue As Long

        ' Execute decoding
        lvalue = strAccountExpires
        ' For example, 9223372036854775807, which is Long.MaxValue, gives not_acctexpires.
        If lvalue = 0 Or lvalue = Long.MaxValue Then
            Return "not_acctexpires"
        End If
        ' The value is used as 100-nanosecond ticks added to the 1601 base, as for the logon
        ' timestamps.
        tempTimespan = New TimeSpan(lvalue)
        tempDate = #1/1/1601 12:00:00 AM#
        highDate = tempDate.Add(tempTimespan)

        Return highDate.Year & "-" & highDate.Month & "-" & highDate.Day

    End Function

    ''' <summary>
    ''' Counts the permitted hours by adding the number of 1 bits in each hex digit, e.g. 3 adds 2
    ''' and f adds 4. 42 digits of f give 168 bits (24 × 7), which is reported as all_hours;
    ''' otherwise the result reads as n/168_hours.
    ''' </summary>
    Function decodeLogonHours(ByVal logonHours As String) As String
        ' logonHours contains 168 bits of logon hours during day logon allowed
        ' A True-value (1) means allow logon 24*7 bits
        Dim i As Integer
        Dim logoncounter As Integer = 0
        Dim hexchar As String

        ' An empty field means no logon-hours restriction is stored.
        If logonHours.Length = 0 Then
            Return "notset_logonhours"
        End If

        ' !!!!!  remove the B'.... from string
        logonHours = logonHours.Remove(0, 2)
        ' The first two characters and the last one are dropped before counting, leaving only the
        ' hex digits.
        logonHours = logonHours.Remove(logonHours.Length - 1, 1)

        'count the set bits per hex character
        For i = 0 To logonHours.Length - 1
            ' Characters other than 0-9 and lowercase a-f match no Case and add nothing.
            hexchar = logonHours.Substring(i, 1)
            Select Case hexchar
                Case "0"
                    logoncounter += 0
                Case "1"
                    logoncounter += 1
                Case "2"
                    logoncounter += 1
                Case "3"
                    logoncounter += 2
                Case "4"
                    logoncounter += 1
                Case "5"
                    logoncounter += 2
                Case "6"
                    logoncounter += 2
                Case "7"
                    logoncounter += 3
                Case "8"
                    logoncounter += 1
                Case "9"
                    logoncounter += 2
                Case "a"
                    logoncounter += 2
                Case "b"
                    logoncounter += 3
                Case "c"
                    logoncounter += 2
                Case "d"
                    logoncounter += 3
                Case "e"
                    logoncounter += 3
                Case "f"
                    logoncounter += 4
            End Select
        Next

        ' Only the full 168 counts as unrestricted.
        If logoncounter = 168 Then
            Return "all_hours"
        Else
            Return (logoncounter & "/168_hours")
        End If

    End Function

    ''' <summary>
    ''' Finds the server part of a home directory for the file-server counts. A value containing
    ''' four consecutive backslashes has its first four characters dropped and is cut at the next
    ''' two backslashes, so four backslashes, srv01, two backslashes, home gives srv01. Any other
    ''' value is returned whole.
    ''' </summary>
    Public Function getServerNameFromHomeDirectory(ByVal homeDirectory As String) As String
        Dim fieldsArray As String()

        ' Empty or one-character values give no_homedirectory, which still becomes a key in
        ' UsersPerFileServer.
        If homeDirectory.Length < 2 Then
            Return "no_homedirectory"
        End If

        ' Execute decoding
        If (InStr(homeDirectory, "\\\\") > 0) Then
            ' Mid counts from 1, so position 5 skips the first four characters.
            Dim strStep1 As String = Mid(homeDirectory, 5)
            If InStr(strStep1, "\\") > 0 Then
                fieldsArray = Split(strStep1, "\\")
                Return fieldsArray(0)
            Else
                Return strStep1
            End If
        Else
            ' Values without the four-backslash form, such as a mapped path, become their own key.
            Return homeDirectory
        End If

    End Function

    ''' <summary>
    ''' Writes one row per member to _22 and one row per parent group to _23, repeating the group's
    ''' name, description, OU, type, scope and creation day on each. It also updates the security
    ''' and distribution counts, the recently-created groups, the users-per-group figures and the
    ''' special admin list, for which the group pass must have created
    ''' statistics.specialAdminAccounts.
    ''' </summary>
    Sub writeGroupDataWithMembers(ByRef lineArray() As String, ByVal writer As System.IO.StreamWriter, ByVal memberOfWriter As System.IO.StreamWriter)
        Dim builderFirstpart As StringBuilder
        Dim builder As StringBuilder
        Dim firstPart As String
        Dim secondPart As String
        Dim membersArray As String()
        Dim memberOfArray As String()
        Dim memberCount As Integer
        Dim member As String
        Dim help As String
        Dim groupName As String
        Dim keyAdminAcount As String
        Dim whenCreated As Date
        Dim dumpdate As Date

        builderFirstpart = New StringBuilder

        'groupName
        firstPart = getNamefromDN(lineArray(iDN))
        ' getNamefromDN returns the value of the DN's first part, the group's own name.
        builderFirstpart.Append(firstPart + vbTab)

        'description
        builderFirstpart.Append(lineArray(idescription) + vbTab)

        'groupOU
        firstPart = getOUfromDN(lineArray(iDN))
        ' The OU path that contains the group, or not_in_OU.
        builderFirstpart.Append(firstPart + vbTab)

        'GroupType type
        firstPart = decodeGroupType(lineArray(igroupType))
        ' The type text starts with security_group or distribution_group, so this feeds the count
        ' below.
        builderFirstpart.Append(firstPart + vbTab)

        'add group to statistics
        If InStr(firstPart, "security_group") > 0 Then
            ' Every group not matched as security, including unusual type values, counts as
            ' distribution.
            statistics.nrOfGroupsSecurity = statistics.nrOfGroupsSecurity + 1
        Else
            statistics.nrOfGroupsDistribution = statistics.nrOfGroupsDistribution + 1
        End If

        'GroupType scope
        firstPart = decodeGroupScope(lineArray(igroupType))
        builderFirstpart.Append(firstPart + vbTab)

        'whenCreated -> yyyy-mm-dd
        firstPart = decodeWhenCreated(lineArray(iwhenCreated))
        builderFirstpart.Append(firstPart)

        'change management
        whenCreated = convertCSVDEDateStringToDate((lineArray(iwhenCreated)))
        ' The same ten-day recently-created window as for users, measured against the confirmed
        ' dump date.
        dumpdate = Me.dumpdate
        If whenCreated > dumpdate.AddDays(-11) Then
            statistics.nrOfChangemgmtGroups = statistics.nrOfChangemgmtGroups + 1
            If statistics.changemgmtGroups.ContainsKey(whenCreated) Then
                statistics.changemgmtGroups(whenCreated) += "" & vbNewLine & vbTab & lineArray(iDN)
            Else
                statistics.changemgmtGroups.Add(whenCreated, lineArray(iDN))
            End If
        End If

        secondPart = builderFirstpart.ToString

        ' Members are separated by semicolons; an empty field gives a zero-length array and takes
        ' the no_members branch below.
        membersArray = groupSplitMembers(lineArray(imember))
        ' Each member row carries the member total and its own position, e.g. 3 and 2 for the
        ' second of three members.
        If membersArray.Length > 0 Then
            memberCount = 0

            For Each member In membersArray
                builder = New StringBuilder
                memberCount += 1
                builder.Append(secondPart + vbTab)
                'nr of members in the group
                builder.Append(membersArray.Length & vbTab)
                'member i of (# of) members
                builder.Append(memberCount & vbTab)
                'handle X' members
                If InStr(member, "X'") <= 0 Then
                    ' Members without the X' marker are DNs and are split into name and OU.
                    help = getNamefromDN(member) & vbTab
                    builder.Append(help)
                    help = getOUfromDN(member)
                    builder.Append(help)
                    ' add to file
                    writer.WriteLine(builder.ToString)
                Else
                    ' Members marked with X' are encoded values, so only their first 12 characters
                    ' followed by ... are shown in both columns.
                    help = member.Substring(0, 12) & "..." & vbTab
                    builder.Append(help)
                    help = member.Substring(0, 12) & "..."
                    builder.Append(help)
                    ' add to file
                    writer.WriteLine(builder.ToString)
                End If

            Next
            'groups per member statistics
            statistics.nrOfUsersPerGroupTotal = statistics.nrOfUsersPerGroupTotal + membersArray.Length
            ' Every member entry counts, nested groups and computers included, so these figures
            ' are entries per group, not only users.
            statistics.nrOfUsersPerGroupSquaredTotal = statistics.nrOfUsersPerGroupSquaredTotal _
                + (membersArray.Length * membersArray.Length)
            ' Keyed by group DN; sections 23 and 24 of the statistics read these counts.
            statistics.nrOfUsersPerGroupDict.Add(lineArray(iDN), membersArray.Length)
        Else
            ' A group without members still gets one row, with counts of 0, so every group appears
            ' in _22.
            builder = New StringBuilder
            builder.Append(secondPart + vbTab)
            builder.Append("0" & vbTab)
            builder.Append("0" & vbTab)
            builder.Append("no_members" & vbTab)
            builder.Append("no_members")
            writer.WriteLine(builder.ToString)
            ' Stored with 0 so that section 24 lists the group as having no members.
            statistics.nrOfUsersPerGroupDict.Add(lineArray(iDN), 0)
        End If

        'handle members in memberOf
        memberOfArray = groupSplitMembers(lineArray(imemberOf))
        ' Parents come from memberOf and are written to _23 in the same layout as the members in
        ' _22.
        If memberOfArray.Length > 0 Then
            memberCount = 0

            For Each member In memberOfArray
                builder = New StringBuilder
                memberCount += 1
                builder.Append(secondPart + vbTab)
                'nr of memberOf in the group
                builder.Append(memberOfArray.Length & vbTab)
                'member i of (# of) members
                builder.Append(memberCount & vbTab)
                'handle X' members
                If InStr(member, "X'") <= 0 Then
                    help = getNamefromDN(member) & vbTab
                    builder.Append(help)
                    help = getOUfromDN(member)
                    builder.Append(help)
                    ' add to file
                    memberOfWriter.WriteLine(builder.ToString)
                Else
                    help = member.Substring(0, 12) & "..." & vbTab
                    builder.Append(help)
                    help = member.Substring(0, 12) & "..."
                    builder.Append(help)
                    ' add to file
                    memberOfWriter.WriteLine(builder.ToString)
                End If

            Next
        Else
            ' A group without parents still gets one row in _23.
            builder = New StringBuilder
            builder.Append(secondPart + vbTab)
            builder.Append("0" & vbTab)
            builder.Append("0" & vbTab)
            builder.Append("no_parentgrp" & vbTab)
            builder.Append("no_parentgrp")
            memberOfWriter.WriteLine(builder.ToString)
        End If

        ' Admin-like groups are found by their name only, through the keyword list.
        groupName = getNamefromDN(lineArray(iDN))
        If testGroupnameForAdminKeywords(groupName) Then
            ' only add if members are not null or encoded
            If InStr(lineArray(imember), "X'") <= 0 Then
                ' Split again from the raw field. The X' test above applies to the whole field, so
                ' one encoded member routes the group to members_unreadable.
                membersArray = groupSplitMembers(lineArray(imember))
                If membersArray.Length > 0 Then
                    For Each member In membersArray
                        keyAdminAcount = groupName + vbTab + member
                        ' Keys join the group name and the member with a tab. A repeated pair is
                        ' only logged, with the current lineNr, and not added twice.
                        If statistics.specialAdminAccounts.ContainsKey(keyAdminAcount) = False Then
                            statistics.specialAdminAccounts.Add(keyAdminAcount, "")
                        Else
                            LogTxtBox.AppendText("DOUBLE ADMIN:" + lineNr.ToString + Chr(13) + Chr(10))
                            LogTxtBox.AppendText("writeGroupDataWithMembers" + Chr(13) + Chr(10))
                            LogTxtBox.AppendText("tmpkey: " + keyAdminAcount + Chr(13) + Chr(10))
                            LogTxtBox.AppendText(Chr(13) + Chr(10))
                        End If
                    Next
                Else
                    ' An admin group without members is still listed, so it shows in section 06.
                    keyAdminAcount = groupName + vbTab + "no_members"
                    statistics.specialAdminAccounts.Add(keyAdminAcount, "")
                End If
            Else
                ' Encoded member lists are recorded as unreadable rather than split.
                keyAdminAcount = groupName + vbTab + "members_unreadable"
                statistics.specialAdminAccounts.Add(keyAdminAcount, "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Splits a member or memberOf field on semicolons. An empty field gives a zero-length array,
    ''' text without a semicolon gives one element, and a;b;c gives three.
    ''' </summary>
    Public Function groupSplitMembers(ByVal members As String) As String()
        Dim membersArray() As String

        ' ReDim to an upper bound of -1 makes an empty array, not Nothing, so callers can read
        ' Length safely.
        ReDim membersArray(-1)
        If members.Length > 0 Then
            If InStr(members, ";") > 0 Then
                membersArray = Split(members, ";")
            Else
                ' Without a separator the whole field is the only member.
                ReDim membersArray(0 To 0)
                membersArray(0) = members
            End If
        End If
        Return membersArray
    End Function

    ''' <summary>
    ''' Counts entries the same way as groupSplitMembers: an empty field gives 0, one entry gives 1
    ''' and x;y gives 2.
    ''' </summary>
    Function getLengthMemberField(ByVal members As String) As Integer
        Dim membersArray() As String
        If members.Length > 0 Then
            If InStr(members, ";") > 0 Then
                membersArray = Split(members, ";")
                Return (membersArray.Length)
            Else
                Return (1)
            End If
        End If
        Return (0)
    End Function

    ''' <summary>
    ''' Returns the text after the first = in the DN's first comma-separated part, so
    ''' CN=PC01,OU=Servers,DC=example,DC=com gives PC01. A first part without = makes the index
    ''' throw.
    ''' </summary>
    Public Function getNamefromDN(ByVal DN As String) As String
        Dim DNArray() As String
        Dim temparray1() As String
        ' Commas are not treated as escaped, so a name containing a comma is cut at that comma.
        DNArray = Split(DN, ",")
        Dim temparray2 As String = DNArray(0)
        temparray1 = Split(temparray2, "=")
        Return temparray1(1)

    End Function

    ''' <summary>
    ''' Collects every DN part that contains OU= and prepends it, which turns the bottom-up DN order
    ''' into a top-down path. CN=PC01,OU=Desktops,OU=Site1,DC=example,DC=com gives
    ''' OU=Site1.Desktops. A DN with no OU part gives not_in_OU.
    ''' </summary>
    Public Function getOUfromDN(ByVal DN As String) As String
        Dim result As String = ""
        Dim loop1 As String
        Dim temparray2() As String
        Dim DNArray() As String
        DNArray = Split(DN, ",")
        For Each loop1 In DNArray
            If loop1.Contains("OU=") Then
                temparray2 = Split(loop1, "=")
                ' Prepending with a leading dot builds .Site1.Desktops from the example; Mid below
                ' removes the first dot.
                result = "." & temparray2(1) & result
            End If
        Next

        'OU present or not ?
        If result = "" Then
            Return "not_in_OU"
        Else
            ' For an OU's own DN, the OU itself is the last element of the path.
            Return "OU=" + Mid(result, 2)
        End If

    End Function

    ''' <summary>
    ''' Reads the bits of the value as a 32-bit groupType, lowest first, so the top bit that makes
    ''' security groups negative does not hide the scope bits. Examples: 2 and -2147483646 give
    ''' " global", 8 gives " universal". The result starts with a space, and is empty when none of
    ''' bits 1-3 is set.
    ''' </summary>
    Function decodeGroupScope(ByVal scope As String) As String

        Dim scopeBU As Long
        Dim output As String = ""
        Dim i As Integer
        Dim bits As New BitArray(32, False)

        'groupScope is actually the groupType in adsiedit
        scopeBU = CLng(scope) And &HFFFFFFFFL ' backup for calculation
        i = 0
        Do
            If scopeBU Mod 2 = 1 Then
                'Put a 1 in result
                bits.Set(i, True)
            End If
            'Shift to the right
            scopeBU = scopeBU >> 1
            If scopeBU = 0 Then
                Exit Do
            End If
            i += 1
        Loop

        'bit 3 Universal -> 8
        'bit 2 Domain local -> 4
        'bit 1 Global -> 2
        'output
        If bits(3) Then
            output += " universal"
        End If

        If bits(2) Then
            output += " domainlocal"
        End If

        If bits(1) Then
            output += " global"
        End If

        Return (output)

    End Function

    ''' <summary>
    ''' Classifies a groupType number. Values above 0 give distribution_group and 0 or negative
    ''' values give security_group, so 2 is a distribution group and -2147483646 is a security
    ''' group.
    ''' </summary>
    Function decodeGroupType(ByVal type As String) As String
        Dim typeLo As Long

        Dim output As String = ""

        typeLo = type

        ' The sign is tested because the security flag is the top bit of the 32-bit value, which
        ' makes security groups negative.
        If typeLo > 0 Then
            output = "distribution_group"
        Else
            output = "security_group"
        End If

        ' Bit value 1 marks a group created by the system, negative values included.
        If (typeLo And 1) = 1 Then
            output += "_createdbysystem"
        End If
        Return output

    End Function

    ''' <summary>
    ''' True when the group name contains any of the listed texts. InStr without a compare argument
    ''' follows the project's Option Compare setting.
    ''' </summary>
    Function testGroupnameForAdminKeywords(ByVal groupName As String) As Boolean
        ' Also matches longer names such as DHCP Administrators or Enterprise Administrators.
        If InStr(groupName, "Administrators") > 0 Then
            Return True
        End If
        ' The leading space requires a word before Operators, as in Account Operators.
        If InStr(groupName, " Operators") > 0 Then
            Return True
        End If
        If InStr(groupName, "Remote Desktop ") > 0 Then
            Return True
        End If
        If InStr(groupName, "Schema Admins") > 0 Then
            Return True
        End If
        If InStr(groupName, "Enterprise Admins") > 0 Then
            Return True
        End If
        If InStr(groupName, "Domain Admins") > 0 Then
            Return True
        End If
        If InStr(groupName, "Group Policy Creator Owners") > 0 Then
            Return True
        End If
        If InStr(groupName, "Incoming Forest Trust Builders") > 0 Then
            Return True
        End If
        If InStr(groupName, "DnsAdmins") > 0 Then
            Return True
        End If
        If InStr(groupName, "DHCP Administrators") > 0 Then
            Return True
        End If
        If InStr(groupName, "SMS Admins") > 0 Then
            Return True
        End If
        If InStr(groupName, "Exchange Full administrators") > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes one row per policy link of an OU to _25, or one no_gpo_links row when the OU has
    ''' none. Link targets are named through gpodict, which the group-policy pass fills by
    ''' lower-case GUID. It also adds the OU to the recently-created list.
    ''' </summary>
    Sub writeOUData(ByVal lineArray() As String, ByVal writer As System.IO.StreamWriter, ByVal gpodict As Dictionary(Of String, String))
        Dim builderFirstpart As New StringBuilder
        Dim firstPart As String
        Dim secondPart As String
        Dim whenCreated As Date
        Dim dumpdate As Date
        Dim gPLinksstring As String
        Dim gPLinksArray() As String
        Dim gPLinkselement As String
        Dim GPOGUID As String
        Dim GPOGUIDArray() As String
        ' This local hides the form's imember column index and only counts links here.
        Dim imember As Integer
        Dim builder As StringBuilder

        'OUname (not fullname)
        firstPart = getOUfromDN(lineArray(iDN))
        ' The OU's full dotted path, built from its own DN by getOUfromDN.
        builderFirstpart.Append(firstPart + vbTab)

        'description
        builderFirstpart.Append(lineArray(idescription) + vbTab)

        'whenCreated -> yyyy-mm-dd
        firstPart = decodeWhenCreated(lineArray(iwhenCreated))
        builderFirstpart.Append(firstPart)

        'change management
        whenCreated = convertCSVDEDateStringToDate((lineArray(iwhenCreated)))
        dumpdate = Me.dumpdate
        If whenCreated > dumpdate.AddDays(-11) Then
            statistics.nrOfChangemgmtOUs = statistics.nrOfChangemgmtOUs + 1
            If statistics.changemgmtOUs.ContainsKey(whenCreated) Then
                statistics.changemgmtOUs(whenCreated) += "" & vbNewLine & vbTab & lineArray(iDN)
            Else
                statistics.changemgmtOUs.Add(whenCreated, lineArray(iDN))
            End If
        End If

        ' Shared start of every row written for this OU.
        secondPart = builderFirstpart.ToString

        'handle gPLinks - there might be more than one link in GPLinks
        'add all gplinks
        'split string for //LDAP/ and /;
        gPLinksstring = lineArray(igPLink)
        ' Lowercased so the GUIDs match gpodict keys, which writeGPOData also lowercases, and so
        ' the split marker below matches whatever case the dump used.
        gPLinksstring = gPLinksstring.ToLower
        If InStr(gPLinksstring, "ldap://cn={") > 0 Then

            ' Splitting on the link prefix leaves an empty first element before the first link, so
            ' the link count is the element count minus 1.
            gPLinksArray = Split(gPLinksstring, "[ldap://cn={")
            imember = 0

            For Each gPLinkselement In gPLinksArray
                'first element ignore! length=0
                If gPLinkselement.Length > 0 Then
                    ' Empty pieces, such as the text before the first link, are skipped and do not
                    ' raise the link number.
                    imember += 1
                    builder = New StringBuilder
                    builder.Append(secondPart + vbTab)
                    'nr of links in the OU
                    builder.Append((gPLinksArray.Length - 1) & vbTab)
                    'link i of (# of) links
                    builder.Append(imember & vbTab)

                    '1. GPO name?
                    GPOGUIDArray = Split(gPLinkselement, "},")
                    ' The GUID is the text before the closing brace and comma, e.g. abc from
                    ' abc},cn=policies,...;0].
                    GPOGUID = GPOGUIDArray(0)
                    ' Unknown GUIDs, such as policies missing from the dump, are written as
                    ' gpo_name_notfound.
                    If gpodict.ContainsKey(GPOGUID) Then
                        builder.Append(gpodict.Item(GPOGUID) & vbTab)
                    Else
                        builder.Append("gpo_name_notfound" & vbTab)
                    End If
                    ' 2. GPO guid
                    builder.Append(GPOGUID & vbTab)
                    ' 3. GPO nr
                    GPOGUIDArray = Split(GPOGUIDArray(1), ";")
                    ' After the semicolon, the first character is the digit stored with the link,
                    ' e.g. 0 from 0].
                    GPOGUID = GPOGUIDArray(1)
                    GPOGUID = Mid(GPOGUID, 1, 1)
                    builder.Append(GPOGUID)
                    ' add to file
                    writer.WriteLine(builder.ToString)
                End If
            Next

        Else
            ' Keeps one row per OU so every OU appears in _25, with the same six columns as a link
            ' row.
            builder = New StringBuilder
            builder.Append(secondPart + vbTab)
            builder.Append("0" + vbTab)
            builder.Append("0" + vbTab)
            builder.Append("no_gpo_links" + vbTab)
            builder.Append("no_gpo_links" + vbTab)
            builder.Append("no_gpo_nr")
            writer.WriteLine(builder.ToString)
        End If

    End Sub

    ''' <summary>
    ''' Writes one row per group policy to _26 and records its display name in gpodict under its
    ''' lower-case GUID, for the OU pass. It also adds the policy to the recently-created list.
    ''' </summary>
    Sub writeGPOData(ByVal lineArray() As String, ByVal writer As System.IO.StreamWriter, ByVal gpodict As Dictionary(Of String, String))
        Dim builder As New StringBuilder
        Dim array1() As String
        Dim temp1 As String
        Dim GPO_GUID As String
        Dim tempString As String
        Dim whenCreated As Date
        Dim dumpdate As Date

        'Display Name
        builder.Append(lineArray(idisplayName) + vbTab)

        ' GUID
        array1 = Split(lineArray(iDN), "{")
        ' The GUID is the DN text between the first { and the next }; a DN without a brace makes
        ' the index throw.
        temp1 = array1(1)
        array1 = Split(temp1, "}")
        GPO_GUID = array1(0)
        'force GUIDs to lowercase
        GPO_GUID = GPO_GUID.ToLower
        ' Lowercased so it matches the lowercased gPLink text in writeOUData.
        builder.Append(GPO_GUID & vbTab)

        'Description
        builder.Append(lineArray(idescription) + vbTab)

        'whenCreated
        tempString = decodeWhenCreated(lineArray(iwhenCreated))
        builder.Append(tempString + vbTab)

        'whenChanged
        tempString = decodeWhenCreated(lineArray(iwhenChanged))
        builder.Append(tempString)

        'write row
        writer.WriteLine(builder.ToString)

        'add row to displayname lookup dictionary
        If gpodict.ContainsKey(GPO_GUID) = False Then
            ' When two policies share a GUID, the first display name is kept.
            gpodict.Add(GPO_GUID, lineArray(idisplayName))
        End If

        'change management - write GPO's created
        whenCreated = convertCSVDEDateStringToDate((lineArray(iwhenCreated)))
        dumpdate = Me.dumpdate
        If whenCreated > dumpdate.AddDays(-11) Then
            statistics.nrOfChangemgmtPolicies = statistics.nrOfChangemgmtPolicies + 1
            If statistics.changemgmtPolicies.ContainsKey(whenCreated) Then
                statistics.changemgmtPolicies(whenCreated) += "" & vbNewLine & vbTab & lineArray(idisplayName) + " " + lineArray(iDN)
            Else
                ' Policies are listed by display name followed by DN, unlike the other lists,
                ' which hold DNs only.
                statistics.changemgmtPolicies.Add(whenCreated, lineArray(idisplayName) + " " + lineArray(iDN))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the column titles of the _24 computers file; the conditional columns must match
    ''' writeComputerData in order.
    ''' </summary>
    Function composeComputerHeader() As String
        Dim temp As String

        temp = "computerName" & vbTab & _
            "diplayName" & vbTab & _
            "description" & vbTab & _
            "OU" & vbTab & _
            "whenCreated" & vbTab

        If control.lastLogonTimestampPresent Then
            temp &= "lastlogonDate" & vbTab & _
                "lastlogonDaysAgo" & vbTab
        End If

        temp &= "OperatingSystem" & vbTab & _
            "operatingSystemVersion" & vbTab

        ' The service-pack column appears only when that header field exists, as in
        ' writeComputerData.
        If ioperatingSystemServicePack <> -1 Then
            temp &= "operatingSystemServicePack" & vbTab
        End If

        temp &= "accountDisabled" & vbTab & _
            "accountLockedout" & vbTab & _
            "accountActive" & vbTab & _
            "pwdExpires" & vbTab & _
            "canChangePwd" & vbTab & _
            "accountExpires"
        Return (temp)

    End Function

    ''' <summary>
    ''' Writes one tab-separated row per computer and updates the computer counters, OU counts,
    ''' operating-system keys, sleeping list and recently-created list. The flags are decoded by the
    ''' same userAccountControl helpers as for users, with the lockout threshold taken from control.
    ''' </summary>
    Sub writeComputerData(ByRef lineArray() As String, ByVal writer As System.IO.StreamWriter)
        Dim builder As New StringBuilder
        Dim strAccountDisabled As String
        Dim strAccountLockedOut As String
        Dim whenCreated As Date
        Dim dumpdate As Date
        Dim strLastLogonDate As String
        Dim strLogonDaysAgo As String
        Dim lastLogonDays As Integer
        Dim strDN As String
        Dim strOSVersion As String

        'base name
        strDN = getNamefromDN(lineArray(iDN))
        ' The computer name is the value of the DN's first part.
        builder.Append(strDN & vbTab)

        'Display Name
        builder.Append(lineArray(idisplayName) + vbTab)

        'Description
        builder.Append(lineArray(idescription) + vbTab)

        'OU (not fullname)
        strDN = getOUfromDN(lineArray(iDN))
        builder.Append(strDN + vbTab)
        ' add computer to OU computer dictionary
        If statistics.ComputersPerOU.ContainsKey(strDN) Then
            ' Computers are counted per OU path, or under not_in_OU.
            statistics.ComputersPerOU(strDN) += 1
        Else
            statistics.ComputersPerOU.Add(strDN, 1)
        End If

        'whenCreated -> yyyy-mm-dd
        strDN = decodeWhenCreated(lineArray(iwhenCreated))
        builder.Append(strDN + vbTab)

        'change management
        whenCreated = convertCSVDEDateStringToDate((lineArray(iwhenCreated)))
        dumpdate = Me.dumpdate
        If whenCreated > dumpdate.AddDays(-11) Then
            statistics.nrOfChangemgmtComputers = statistics.nrOfChangemgmtComputers + 1
            If statistics.changemgmtComputers.ContainsKey(whenCreated) Then
                statistics.changemgmtComputers(whenCreated) += "" & vbNewLine & vbTab & lineArray(iDN)
            Else
                statistics.changemgmtComputers.Add(whenCreated, lineArray(iDN))
            End If
        End If

        ' Logon columns and the sleeping test run only when the dump has lastLogonTimestamp.
        If control.lastLogonTimestampPresent Then
            'get lastLogonDate
            strLastLogonDate = getLastLogonDateFromTimestamp(lineArray(ilastLogonTimestamp))
            builder.Append(strLastLogonDate + vbTab)
            strLogonDaysAgo = getLastLogonDaysAgoFromTimestampAndTodayDate((lineArray(ilastLogonTimestamp)), dumpdate)
            builder.Append(strLogonDaysAgo + vbTab)

            ' add computer to sleeping computers dict
            If Not strLogonDaysAgo = "?_lastlogon" Then
                ' Unlike users, computers are added whether active or not, and only at 150 days or
                ' more.
                lastLogonDays = strLogonDaysAgo
                If lastLogonDays > 149 Then
                    statistics.nrOfSleepingComputers = statistics.nrOfSleepingComputers + 1
                    If statistics.sleepingComputers.ContainsKey(lastLogonDays) Then
                        statistics.sleepingComputers(lastLogonDays) += "" & vbNewLine & vbTab & lineArray(iDN)
                    Else
                        statistics.sleepingComputers.Add(lastLogonDays, lineArray(iDN))
                    End If
                End If
            End If
        End If

        'Operating system
        strDN = lineArray(ioperatingSystem)
        ' An empty operating-system field is shown as ?_os, and the same placeholder goes into the
        ' statistics key.
        If strDN.Length < 1 Then
            builder.Append("?_os" & vbTab)
            strOSVersion = "?_os "
        Else
            builder.Append(strDN & vbTab)
            strOSVersion = strDN & " "
        End If

        'OS version
        strDN = lineArray(ioperatingSystemVersion)
        If strDN.Length < 1 Then
            builder.Append("?_osversion" & vbTab)
            strOSVersion &= " ?_osversion "
        Else
            builder.Append(strDN & vbTab)
            ' Because each part adds its own spaces, the key reads as the OS text, two spaces, the
            ' version, two spaces and the service pack. Computers differing in any part get
            ' separate keys.
            strOSVersion &= " " & strDN & " "
        End If

        'os service pack
        If ioperatingSystemServicePack <> -1 Then
            ' Read only when that column exists, which keeps the row aligned with
            ' composeComputerHeader.
            strDN = lineArray(ioperatingSystemServicePack)
            If strDN.Length < 1 Then
                builder.Append("?_sp" & vbTab)
                strOSVersion &= " ?_sp"
            Else
                builder.Append(strDN & vbTab)
                strOSVersion &= " " & strDN
            End If
        End If

        'add computer os to dictionary
        If statistics.osVersionsComputers.ContainsKey(strOSVersion) Then
            ' Each distinct combined key is counted once per computer.
            statistics.osVersionsComputers(strOSVersion) += 1
        Else
            statistics.osVersionsComputers.Add(strOSVersion, 1)
        End If


        'userAccountControl disabled/enabled
        strAccountDisabled = getUserDisabledFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(strAccountDisabled & vbTab)
        ' Anything other than not_disabled, including the error marker, counts as disabled.
        If InStr(strAccountDisabled, "not_disabled") <= 0 Then
            statistics.nrOfComputersDisabled = statistics.nrOfComputersDisabled + 1
        End If

        'userAccountControl and BadPwdCount locked out/not locked out
        strAccountLockedOut = getUserLockedOutFromUserAccountControlAndBadPwdCount(lineArray(iuserAccountControl),
                                                                                   lineArray(ibadPwdCount), control.badPasswordCount)
        builder.Append(strAccountLockedOut & vbTab)
        ' Computers use the same lockout rule as users, including the badPwdCount test against the
        ' domain threshold.
        If InStr(strAccountLockedOut, "not_locked") <= 0 Then
            statistics.nrOfComputersLockedOut = statistics.nrOfComputersLockedOut + 1
        End If

        'account active or not
        If InStr(strAccountDisabled, "not_disabled") > 0 And InStr(strAccountLockedOut, "not_locked") > 0 Then
            ' Active means both texts contain their not_ form, matching the users' definition.
            builder.Append("active" & vbTab)
            statistics.nrOfComputersActive = statistics.nrOfComputersActive + 1
        Else
            builder.Append("not_active" & vbTab)
            statistics.nrOfComputersNotActive = statistics.nrOfComputersNotActive + 1
        End If

        'userAccountControl pwdexpires/pwdnexpires
        strDN = getPasswordExpiresFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(strDN & vbTab)
        If InStr(strDN, "not_pwdexpires") > 0 Then
            statistics.nrOfComputersPasswordCannotExpire = statistics.nrOfComputersPasswordCannotExpire + 1
        End If

        'userAccountControl canchangepwd/cannot change pwd
        strDN = getCanChangePasswordFromUserAccountControl(lineArray(iuserAccountControl))
        builder.Append(strDN & vbTab)
        If InStr(strDN, "not_canchangepwd") > 0 Then
            statistics.nrOfComputersPasswordCannotChange = statistics.nrOfComputersPasswordCannotChange + 1
        End If

        'when account expires
        strDN = decodeAccountExpires(lineArray(iaccountExpires))
        builder.Append(strDN)
        'statistic
        If InStr(strDN, "not_acctexpires") <= 0 Then
            ' Any decoded expiry date counts as an expiring account.
            statistics.nrOfComputersAccountExpires = statistics.nrOfComputersAccountExpires + 1
        End If

        'write computer
        writer.WriteLine(builder.ToString)

    End Sub

    ''' <summary>
    ''' Opens the viewer of the rows held in memory, but only after a file with a valid header has
    ''' been read.
    ''' </summary>
    Private Sub FileViewerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileViewerToolStripMenuItem.Click
        Dim fileBrowser As New FileBrowser
        ' headerOK keeps its last value, so after one successful open the viewer stays available
        ' until a later open fails the header check.
        If control.headerOK = True Then
            fileBrowser.ShowDialog()
        Else
            MsgBox("This viewer only shows the active input file (from memory)." + Chr(13) + Chr(10) + _
                   "Please use FILE > OPEN first to read file into memory." + Chr(13) + Chr(10))
        End If

    End Sub

    ''' <summary>
    ''' Opens the personal-accounts dialog modally.
    ''' </summary>
    Private Sub PersonalAccountsToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PersonalAccountsToolStripMenuItem.Click
        Dim PersonalAccounts As New PersonalAccounts
        PersonalAccounts.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the tab-separated file viewer modally; it can open the files written by the analysis.
    ''' </summary>
    Private Sub AnyTabseparatedFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnyTabseparatedFileToolStripMenuItem.Click
        Dim TabSeparatedFileViewer As New TabSeparatedFileViewer
        TabSeparatedFileViewer.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the password-search dialog modally.
    ''' </summary>
    Private Sub FindPasswordsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindPasswordsToolStripMenuItem.Click
        Dim FindPasswords As New FindPasswords
        FindPasswords.ShowDialog()

    End Sub
End Class
