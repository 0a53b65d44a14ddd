Imports System.Diagnostics
Imports FileShredder

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for each test, so every test gets its own random temp folder holding
''' an empty sub folder, and the folder is deleted with all its contents afterwards.
''' </summary>
Public Class FrmMainTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Makes a file whose creation time, as Mono reads it, is that many minutes ago.</summary>
    Private Function MakeFile(ByVal name As String, Optional ByVal minutesAgo As Integer = 0) As String
        Dim f As String = Path.Combine(dir, name)
        File.WriteAllText(f, name)
        ' Ages the file by moving its last write time back; with zero minutes it keeps the time it
        ' was just written.
        If minutesAgo > 0 Then File.SetLastWriteTime(f, Now.AddMinutes(-minutesAgo))
        Return f
    End Function

    <Fact>
    Public Sub StartShreddingDeletesMatchesAndReportsCounts()
        ' a.txt is the one top-level match, b.log never matches *.txt, and sub/c.txt can only be
        ' reached with subfolders on.
        Dim top As String = MakeFile("a.txt"), other As String = MakeFile("b.log"), deep As String = MakeFile("sub/c.txt")
        Using d As New FormDriver
            d.Form.txtInput.Text = dir
            d.Form.txtWildcard.Text = "*.txt"
            d.Form.chkSubfolders.Checked = False
            Dim msg As String = d.Run()
            Assert.Contains("File Shredder completed.", msg)
            Assert.Contains("Files Shredded: 1" & vbCrLf & "Files Ignored: 0" & vbCrLf & "Files Remaining: 0", msg)
            Assert.False(File.Exists(top))
            Assert.True(File.Exists(deep))
            Assert.Equal("Ready", d.Form.lblStatus.Text)
            Assert.True(d.Form.txtInput.Enabled)

            ' a.txt is already gone, so the one shredded file on this second run is sub/c.txt;
            ' b.log still survives.
            d.Form.chkSubfolders.Checked = True
            Assert.Contains("Files Shredded: 1", d.Run())
            Assert.False(File.Exists(deep))
            Assert.True(File.Exists(other))
        End Using
    End Sub

    ''' <summary>
    ''' The cut-off is days × 1440 + minutes. Row one: 2880, with the files at 4320 and 1440. Row
    ''' two: 30, with the files at 60 and 10. Row three: 1470, with the files at 1480 and 1450, so
    ''' the minutes must be added to the days.
    ''' </summary>
    <Theory>
    <InlineData(2, 0, 3 * 1440, 1440)>
    <InlineData(0, 30, 60, 10)>
    <InlineData(1, 30, 1440 + 40, 1440 + 10)>
    Public Sub AgeFilterDeletesOnlyFilesOlderThanDaysPlusMinutes(ByVal days As Integer, ByVal minutes As Integer, ByVal oldAge As Integer, ByVal youngAge As Integer)
        Dim old As String = MakeFile("old.txt", oldAge), young As String = MakeFile("young.txt", youngAge)
        Using d As New FormDriver
            d.Form.txtInput.Text = dir
            d.Form.chkAge.Checked = True
            d.Form.txtAgeDays.Text = days.ToString()
            d.Form.txtAgeMinutes.Text = minutes.ToString()
            ' The young file is the one counted as ignored.
            Assert.Contains("Files Shredded: 1" & vbCrLf & "Files Ignored: 1", d.Run())
            Assert.False(File.Exists(old))
            Assert.True(File.Exists(young))
        End Using
    End Sub

    ''' <summary>
    ''' Each row spoils one box. The age boxes get "-1" and the others a single space, so a blank of
    ''' whitespace must count as missing.
    ''' </summary>
    <Theory>
    <InlineData("txtInput", "Missing the input folder location.")>
    <InlineData("txtWildcard", "Missing the wildcard.")>
    <InlineData("txtAgeDays", "Invalid file age (day) entered.")>
    <InlineData("txtAgeMinutes", "Invalid file age (minute) entered.")>
    Public Sub ChecksWarnFocusTheBoxAndDeleteNothing(ByVal box As String, ByVal warning As String)
        Dim f As String = MakeFile("a.txt")
        Using d As New FormDriver
            d.Form.txtInput.Text = dir
            d.Form.chkAge.Checked = True
            ' Finds the box by name in grpMain's controls, so each name in the rows must be a
            ' control in that group.
            Dim bad As TextBox = CType(d.Form.grpMain.Controls(box), TextBox)
            bad.Text = If(box.StartsWith("txtAge"), "-1", " ")
            Assert.StartsWith(warning, d.Run())
            ' The warning must leave focus on the box that failed, with Start usable again.
            Assert.Same(bad, d.Form.ActiveControl)
            Assert.True(d.Form.btnStart.Enabled)
            Assert.True(File.Exists(f))
        End Using
    End Sub

    <Fact>
    Public Sub MissingFolderEndsTheRunWithTheReason()
        Using d As New FormDriver
            ' This folder is never created, and the reason shown must name it.
            d.Form.txtInput.Text = Path.Combine(dir, "none")
            Dim msg As String = d.Run()
            Assert.StartsWith("Unable to complete the File Shredder operation." & vbCrLf & vbCrLf & "Reason: ", msg)
            Assert.Contains("none", msg)
        End Using
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub CancelOrCloseStopsTheRun(ByVal closeWindow As Boolean)
        Dim f As String = MakeFile("a.txt")
        Using d As New FormDriver
            d.Form.txtInput.Text = dir
            ' Clicks Start directly rather than through Run, so the test can act while the work is
            ' still pending.
            d.Form.btnStart.PerformClick()
            Assert.True(d.Form.lblCancel.Visible)
            If closeWindow Then
                d.Form.Close()
                Assert.True(d.Form.IsDisposed)
            Else
                d.Form.lblCancel.PerformClick()
                Assert.True(d.Form.btnStart.Enabled)
                Assert.Equal("Ready", d.Form.lblStatus.Text)
            End If
            ' The worker would have deleted the file after its one-second pause.
            d.WaitFor(Function() Not File.Exists(f) OrElse d.Messages.Count > 0, 2)
            Assert.True(File.Exists(f))
            Assert.Empty(d.Messages)
        End Using
    End Sub

    ''' <summary>
    ''' Each row lists the files expected to remain as sorted relative paths. With /fileage 1 and no
    ''' subfolders, only the top-level old.txt is old enough. With only /silent, nothing is deleted.
    ''' </summary>
    <Theory>
    <InlineData("/folder {0} /wildcard *.txt /subfolders /silent", "new.log")>
    <InlineData("/folder {0} /fileage 1 /silent", "new.log new.txt sub/old.txt")>
    <InlineData("/folder {0} /fileagemin 60 /wildcard *.txt /silent", "new.log new.txt sub/old.txt")>
    <InlineData("/silent", "new.log new.txt old.txt sub/old.txt")>
    Public Sub CommandLineFillsTheFormAndSilentRunExits(ByVal args As String, ByVal kept As String)
        MakeFile("new.txt")
        MakeFile("new.log")
        MakeFile("old.txt", 2 * 1440)
        MakeFile("sub/old.txt", 2 * 1440)
        ' App.exe is started from the output folder: the shadow copy lacks its resource reader.
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.exe")
        ' The exe path and the folder are both quoted, and the folder replaces {0} in the
        ' arguments.
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Format(args, """" & dir & """"))
        info.UseShellExecute = False
        Using p As Process = Process.Start(info)
            ' The run must exit on its own within 30 seconds; if it does not, the test fails.
            Assert.True(p.WaitForExit(30000), "a silent run must close the program")
        End Using
        ' Strips the folder and its separator and sorts the rest, so the paths compare with the
        ' expected list as written.
        Dim left As String() = Directory.GetFiles(dir, "*", SearchOption.AllDirectories) _
            .Select(Function(f) f.Substring(dir.Length + 1)).OrderBy(Function(f) f).ToArray()
        Assert.Equal(kept.Split(" "c), left)
    End Sub

End Class
