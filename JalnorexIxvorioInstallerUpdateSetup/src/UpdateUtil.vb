' Shared helpers for the setup. LogOut appends time-stamped lines to one log file per day, and
' ShowMessage shows a message box with the setup's title by default.
Option Explicit On
Imports System.IO
Imports System.Text
Imports Jalnorex.Ixvorio.Framework.Library

Public Class UpdateUtil
    Public Shared Sub LogOut(ByVal Message As String)
        ' The date in the file name starts a new log each day, for example 20240105Install.Log
        ' under the user's application data folder.
        Dim logFile As String = Environment.GetFolderPath _
                              (Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\Temp\" + Format$(Now, "yyyyMMdd") + "Install.Log"

        Dim w As StreamWriter = Nothing
        Dim oFile As FileInfo = New FileInfo(logFile)

        If Not Directory.Exists(oFile.DirectoryName()) Then
            Directory.CreateDirectory(oFile.DirectoryName())
        End If

        Try
            ' Opened in append mode with Shift_JIS so that the Japanese messages are written in
            ' that encoding.
            w = New StreamWriter(logFile, True, Encoding.GetEncoding("Shift_JIS"))
            w.Write(Now & " " & Message & vbNewLine)
        Catch ex As Exception
            Throw
        Finally
            ' The file is closed in Finally, so it is released even when the write fails.
            If w IsNot Nothing Then
                w.Close()
            End If
        End Try
    End Sub

    Public Shared Function ShowMessage(ByVal msg As String, ByVal Optional msgboxStyle As MsgBoxStyle = MsgBoxStyle.OkOnly, ByVal Optional title As String = "住民税取込用データ作成ツールセットアップ") As MsgBoxResult
        Return MsgBox(msg, msgboxStyle, title)
    End Function

End Class
