Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports Jalnorex.Ixvorio.Installer.UpdateSetup
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Each test starts on a fresh layout, named as the program composes it from its base folder:
''' base + "ePAP", base + "SQL\SQLUpdate.bat", and an empty target set as Systeminfo/ePAPFolder.
''' </summary>
Public Class UpdateSetupTests
    Implements IDisposable

    Private ReadOnly Base As String = AppDomain.CurrentDomain.BaseDirectory
    ''' <summary>
    ''' The trailing "/" is needed because UpdateCheckLogic appends each relative path to this
    ''' registry value with no separator.
    ''' </summary>
    Private ReadOnly Target As String = Path.Combine(Path.GetTempPath(), "ePAPTarget") & "/"
    Private ReadOnly Answers As New Queue(Of DialogResult)
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>
    ''' The answering thread starts at the end of the constructor, and Dispose ends it by setting
    ''' finished and joining it.
    ''' </summary>
    Private ReadOnly Answering As New Thread(AddressOf AnswerDialogs)
    Private finished As Boolean

    Public Sub New()
        ' Each folder is deleted and recreated, so files left by an earlier test cannot affect
        ' this one.
        For Each folder In {Base & "ePAP", Base & "SQL", Target}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        ' The batch notes what it sees of the target into its working directory, then ends late.
        File.WriteAllText(Base & "SQL/SQLUpdate.bat", "#!/bin/sh" & vbLf & "ls " & Target & " >> ran.txt" & vbLf & "sleep 1" & vbLf & "echo done >> ran.txt" & vbLf)
        Process.Start("/bin/chmod", "+x " & Base & "SQL/SQLUpdate.bat").WaitForExit()
        ' Under Mono the working directory "SQL\" must exist under that literal name.
        Process.Start("/bin/ln", "-sfn " & Path.GetFileName(Base & "SQL") & " '" & Base & "SQL\'").WaitForExit()
        ' The copies land in Target because UpdateCheckLogic reads this value as its destination.
        Registry.CurrentUser.CreateSubKey("Software\JalnorexSoftware\ePAP\Systeminfo").SetValue("ePAPFolder", Target)
        Answering.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        finished = True
        Answering.Join()
    End Sub

    ''' <summary>
    ''' Answers each dialog from another thread with the next of Answers, or OK once they run out,
    ''' and keeps its message.
    ''' </summary>
    Private Sub AnswerDialogs()
        Do Until finished
            Thread.Sleep(50)
            ' Invoke needs a created handle to marshal onto the form's thread, so forms without
            ' one are skipped until the next poll.
            If Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0).IsHandleCreated Then
                Dim box As Form = Application.OpenForms(0)
                box.Invoke(Sub()
                               ' GetField returns Nothing if the form type has no non-public
                               ' instance field by this name, and GetValue then throws inside
                               ' Invoke.
                               Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                               ' Setting DialogResult on the modal form closes it, and that value
                               ' becomes what the dialog returns.
                               box.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                           End Sub)
                ' The loop waits until this same box has closed, so one dialog is never answered
                ' twice.
                Do While Application.OpenForms.Count > 0 AndAlso Application.OpenForms(0) Is box
                    Thread.Sleep(50)
                Loop
            End If
        Loop
    End Sub

    Private Function LogText() As String
        ' The log is named by the current day and shared by every test run that day. Callers
        ' therefore compare only the text added after their own snapshot.
        Dim logFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "JalnorexSoftware/ePAP/Temp", Format(Now, "yyyyMMdd") & "Install.Log")
        ' An empty string when no log exists yet keeps Substring(before.Length) valid.
        Return If(File.Exists(logFile), File.ReadAllText(logFile, Encoding.GetEncoding("Shift_JIS")), "")
    End Function

    Private Sub Put(ByVal fileName As String, ByVal text As String, ByVal written As DateTime)
        ' The write time is set after the write, because writing the file updates it.
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        File.WriteAllText(fileName, text)
        File.SetLastWriteTime(fileName, written)
    End Sub

    <Fact>
    Public Sub CancelChangesNothingAndOkUpdates()
        File.WriteAllText(Base & "ePAP/a.txt", "new")
        Answers.Enqueue(DialogResult.Cancel)
        Call New ePAPUpdateSetup().UpdateSetup()
        ' Only the start prompt was shown. The cancel path copies nothing and shows no completion
        ' dialog.
        Assert.Single(Messages)
        Assert.Empty(Directory.GetFileSystemEntries(Target))
        Assert.EndsWith(" キャンセルしました。" & vbNewLine, LogText())

        Call New ePAPUpdateSetup().UpdateSetup()
        Assert.Equal("new", File.ReadAllText(Target & "a.txt"))
        ' The second run gets the default OK answer and adds a start prompt and a completion
        ' message, so 1 + 2 = 3.
        Assert.Equal(3, Messages.Count)
    End Sub

    <Fact>
    Public Sub CopiesWhereTheSourceIsStrictlyNewer()
        Dim older As New DateTime(2020, 1, 1), newer As New DateTime(2021, 1, 1)
        Put(Base & "ePAP/sub/new.txt", "source", newer)
        Put(Base & "ePAP/replaced.txt", "source", newer)
        Put(Target & "replaced.txt", "target", older)
        File.SetAttributes(Base & "ePAP/replaced.txt", FileAttributes.ReadOnly)
        File.SetAttributes(Target & "replaced.txt", FileAttributes.ReadOnly)
        Put(Base & "ePAP/equal.txt", "source", newer)
        Put(Target & "equal.txt", "target", newer)
        Put(Base & "ePAP/older.txt", "source", older)
        Put(Target & "older.txt", "target", newer)

        Call New UpdateCheckLogic().UpdateCheck()

        Assert.Equal("source", File.ReadAllText(Target & "sub/new.txt"))
        Assert.Equal("source", File.ReadAllText(Target & "replaced.txt"))
        Assert.Equal(FileAttributes.Normal, File.GetAttributes(Target & "replaced.txt"))
        Assert.Equal("target", File.ReadAllText(Target & "equal.txt"))
        Assert.Equal("target", File.ReadAllText(Target & "older.txt"))
    End Sub

    <Fact>
    Public Sub SqlBatchRunsOnceAfterTheCopiesInTheSqlFolder()
        File.WriteAllText(Base & "ePAP/a.txt", "source")
        Call New UpdateCheckLogic().UpdateCheck()
        ' The listing already contains a.txt, which shows the copies finished before the batch
        ' started.
        Assert.Equal({"a.txt", "done"}, File.ReadAllLines(Base & "SQL/ran.txt"))

        ' A batch that ends with a non-zero exit code fails the update.
        File.AppendAllText(Base & "SQL/SQLUpdate.bat", "exit 3" & vbLf)
        ' Taking a snapshot first limits the check to lines this failing run adds.
        Dim before As String = LogText()
        Assert.Equal("SQLの更新に失敗しました。終了コード：3", Assert.Throws(Of Exception)(Sub() Call New UpdateCheckLogic().UpdateCheck()).Message)
        Assert.DoesNotContain("アップデートが完了しました。", LogText().Substring(before.Length))
    End Sub

    <Fact>
    Public Sub StepsAreAppendedToTheDaysShiftJisLog()
        Dim before As String = LogText()
        Call New UpdateCheckLogic().UpdateCheck()
        ' Each run adds exactly two CRLF-terminated lines. Each starts with two space-separated
        ' tokens that begin with a digit, then the message.
        Assert.Matches("^\d\S* \d\S* タイムスタンプで比較しながらアップデート中\r\n\d\S* \d\S* アップデートが完了しました。\r\n$", LogText().Substring(before.Length))
    End Sub

    <Fact>
    Public Sub MainReportsAnErrorAndStops()
        ' Without the ePAP folder, Directory.GetFiles throws DirectoryNotFoundException on the
        ' first call.
        Directory.Delete(Base & "ePAP")
        Main.Main()
        ' The two messages are the start prompt and the error dialog. The log must hold the
        ' exception type followed by that dialog's text.
        Assert.Equal(2, Messages.Count)
        Assert.Contains("エラーが発生しました。" & vbNewLine & "System.IO.DirectoryNotFoundException: " & Messages(1), LogText())
        ' The failure happens before the batch runs and before any file is copied.
        Assert.False(File.Exists(Base & "SQL/ran.txt"))
        Assert.Empty(Directory.GetFileSystemEntries(Target))
    End Sub
End Class
