' Form1's jobs, run through the form as the program joins it. Needs a display, and the stand-ins of
' stubs/host in the environment for the reload.
Public Class Form1Tests

    ''' <summary>
    ''' Makes a fresh random folder under the temp path and sets it as the process's current
    ''' directory, so each test sees its own files only.
    ''' </summary>
    Private Shared Function NewCurrentFolder(name As String) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), name)
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
        Return folder
    End Function

    <Fact>
    Public Sub ReloadRunsTheScriptThroughCmdThenStartsExplorerAndLeavesNoScript()
        Dim folder = NewCurrentFolder("icons 100%")
        Dim log = Path.Combine(folder, "stubs.log")
        Environment.SetEnvironmentVariable("STUB_LOG", log)
        Dim form As New ric_1._1.Form1
        ' Once the form is visible, reflection calls the protected OnClick on PictureBox1 to
        ' simulate a click; Application.Run returns when the form closes.
        AddHandler form.Shown, Sub() GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.Controls("PictureBox1"), {EventArgs.Empty})
        Application.Run(form)
        ' The program starts Explorer and exits without waiting for it.
        Threading.SpinWait.SpinUntil(Function() File.ReadAllText(log).Contains("explorer.exe:"), 5000)

        Dim lines = File.ReadAllLines(log)
        ' A folder named "icons 100%" must appear as "icons 100%%" in the first command, because a
        ' lone % in a batch script starts a variable reference.
        Assert.Equal("cmd: cd """ & folder.Replace("%", "%%") & """", lines(0))
        Assert.Contains("cmd: ie4uinit.exe -ClearIconCache", lines)
        Assert.Contains("cmd: del ""%iconcache%"" /A", lines)
        Assert.Contains("cmd: DEL /F /S /Q /A %LocalAppData%\Microsoft\Windows\Explorer\iconcache_*.db", lines)
        Assert.Equal("explorer.exe: started", lines.Last())
        Assert.Empty(Directory.GetFiles(folder, "*.bat"))
    End Sub

    <Fact>
    Public Sub LoadAndCloseRemoveLeftoverScriptsAndKeepTheUsersFiles()
        Dim folder = NewCurrentFolder("scripts")
        Dim form As New ric_1._1.Form1
        ' A leftover script is named like rand() output plus ".bat"; build.bat does not fit that
        ' pattern and must survive.
        Dim old = form.rand() & ".bat"
        File.WriteAllText(old, "")
        File.WriteAllText("build.bat", "")
        form.Show()
        Assert.False(File.Exists(old))
        ' A script written after loading must be gone after Close, leaving build.bat alone.
        File.WriteAllText(form.rand() & ".bat", "")
        form.Close()
        Assert.Equal({Path.Combine(folder, "build.bat")}, Directory.GetFiles(folder))
    End Sub

    <Fact>
    Public Sub RandGivesEightDigitsOrEightLettersFromAToP()
        Using form As New ric_1._1.Form1
            ' The output is random, so 200 draws are checked, and each must be all digits or all
            ' letters A–P.
            For n = 1 To 200
                Assert.Matches("^([0-9]{8}|[A-P]{8})$", form.rand())
            Next
        End Using
    End Sub
End Class
