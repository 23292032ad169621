Imports System.IO
Imports Xunit

''' <summary>Special > Personal accounts (PersonalAccounts) and Special > Find passwords (FindPasswords).</summary>
Public Class SpecialTests

    ''' <summary>
    ''' File > Open of the sample dump, then Special > Personal accounts with the lists loaded
    ''' through its buttons: first names john and mary, surname smith, keywords service, backup,
    ''' test and temp.
    ''' </summary>
    Private Shared Sub WithListsLoaded(ByVal folder As String, ByVal check As Action(Of analyzecsvde.PersonalAccounts))
        ' The list files are written before the program starts, so the file dialogs opened by the
        ' three buttons can choose them by full path.
        File.WriteAllLines(Path.Combine(folder, "first.txt"), {"John", "mary"})
        File.WriteAllLines(Path.Combine(folder, "sur.txt"), {"smith"})
        File.WriteAllLines(Path.Combine(folder, "keywords.txt"), {"service", "backup", "test", "temp"})
        RunProgram(Sub()
                       ' OpenDump answers the file dialog and then CheckDumpDate, leaving the
                       ' guessed date.
                       OpenDump(SampleDump.Write(folder))
                       ' The first step answers the PersonalAccounts form itself; the three
                       ' ChooseFile steps answer, in order, the file dialogs that FirstNames,
                       ' SurNames and Keywords open while that step runs, each from the timer that
                       ' WithAnswers starts for a step.
                       WithAnswers(AddressOf MainForm.PersonalAccountsToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim accounts As analyzecsvde.PersonalAccounts = DirectCast(dialog, analyzecsvde.PersonalAccounts)
                                       accounts.FirstNames.PerformClick()
                                       accounts.SurNames.PerformClick()
                                       accounts.Keywords.PerformClick()
                                       ' check runs while the form is still open modally, so it
                                       ' can press Run or call methods on the loaded lists before
                                       ' Finish closes it.
                                       check(accounts)
                                       accounts.Finish.PerformClick()
                                   End Sub,
                                   ChooseFile(Path.Combine(folder, "first.txt")), ChooseFile(Path.Combine(folder, "sur.txt")),
                                   ChooseFile(Path.Combine(folder, "keywords.txt")))
                   End Sub)
    End Sub

    <Fact>
    Public Sub PersonalAccountsWritesAVerdictPerUser()
        Dim folder As String = NewFolder()
        ' Run writes csvde_14_personalaccounts.txt beside the dump, with one row per user row in
        ' file order, and Report reads it back.
        WithListsLoaded(folder, Sub(accounts) accounts.Run.PerformClick())

        ' u1042 is a person only through its cn, ksmith, whose fragment smith is a listed surname.
        Assert.Equal({"accountName" & vbTab & "isPerson" & vbTab & "isActive" & vbTab & "isAdmin",
                      "John Smith" & vbTab & "person" & vbTab & "active" & vbTab & "not_admin",
                      "Old User" & vbTab & "?" & vbTab & "not_active" & vbTab & "not_admin",
                      "Locked User" & vbTab & "?" & vbTab & "not_active" & vbTab & "not_admin",
                      "New User" & vbTab & "?" & vbTab & "active" & vbTab & "not_admin",
                      "svc backup" & vbTab & "non_person" & vbTab & "active" & vbTab & "not_admin",
                      "Admin One" & vbTab & "?" & vbTab & "active" & vbTab & "admin",
                      "u1042" & vbTab & "person" & vbTab & "active" & vbTab & "not_admin"}, Report(folder, "14_personalaccounts"))
    End Sub

    ''' <summary>Rows where an earlier rule of the decision table must win over a later one.</summary>
    <Fact>
    Public Sub DecisionTableTakesTheFirstMatchingRule()
        Dim verdicts As New List(Of String)
        WithListsLoaded(NewFolder(),
                        Sub(accounts)
                            ' Each row is judged after the lists are loaded, so the verdict rests
                            ' on the names and keywords read from the three files.
                            For Each more As String() In {
                                    New String() {"givenName", "Karl", "description", "Smith"},
                                    New String() {"givenName", "John", "description", "Smith", "isCriticalSystemObject", "TRUE"},
                                    New String() {"givenName", "John", "description", "Smith service backup test temp"},
                                    New String() {"description", "John Smith service backup test temp"}}
                                ' All four rows share the name u2001 and differ only in the pairs
                                ' from more; every other column is empty.
                                Dim row As String() = SampleDump.Fields({"DN", "CN=u2001,OU=Staff,DC=example,DC=com", "objectClass", "user",
                                                                         "distinguishedName", "CN=u2001,OU=Staff,DC=example,DC=com", "name", "u2001"}.Concat(more).ToArray())
                                ' Calling analyzePersonalData directly gives one verdict per row
                                ' without writing a report; the result is the account name, a tab
                                ' and the verdict.
                                verdicts.Add(accounts.analyzePersonalData(row))
                            Next
                        End Sub)

        ' Surname and one personal field only: rule 16 (?) before rule 24 (person).
        ' A critical system object: rule 05 (non_person) before rule 15 (person).
        ' Names, a personal field and four keywords: rule 07 (?) before rule 17 (non_person).
        ' Names and four keywords, no personal field: rule 17 (non_person) before rule 19 (person).
        Assert.Equal({"u2001" & vbTab & "?", "u2001" & vbTab & "non_person", "u2001" & vbTab & "?", "u2001" & vbTab & "non_person"}, verdicts)
    End Sub

    <Fact>
    Public Sub AccountNameFragmentsAndPersonalNameWords()
        ' The form is built but never shown, since these methods need no dump in memory.
        Using accounts As New analyzecsvde.PersonalAccounts()
            Dim names As New Dictionary(Of String, Integer)
            ' At most three characters in all are cut off the two ends, never leaving fewer than three.
            accounts.fillDictionaryFromAccountName("JSmith", names)
            ' Traced for jsmith, six letters: the cuts are ordered first by letters dropped from
            ' the left, then from the right, 0+0 to 0+3, 1+0 to 1+2, 2+0, 2+1 and 3+0.
            Assert.Equal({"jsmith", "jsmit", "jsmi", "jsm", "smith", "smit", "smi", "mith", "mit", "ith"}, names.Keys)
            names.Clear()
            accounts.fillDictionaryFromAccountName("johnsmith", names)
            ' johnsmith has nine letters, so dropping at most three from the left reaches nsmith
            ' but never smith.
            Assert.Contains("nsmith", names.Keys)
            Assert.DoesNotContain("smith", names.Keys)
            names.Clear()
            accounts.fillDictionaryFromAccountName("abc", names)
            ' A three-letter name allows no cut, so only the whole name is kept.
            Assert.Equal({"abc"}, names.Keys)

            names.Clear()
            ' Commas, spaces, dots, at signs and hyphens split the words, which are lower-cased;
            ' the second call adds only example, as john and smith are already keys.
            accounts.fillDictionaryFromPersonalName("Smith, John", names)
            accounts.fillDictionaryFromPersonalName("john.smith@example", names)
            accounts.fillDictionaryFromPersonalName("Anne-Marie", names)
            Assert.Equal({"smith", "john", "example", "anne", "marie"}, names.Keys)
        End Using
    End Sub

    <Fact>
    Public Sub PersonalAccountsRunBeforeTheListsGivesAMessage()
        Dim folder As String = NewFolder()
        Dim messages As New List(Of String)
        RunProgram(Sub()
                       OpenDump(SampleDump.Write(folder))
                       ' Run is pressed before any list is loaded, so the only dialog expected
                       ' after the form is the error message box.
                       WithAnswers(AddressOf MainForm.PersonalAccountsToolStripMenuItem.PerformClick,
                                   Sub(dialog) DirectCast(dialog, analyzecsvde.PersonalAccounts).Run.PerformClick(),
                                   ReadMessage(messages))
                   End Sub)

        Assert.Equal("ERROR: You need valid list of keywords or names.", Assert.Single(messages))
        ' The failed Run leaves no report behind.
        Assert.False(File.Exists(Path.Combine(folder, "csvde_14_personalaccounts.txt")))
    End Sub

    <Fact>
    Public Sub FindPasswordsListsUsersWhoseAttributesMatch()
        Dim folder As String = NewFolder()
        Dim log As String = ""
        RunProgram(Sub()
                       OpenDump(SampleDump.Write(folder))
                       WithAnswers(AddressOf MainForm.FindPasswordsToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim finder As analyzecsvde.FindPasswords = DirectCast(dialog, analyzecsvde.FindPasswords)
                                       ' Load puts the default pattern in place before the step
                                       ' sees the form.
                                       Assert.Equal("password|passwd|pwd", finder.TextBox1.Text)
                                       ' The first Run writes the report; the next two stop with a
                                       ' log line before any file is opened, so the report keeps
                                       ' its rows.
                                       finder.Run.PerformClick()
                                       finder.TextBox1.Text = ""
                                       finder.Run.PerformClick()
                                       ' An unbalanced parenthesis makes the Regex constructor
                                       ' throw ArgumentException, which Run logs after ERROR:
                                       ' instead of failing.
                                       finder.TextBox1.Text = "pwd("
                                       finder.Run.PerformClick()
                                       log = finder.LogTextBox1.Text
                                       finder.Finish.PerformClick()
                                   End Sub)
                   End Sub)

        ' Backup Operators' description holds pwd too, but it is a group.
        Assert.Equal({"accountName" & vbTab & "attribute" & vbTab & "value", "Locked User" & vbTab & "description" & vbTab & "password Welcome01"},
                     Report(folder, "15_passwords"))
        ' The seven user rows are counted, and the one match is Locked User's description.
        Assert.Contains("Users read: 7" & vbCrLf & "Matches written: 1" & vbCrLf, log)
        Assert.Contains("ERROR: Empty search pattern" & vbCrLf & "ERROR: ", log)
    End Sub

    <Fact>
    Public Sub FindPasswordsWithNoFileInMemoryWritesNothing()
        Dim log As String = ""
        RunProgram(Sub()
                       WithAnswers(AddressOf MainForm.FindPasswordsToolStripMenuItem.PerformClick,
                                   Sub(dialog)
                                       Dim finder As analyzecsvde.FindPasswords = DirectCast(dialog, analyzecsvde.FindPasswords)
                                       ' Without File > Open the header check fails first, so the
                                       ' log gets one line and no report is written.
                                       finder.Run.PerformClick()
                                       log = finder.LogTextBox1.Text
                                       finder.Finish.PerformClick()
                                   End Sub)
                   End Sub)

        Assert.Equal("ERROR: Use ""File > Open"" first" & vbCrLf, log)
    End Sub
End Class
