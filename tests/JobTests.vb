Imports System.IO
Imports System.Threading
Imports Xunit

' Each test starts the built DZCLP.exe under mono, as a user does, in a home folder of its own,
' clicks its windows with xdotool and reads the files afterwards.
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' Name of the settings element under test; Element wraps a value in it, and Empty holds it
    ''' self-closed.
    ''' </summary>
    Const Tag As String = "_additionalStartupParameters"
    ''' <summary>
    ''' DZCLP.exe, config.cfg and the DayZCommander script are all found here, and Run uses it as
    ''' the working directory.
    ''' </summary>
    Private ReadOnly Bin As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random home folder,
    ''' which Dispose deletes.
    ''' </summary>
    Private ReadOnly Home As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly Settings As String = Path.Combine(Home, "share", "DayZCommander", "settings.xml")
    Private ReadOnly Saved As String = Path.Combine(Home, "Desktop", "DayZCommanderSave.txt")
    ''' <summary>
    ''' The expected element text; the tests compare the settings file against this exact content
    ''' after Element wraps it.
    ''' </summary>
    Private ReadOnly Param As String = File.ReadAllText(Path.Combine(Bin, "config.cfg"))
    ''' <summary>
    ''' Every process that Run starts, so Dispose can stop any that are still running.
    ''' </summary>
    Private ReadOnly Started As New List(Of Process)
    Private Shared ReadOnly Empty As String = "<Settings><" & Tag & "/></Settings>"
    ''' <summary>
    ''' A present parameter ("-old"), which makes the program open its choice window instead of
    ''' installing.
    ''' </summary>
    Private Shared ReadOnly Existing As String = "<Settings>" & Element("-old") & "</Settings>"

    Public Sub New()
        ' Both folders must exist before StartProgram writes settings.xml and before the program
        ' writes the desktop file.
        Directory.CreateDirectory(Path.GetDirectoryName(Settings))
        Directory.CreateDirectory(Path.GetDirectoryName(Saved))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Every started process is stopped and waited for before the home folder is deleted.
        For Each p In Started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(Home, True)
    End Sub

    Private Function Run(file As String, args As String) As Process
        Dim info As New ProcessStartInfo(file, args) With {.UseShellExecute = False, .WorkingDirectory = Bin}
        ' HOME and XDG_DATA_HOME point into the test folder, which is where Settings and Saved
        ' expect the program's files.
        info.EnvironmentVariables("HOME") = Home
        info.EnvironmentVariables("XDG_DATA_HOME") = Path.Combine(Home, "share")
        ' Lets Mono map Windows-style paths and case differences onto the Linux file system.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p = Process.Start(info)
        Started.Add(p)
        Return p
    End Function

    Private Function StartProgram(content As String) As Process
        File.WriteAllText(Settings, content)
        Return Run("mono", "DZCLP.exe")
    End Function

    Private Shared Function Xdotool(args As String) As String
        ' Output is read to the end before WaitForExit, so a full pipe cannot block the child.
        Dim p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim output = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return output
    End Function

    ' The newest window with this title that is not the one given, waiting up to 30 seconds.
    Private Shared Function WaitWindow(title As String, Optional notThis As String = "") As String
        ' 150 tries at 200 ms each give the 30 seconds.
        For i = 1 To 150
            ' The anchored pattern matches the exact title only; xdotool prints one id per line,
            ' and the last one is taken as the newest.
            Dim ids = Xdotool("search --name ^" & title & "$").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            ' With notThis set, a second box is returned only once its id differs from the first
            ' box's id.
            If ids.Length > 0 AndAlso ids.Last() <> notThis Then Return ids.Last()
            Thread.Sleep(200)
        Next
        Throw New TimeoutException("no window " & title)
    End Function

    ' Clicks a point of the choice window; the points are the buttons' centres in Form1.Designer.vb.
    ' Under Mono the form's first window is replaced by another as Form1_Load sets ShowInTaskbar,
    ' so the newest is looked up again once it has settled.
    Private Shared Sub Click(x As Integer, y As Integer)
        WaitWindow("DZLP")
        Thread.Sleep(1000)
        Xdotool("mousemove --window " & WaitWindow("DZLP") & " " & x & " " & y & " click 1")
    End Sub

    ' Clicks OK in the program's message box and returns the box's window.
    Private Shared Function ClickOK(Optional notThis As String = "") As String
        Dim box = WaitWindow("DZCLP", notThis)
        Thread.Sleep(500)
        ' The --shell output has KEY=value lines, which are parsed into integers by key.
        Dim size = Xdotool("getwindowgeometry --shell " & box).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries) _
            .Select(Function(l) l.Split("="c)).ToDictionary(Function(kv) kv(0), Function(kv) CInt(kv(1)))
        ' Clicks centred and 22 px above the bottom edge, where the OK button is; a 300×120 box is
        ' clicked at 150,98.
        Xdotool("mousemove --window " & box & " " & size("WIDTH") \ 2 & " " & size("HEIGHT") - 22 & " click 1")
        Return box
    End Function

    Private Shared Function Element(text As String) As String
        Return "<" & Tag & ">" & text & "</" & Tag & ">"
    End Function

    Private Shared Sub AssertExits(p As Process)
        ' Waits at most 30 seconds; a false result fails the test with this message.
        Assert.True(p.WaitForExit(30000), "the program did not exit")
    End Sub

    <Fact>
    Public Sub InstallsIntoEmptyElementAndExits()
        AssertExits(StartProgram(Empty))
        ' Exact equality shows the self-closed element now holds Param and nothing else changed.
        Assert.Equal("<Settings>" & Element(Param) & "</Settings>", File.ReadAllText(Settings))
    End Sub

    Private Sub WaitsForDayZCommander(content As String, override As Boolean)
        ' The DayZCommander script is started from Bin, and the 500 ms let it come up before the
        ' program starts.
        Dim commander = Run("sh", Path.Combine(Bin, "DayZCommander"))
        Thread.Sleep(500)
        Dim p = StartProgram(content)
        ' Existing content opens the choice window first, and 77,40 is the override button.
        If override Then Click(77, 40)
        Dim first = ClickOK()
        ' A second box with a new id shows that the program asks again while DayZCommander still
        ' runs.
        WaitWindow("DZCLP", first)
        Assert.False(p.HasExited)
        ' The file must stay untouched while the program waits.
        Assert.Equal(content, File.ReadAllText(Settings))
        commander.Kill()
        commander.WaitForExit()
        ' With DayZCommander gone, OK on the second box lets the program write the file and exit.
        ClickOK(first)
        AssertExits(p)
        ' Contains holds for both the Empty and the Existing starting content.
        Assert.Contains(Element(Param), File.ReadAllText(Settings))
    End Sub

    <Fact>
    Public Sub WaitsForDayZCommanderBeforeInstalling()
        WaitsForDayZCommander(Empty, False)
    End Sub

    <Fact>
    Public Sub WaitsForDayZCommanderBeforeOverriding()
        WaitsForDayZCommander(Existing, True)
    End Sub

    <Fact>
    Public Sub ExistingParameterOpensChoiceWindow()
        Dim p = StartProgram(Existing)
        WaitWindow("DZLP")
        ' The second gives the program time to exit if it were going to.
        Thread.Sleep(1000)
        Assert.False(p.HasExited)
        Assert.Equal(Existing, File.ReadAllText(Settings))
    End Sub

    <Fact>
    Public Sub OverrideReplacesElementAndKeepsTheRest()
        ' Newlines and sibling elements around the element check that only its text is replaced.
        Dim p = StartProgram("<Settings>" & vbLf & "<a/>" & Element("-old -x") & "<b>1</b>" & vbLf & "</Settings>")
        Click(77, 40)
        AssertExits(p)
        Assert.Equal("<Settings>" & vbLf & "<a/>" & Element(Param) & "<b>1</b>" & vbLf & "</Settings>", File.ReadAllText(Settings))
    End Sub

    <Fact>
    Public Sub SaveOldAppendsToDesktopFileAndStaysOpen()
        Dim p = StartProgram(Existing)
        ' 211,40 is the save button, and each click is followed by a message box, so the second
        ' ClickOK waits for a new box.
        Click(211, 40)
        Dim first = ClickOK()
        Click(211, 40)
        ClickOK(first)
        Thread.Sleep(1000)
        Assert.False(p.HasExited)
        ' Two clicks give two lines, so each click appends to the file rather than overwriting it.
        Assert.Equal("-old" & vbNewLine & "-old" & vbNewLine, File.ReadAllText(Saved))
        Assert.Equal(Existing, File.ReadAllText(Settings))
    End Sub

    <Fact>
    Public Sub MissingElementIsReportedByOverrideAndSave()
        ' With no such element, both override and save answer with a message box and change
        ' nothing.
        Dim p = StartProgram("<Settings/>")
        Click(77, 40)
        Dim first = ClickOK()
        Click(211, 40)
        ClickOK(first)
        Thread.Sleep(1000)
        Assert.False(p.HasExited)
        Assert.Equal("<Settings/>", File.ReadAllText(Settings))
        Assert.False(File.Exists(Saved))
    End Sub

    <Fact>
    Public Sub CancelExitsAndLeavesFileUnchanged()
        Dim p = StartProgram(Existing)
        ' 346,40 is the cancel button.
        Click(346, 40)
        AssertExits(p)
        Assert.Equal(Existing, File.ReadAllText(Settings))
        Assert.False(File.Exists(Saved))
    End Sub
End Class
