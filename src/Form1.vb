' Clears the Windows icon and thumbnail caches from a small form. A click on PictureBox1 picks a
' random script name, the background worker writes a batch file of cache-clearing commands into
' the current directory, and on completion the form runs that file elevated and hidden, waits for
' it, restarts Explorer and exits. PictureBox2 stays visible while this runs and doubles as the
' busy flag that blocks closing. Script files named by rand() are swept from the current directory
' on load and on close, because the script deletes itself only when it runs to its end.
Imports System.IO
Imports System.Threading
Imports System.Text

Public Class Form1
    Dim major As Integer = Environment.OSVersion.Version.Major
    Dim minor As Integer = Environment.OSVersion.Version.Minor
    Dim rneed As Integer
    Dim SystemDrive As String = Environment.GetEnvironmentVariable("SystemDrive")
    Dim winDir As String = Environment.GetEnvironmentVariable("windir")
    Dim UserName As String
    Dim file As String
    Dim scriptFile As String
    Dim x As String
    ''' <summary>
    ''' One shared generator, so calls to rand() in quick succession draw from one sequence and do
    ''' not reseed.
    ''' </summary>
    Dim rng As New Random()
    ' The names that rand() gives the scripts; other .bat files in the folder are the user's.
    Dim scriptNamePattern As String = "^([0-9]{8}|[A-P]{8})\.bat$"

    ''' <summary>
    ''' Builds an 8-character name. When roll is below 7 (6 of 10 draws), characters come from a
    ''' zero-padded six-digit number; otherwise each index is drawn from 0 to 15 of the letter
    ''' string.
    ''' </summary>
    Public Function rand() As String
        Dim sb As New StringBuilder()
        Dim roll = rng.Next(1, 11)
        If roll < 7 Then
            ' Gives six digits, e.g. 42 becomes "000042". The loop below then draws eight of those
            ' six characters with replacement, so the name always matches the digit half of
            ' scriptNamePattern.
            Dim str = rng.Next(1, 1000000).ToString("000000")
            For ix = 1 To 8
                Dim pos = rng.Next(0, str.Length)
                sb.Append(str.Substring(pos, 1))
            Next
        Else
            Dim str = "ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789"
            For ix = 1 To 8
                ' Indexes 0 to 15 reach only "A" through "P", which keeps these names inside the
                ' letter half of scriptNamePattern.
                Dim pos = rng.Next(0, 16)
                sb.Append(str.Substring(pos, 1))
            Next
        End If
        Return sb.ToString()

    End Function
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' PictureBox2 is shown only between the click and the worker's completion, so its
        ' visibility marks a run in progress.
        If PictureBox2.Visible = True Then
            MessageBox.Show("Please wait untill processing finishes.", "Reload Icons", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
        End If
        Try
            Dim sFilesList() As String = Directory.GetFiles(My.Computer.FileSystem.CurrentDirectory & "\", "*.bat", System.IO.SearchOption.TopDirectoryOnly)
            For Each sFile As String In sFilesList
                ' Only files matching the generated-name pattern are deleted. Any failure, such as
                ' a locked file, silently ends the sweep.
                If System.Text.RegularExpressions.Regex.IsMatch(Path.GetFileName(sFile), scriptNamePattern) Then My.Computer.FileSystem.DeleteFile(sFile)
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.Windows.Forms.Application.ExecutablePath)
        Catch ex As Exception

        End Try
        Try
            Dim sFilesList() As String = Directory.GetFiles(My.Computer.FileSystem.CurrentDirectory & "\", "*.bat", System.IO.SearchOption.TopDirectoryOnly)
            For Each sFile As String In sFilesList
                ' Removes scripts left over from earlier runs that never reached their self-delete
                ' line, for example when elevation was declined.
                If System.Text.RegularExpressions.Regex.IsMatch(Path.GetFileName(sFile), scriptNamePattern) Then My.Computer.FileSystem.DeleteFile(sFile)
            Next
        Catch ex As Exception

        End Try
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        UserName = Environment.UserName
        rneed = 0
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        scriptFile = rand()
        x = rand()
        scriptFile = scriptFile + ".bat"
        x = x + ".bat"
        ' The script names must be set before the worker starts, because DoWork and
        ' RunWorkerCompleted both read scriptFile.
        BackgroundWorker1.RunWorkerAsync()
        PictureBox1.Visible = False
        PictureBox2.Visible = True
    End Sub

    Private Sub PictureBox1_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox1.MouseEnter
        PictureBox1.Image = My.Resources.r2
    End Sub

    Private Sub PictureBox1_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox1.MouseLeave
        PictureBox1.Image = My.Resources.r1
    End Sub

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try
            Dim d As New IO.StreamWriter(My.Computer.FileSystem.CurrentDirectory & "\" & scriptFile)
            ' In a batch file a single % starts a variable, so doubling each one keeps a literal %
            ' in the folder path.
            d.Write("cd """ & My.Computer.FileSystem.CurrentDirectory.Replace("%", "%%") & """")
            d.Write(vbNewLine)
            d.Write("ie4uinit.exe -ClearIconCache")
            d.Write(vbNewLine)
            ' Explorer holds the cache databases open; killing it first lets the deletes below
            ' succeed.
            d.Write("taskkill /f /im explorer.exe")
            d.Write(vbNewLine)
            d.Write("set iconcache=%localappdata%\IconCache.db")
            d.Write(vbNewLine)
            ' Taking ownership and granting full control to the user and administrators lets the
            ' next deletes remove a file that is otherwise protected.
            d.Write("TAKEOWN /f ""%iconcache%"" && ICACLS ""%iconcache%"" /grant:r ""%username%"":F /T && ICACLS ""%iconcache%"" /grant:r ""administrators"":F /t")
            d.Write(vbNewLine)
            d.Write("del /F /Q ""%iconcache%""")
            d.Write(vbNewLine)
            d.Write("del ""%iconcache%"" /A")
            d.Write(vbNewLine)
            ' The /d switch changes drive as well as folder, needed when the program runs from a
            ' drive other than the system drive.
            d.Write("cd /d ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer""")
            d.Write(vbNewLine)
            d.Write("takeown /f *.db && icacls *.db /grant:r ""%username%"":F /T  && icacls *.db /grant:r ""administrators"":F /T")
            d.Write(vbNewLine)
            d.Write("del /F /Q ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
            d.Write(vbNewLine)
            ' Hidden and read-only files are skipped by a plain del, so these passes select each
            ' attribute explicitly.
            d.Write("del /F /Q /A:H ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
            d.Write(vbNewLine)
            d.Write("del /F /Q /A:R ""%SystemDrive%\Users\%username%\AppData\Local\Microsoft\Windows\Explorer\*.db""")
            d.Write(vbNewLine)
            d.Write("del /F /S /Q /A ""%LocalAppData%\Microsoft\Windows\Explorer\*.db""")
            d.Write(vbNewLine)
            d.Write("DEL /F /S /Q /A %LocalAppData%\Microsoft\Windows\Explorer\thumbcache_*.db")
            d.Write(vbNewLine)
            d.Write("DEL /F /S /Q /A %LocalAppData%\Microsoft\Windows\Explorer\iconcache_*.db")
            d.Write(vbNewLine)
            d.Write("timeout 2")
            d.Write(vbNewLine)
            d.Write(vbNewLine)
            ' %~f0 expands to the script's own full path, so the batch file deletes itself after
            ' the two-second pause.
            d.Write("DEL ""%~f0""")
            d.Close()
        Catch ex As Exception
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the UI thread after DoWork, so the blocking WaitForExit below freezes the form until
    ''' the script ends.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Dim startinfo As ProcessStartInfo = New ProcessStartInfo
        startinfo.WorkingDirectory = My.Computer.FileSystem.CurrentDirectory
        ' The runas verb requests elevated rights; declining the prompt makes Start throw, which
        ' the catch reports as denied privilege.
        startinfo.Verb = "runas"
        startinfo.FileName = scriptFile
        startinfo.WindowStyle = ProcessWindowStyle.Hidden
        Dim proc As New Process
        proc.StartInfo = startinfo
        Try
            ' Rethrowing the worker's error routes a failed script write into the same catch,
            ' where its own message is shown instead of the privilege text.
            If e.Error IsNot Nothing Then Throw e.Error
            proc.Start()
            proc.WaitForExit()
            ' Restarts the Explorer instance the script killed.
            System.Diagnostics.Process.Start(winDir & "\explorer.exe")
            Me.PictureBox2.Visible = False
            Me.PictureBox1.Visible = True
        Catch ex As Exception
            MessageBox.Show(If(e.Error Is Nothing, "Administrator privilege denied.", e.Error.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.PictureBox2.Visible = False
            Me.PictureBox1.Visible = True
        End Try
        ' Reached on both success and failure, so the application closes after each attempt.
        Application.Exit()
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        MessageBox.Show("Reload Icons © Northwind Studio, 2015", "Reload Icons", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    Private Sub PictureBox3_MouseHover(sender As Object, e As EventArgs) Handles PictureBox3.MouseHover
        PictureBox3.Image = My.Resources.i2
    End Sub

    Private Sub PictureBox3_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox3.MouseLeave
        PictureBox3.Image = My.Resources.i1
    End Sub
End Class
