Imports System.Diagnostics
Imports System.Reflection
Imports Xunit

''' <summary>Start, File > Exit and Help.</summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartShowsTheDefaultForm1WithItsMenu()
        ' RunProgram runs this on a fresh STA thread, so MainForm and the default instance that
        ' OnCreateMainForm sets both belong to that thread's Form1.
        RunProgram(Sub()
                       Dim application As New analyzecsvde.My.MyApplication()
                       Dim hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                       ' OnCreateMainForm is not public, so it is found with NonPublic and
                       ' Instance and invoked by reflection; the next assert reads the hidden
                       ' MainForm property to check that it picked the default Form1.
                       application.GetType().GetMethod("OnCreateMainForm", hidden).Invoke(application, Nothing)
                       Assert.Same(MainForm, application.GetType().GetProperty("MainForm", hidden).GetValue(application))
                       Assert.Equal("Analyze csvde dump file", MainForm.Text)
                       Assert.Equal({"&File", "&View", "&Special", "&Help"}, MainForm.MenuStrip1.Items.Cast(Of ToolStripItem)().Select(Function(i) i.Text))
                   End Sub)
    End Sub

    ''' <summary>The program itself, started as a user starts it, left through File > Exit from the keyboard.</summary>
    <Fact>
    Public Sub FileExitEndsTheProgram()
        Dim search As String = "search --name ""^Analyze csvde dump file$"""
        ' Windows of the tests' own Form1 may carry the same title.
        Dim before As String() = Run("xdotool", search).Split(CChar(vbLf))
        ' The built assembly runs under mono in a process of its own, so its exit code can be
        ' checked after the keystrokes.
        Dim program As Process = Process.Start(New ProcessStartInfo("mono", """" & GetType(analyzecsvde.Form1).Assembly.Location & """") With {.UseShellExecute = False})
        Try
            Dim window As String = Nothing
            ' Polls up to 100 times, 200 ms apart, so for about 20 seconds, until a window id that
            ' was not in before appears.
            For wait As Integer = 1 To 100
                window = Run("xdotool", search).Split(CChar(vbLf)).Except(before).FirstOrDefault()
                If window IsNot Nothing Then Exit For
                System.Threading.Thread.Sleep(200)
            Next
            Assert.NotNull(window)
            ' Alt+F opens the File menu, the one-second sleep lets it appear, and x then picks
            ' Exit.
            Run("xdotool", "windowfocus --sync " & window & " key alt+f sleep 1 key x")
            Assert.True(program.WaitForExit(15000), "the program is still running")
            Assert.Equal(0, program.ExitCode)
        Finally
            ' This also runs after a failed assertion, so a hung program is not left behind.
            If Not program.HasExited Then program.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub HelpGivesTheInstructions()
        Dim messages As New List(Of String)
        RunProgram(Sub() WithAnswers(AddressOf MainForm.HelpToolStripMenuItem.PerformClick, ReadMessage(messages)))

        Assert.StartsWith("Step 1 - Create the dumpfile:", Assert.Single(messages))
        Assert.Contains("csvde -f csvde.txt", messages(0))
        Assert.Contains("Use:  File > Open  from the menu.", messages(0))
    End Sub

    Private Shared Function Run(ByVal command As String, ByVal arguments As String) As String
        Using tool As Process = Process.Start(New ProcessStartInfo(command, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' Waits at most 30 seconds; Trim drops the trailing newline, so an empty result splits
            ' into one empty string.
            If Not tool.WaitForExit(30000) Then tool.Kill()
            Return tool.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function
End Class
