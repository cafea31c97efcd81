' Runs the update setup, and on any exception shows its message in a dialog and writes the full
' exception to the install log.
Option Explicit On

Public Class Main
    <STAThread()>
    Public Shared Sub Main()
        Try
            Dim mainStart As New ePAPUpdateSetup
            mainStart.UpdateSetup()
        Catch ex As Exception
            UpdateUtil.ShowMessage(ex.Message, title:="住民税取込用データ作成ツールセットアップ")
            UpdateUtil.LogOut("エラーが発生しました。" & vbNewLine & ex.ToString)
        End Try
    End Sub
End Class
