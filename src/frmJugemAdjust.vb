''' <summary>
''' JUGEMへの投稿時間の補正 (時間単位) をiniファイルに設定する
''' </summary>
Public Class frmJugemAdjust

    Private Sub frmJugemAdjust_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reads DirName's MACHINE-USERsns.ini, so each PC and user keeps its own offset; a missing
        ' key gives "0".
        numAdjust.Value = CInt(frmBlogMain.GetIni("blog", "JugemAdjust", "0", frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini"))
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' CInt rounds the control's Decimal to whole hours before it is written to the same file.
        frmBlogMain.PutIni("blog", "JugemAdjust", CInt(numAdjust.Value).ToString, frmBlogMain.DirName & Environment.MachineName & "-" & Environment.UserName & "sns.ini")
        Close()
    End Sub

End Class
