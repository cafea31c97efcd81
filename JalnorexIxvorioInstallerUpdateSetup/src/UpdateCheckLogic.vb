' Brings an installed folder up to date from the "ePAP" folder beside this executable, then runs a
' SQL update batch. UpdateCheck reads the target folder from the registry into a field, walks the
' source tree with GetAllFiles, and each folder's files go to CopyFiles, which rebuilds each
' file's path under the target. A file is copied if it is missing or if the source copy is newer.
' All failures are logged and rethrown to the caller.
Option Explicit On
Imports Jalnorex.Ixvorio.Framework.Library

Public Class UpdateCheckLogic

    ''' <summary>
    ''' Target root read in UpdateCheck and used by CopyFiles, so UpdateCheck must run first.
    ''' </summary>
    Dim ePAPpath As String

    Public Sub UpdateCheck()
        ePAPpath = RegUtil.GetSettingString("ePAPFolder", "Systeminfo")
        ' Relies on BaseDirectory ending in a separator, because "ePAP" is appended without one.
        Dim updatePath As String = System.AppDomain.CurrentDomain.BaseDirectory + "ePAP"

        Try
            UpdateUtil.LogOut("タイムスタンプで比較しながらアップデート中")
            ' Files are copied before the SQL batch runs, and a copy failure stops the update
            ' before the batch starts.
            GetAllFiles(updatePath)

            ' sqlフォルダのsql更新
            Dim proc As New System.Diagnostics.Process()
            proc.StartInfo.WorkingDirectory = System.AppDomain.CurrentDomain.BaseDirectory + "SQL\"
            proc.StartInfo.FileName = System.AppDomain.CurrentDomain.BaseDirectory + "SQL\SQLUpdate.bat"
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
            ' Runs SQLUpdate.bat with SQL\ as its working directory, so paths relative to that
            ' folder resolve there.
            proc.Start()

            '開始処理が終わるまで
            Do
                ' Polls until the batch exits, with no timeout.
                If proc.HasExited Then
                    ''開始処理終了
                    Exit Do
                End If
                '起動待機
                System.Threading.Thread.Sleep(100)
            Loop
            ' A non-zero exit code means the SQL update failed.
            If proc.ExitCode <> 0 Then
                Throw New Exception("SQLの更新に失敗しました。終了コード：" & proc.ExitCode)
            End If

            UpdateUtil.LogOut("アップデートが完了しました。")
        Catch ex As Exception
            UpdateUtil.LogOut("エラー：アップデートを失敗しました。" & ex.ToString)
            ' Rethrown after logging so that ePAPUpdateSetup and Main see the failure and report
            ' it.
            Throw ex
        End Try
    End Sub


#Region " Private Methods "

    ''' <summary>
    ''' Recursive depth-first walk that copies each folder's own files before it goes into its
    ''' subfolders.
    ''' </summary>
    Private Sub GetAllFiles(ByVal folderPath As String)
        Try
            Dim files() As String = System.IO.Directory.GetFiles(folderPath)
            CopyFiles(files)

            Dim folders() As String = System.IO.Directory.GetDirectories(folderPath)

            Dim folder As String
            For Each folder In folders
                GetAllFiles(folder)
            Next
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub CopyFiles(ByVal copyFileListPath() As String)
        Dim filePath As String

        Dim basePath As String

        Try
            If copyFileListPath.Length > 0 Then
                For i As Integer = 0 To copyFileListPath.Length - 1

                    basePath = System.AppDomain.CurrentDomain.BaseDirectory

                    ' Removes the source prefix and appends the rest to ePAPpath, for example
                    ' source C:\App\ePAP\bin\a.dll gives ePAPpath + "bin\a.dll". No separator is
                    ' inserted, so ePAPpath needs a trailing backslash.
                    filePath = ePAPpath + copyFileListPath(i).Remove(0, basePath.Length + "ePAP\".Length)
                    If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(filePath)) Then

                        System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(filePath))
                    End If

                    If Not System.IO.File.Exists(filePath) Then

                        System.IO.File.Copy(copyFileListPath(i), filePath)
                    Else
                        Dim targetDate As DateTime = System.IO.File.GetLastWriteTime(filePath)
                        ' Replaces the file only when the source is strictly newer. Equal or older
                        ' timestamps leave the target as it is.
                        If 0 < DateTime.Compare(System.IO.File.GetLastWriteTime(copyFileListPath(i)), targetDate) Then

                            ' Clears read-only and other attributes so that Delete does not fail
                            ' on a protected file.
                            System.IO.File.SetAttributes(filePath, IO.FileAttributes.Normal)
                            System.IO.File.Delete(filePath)

                            System.IO.File.Copy(copyFileListPath(i), filePath)

                            ' The copy keeps the source's attributes, so they are reset to Normal
                            ' again.
                            System.IO.File.SetAttributes(filePath, IO.FileAttributes.Normal)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            UpdateUtil.LogOut("エラー：アップデートを失敗しました。" & ex.ToString)
            Throw ex
        End Try
    End Sub

#End Region

End Class
