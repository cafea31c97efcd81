' Asks the user to confirm, then runs UpdateCheckLogic and logs the start and the finish. If the
' user cancels, only the cancellation is logged.
Option Explicit On
Imports Jalnorex.Ixvorio.Framework.Library

Public Class ePAPUpdateSetup

    Public Function UpdateSetup() As Integer
        Try
            ' Any result other than OK, including closing the dialog, counts as cancel.
            If UpdateUtil.ShowMessage("住民税取込用データ作成ツールセットアップの処理を開始します。", MsgBoxStyle.OkCancel, "住民税取込用データ作成ツールセットアップ") = MsgBoxResult.Ok Then
                UpdateUtil.LogOut("セットアップを開始しました。")

                Dim logic As New UpdateCheckLogic
                logic.UpdateCheck()
                UpdateUtil.ShowMessage("住民税取込用データ作成ツールセットアップが完了しました。", title:="住民税取込用データ作成ツールセットアップ")

                UpdateUtil.LogOut("セットアップが完了しました。")
            Else
                UpdateUtil.LogOut("キャンセルしました。")
            End If
        Catch ex As Exception
            ' Passed up to Main, which shows the message and logs the error.
            Throw ex
        End Try
    End Function
End Class
