Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

    Private Sub btnSourceRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSourceRef.Click
        Dim dlg As New OpenFileDialog

        ' フィルタを設定する
        dlg.Filter = "datファイル(*.dat)|*.dat"
        ' ダイアログを表示する
        dlg.ShowDialog()

        ' 開くファイルが選択されたとき
        If dlg.FileName <> "" Then
            txtSourcePath.Text = dlg.FileName

            Dim str1 As String, str2() As String, str3() As String, x As Integer, Path2 As String, filename As String, file1 As Integer

            Path2 = GetFilePath(txtSourcePath.Text) & "folder.idx"
            filename = GetFileName(txtSourcePath.Text)

            file1 = FreeFile()
            FileOpen(file1, Path2, OpenMode.Binary)
            str1 = InputString(file1, LOF(file1))
            str2 = Split(str1, vbNewLine)

            For x = 1 To str2.Length - 1
                str3 = Split(str2(x), Chr(&H1))
                If str3.Length > 2 AndAlso str3(1) = filename Then
                    lblStatus.Text = "スレッド タイトル: " & str3(2)
                    Exit For
                End If
            Next

            FileClose(file1)
        End If
    End Sub

    Private Sub btnToRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnToRef.Click
        Dim dlg As New SaveFileDialog
        ' フィルタを設定する
        dlg.Filter = "HTMLドキュメント(*.htm;*.html)|*.htm;*.html"
        ' ダイアログを表示する
        dlg.ShowDialog()

        ' 保存するファイルが選択されたとき
        If dlg.FileName <> "" Then
            txtToPath.Text = dlg.FileName
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        If txtSourcePath.Text = "" Then
            MsgBox("ソース ファイルが指定されていません。", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Datファイルコンバーター")
            Exit Sub

        ElseIf txtToPath.Text = "" Then
            MsgBox("保存先が指定されていません。", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Datファイルコンバーター")
            Exit Sub

        ElseIf Dir(txtSourcePath.Text) = "" Then
            MsgBox("ソース ファイル " & txtSourcePath.Text & " が見つかりません。", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, "Datファイルコンバーター")
            Exit Sub

        ElseIf Dir(txtToPath.Text) <> "" Then
            Select Case MsgBox("保存先ファイル " & txtToPath.Text & " はすでに存在します。上書きしてもよろしいですか？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Datファイルコンバーター")
                Case MsgBoxResult.No
                    Exit Sub
            End Select
        End If

        ConvertShell()
    End Sub

    Private Sub ConvertShell()
        ' ***********************************************************************************
        ' *                                                                                 *
        ' *  Name: ConvertShell                                                             *
        ' *  Process: dat ファイルを HTML ファイルに変換                                    *
        ' *  Parm: なし                                                                     *
        ' *  Return: なし                                                                   *
        ' *  Note: なし                                                                     *
        ' *  History:                                                                       *
        ' *    Date        Update                                                           *
        ' *    2003/02/07  作成                                                             *
        ' *                                                                                 *
        ' ***********************************************************************************

        Dim NameAndE_mail() As String, Path2 As String, filename As String, x As Integer, file2 As Integer, str1 As String, str2() As String, str3() As String, file3 As Integer, Title As String
        Dim SourcePath As String = txtSourcePath.Text
        Dim ToPath As String = txtToPath.Text

        Path2 = GetFilePath(SourcePath) & "folder.idx"
        filename = GetFileName(SourcePath)

        file2 = FreeFile()
        FileOpen(file2, Path2, OpenMode.Binary)
        str1 = InputString(file2, LOF(file2))
        str2 = Split(str1, vbNewLine)

        For x = 1 To str2.Length - 1
            str3 = Split(str2(x), Chr(&H1))
            If str3.Length > 2 AndAlso str3(1) = filename Then
                Title = str3(2)
                Exit For
            End If
        Next

        FileClose(file2)

        ' ------------------------------------------
        FileOpen(file2, SourcePath, OpenMode.Binary)

        ' ------------------------------------------

        file3 = FreeFile()

        Try
            FileOpen(file3, ToPath, OpenMode.Output)

            lblStatus.Text = "Head 領域を書き込み中..."
            Application.DoEvents()

            ' ------------------------------------------
            ' [1.HEADERの作成]
            Dim preStr As String

            preStr = "<html lang=""ja""><head>" & vbNewLine & _
                      "<meta http-equiv=""Content-type"" content=""text/html; charset=Shift_JIS"">" & vbNewLine & _
                      "<title>" & Title & "</title></head>" & vbNewLine

            Print(file3, preStr)
            lblStatus.Text = "Body 領域を書き込み中..."
            Application.DoEvents()
            preStr = "<body TEXT=""#000000"" BGCOLOR=""#EFEFEF"" link=""#0000FF"" alink=""#FF0000"" vlink=""#660099"">" & vbNewLine & _
                      "<a name=""top""></a>" & vbNewLine & _
                      "<font size=+1 color=""#FF0000"">"
            Print(file3, preStr)
            preStr = Title & "</font>" & vbNewLine & _
                      "<dl>" & vbNewLine & _
                      "</dl>" & vbNewLine & _
                      "<a name=" & Chr(&H22) & "new" & Chr(&H22) & "></a>" & vbNewLine & vbNewLine & _
            "<dl>" & vbNewLine

            Print(file3, preStr)

            '  ------------------------------------------

            '  本文の読み込み
            lblStatus.Text = "本文を読み込み中..."
            Application.DoEvents()
            str1 = InputString(file2, LOF(file2))
            str2 = Split(str1, vbNewLine)
            lblStatus.Text = "本文を書き込み中..."
            Application.DoEvents()

            '  ------------------------------------------

            For x = 1 To str2.Length - 1
                NameAndE_mail = Split(str2(x - 1), "<>")
                If NameAndE_mail(1) = "" Then
                    preStr = "<dt>" & x & " 名前：<font color=""forestgreen""><b> " & NameAndE_mail(0) & " </b></font>"
                    Print(file3, preStr)

                    preStr = " 投稿日： " & NameAndE_mail(2) & "<br><dd>" & NameAndE_mail(3) & "<br><br><br>" & vbNewLine
                    Print(file3, preStr)
                Else
                    preStr = "<dt>" & x & " 名前：<a href=""mailto:" & NameAndE_mail(1) & """><b> " & NameAndE_mail(0) & " </b></a>"
                    Print(file3, preStr)

                    preStr = " 投稿日： " & NameAndE_mail(2) & "<br><dd>" & NameAndE_mail(3) & "<br><br><br>" & vbNewLine
                    Print(file3, preStr)
                End If

                ProgressBar1.Value = x / (str2.Length - 1) * 100
            Next
        Finally
            FileClose(file2)
            FileClose(file3)
        End Try

        lblStatus.Text = "完了"
    End Sub

    Private Function GetFileName(ByRef SourcePath As String) As String

        ' ***********************************************************************************
        ' *                                                                                 *
        ' *  Name: GetFileName (Function)                                                   *
        ' *  Process: ファイル名への変換                                                    *
        ' *  Parm: SourcePath (ByRef String)                                                *
        ' *  Return: (String)ファイル名                                                     *
        ' *  Note: なし                                                                     *
        ' *  History:                                                                       *
        ' *    Date        Update                                                           *
        ' *    2003/02/07  作成                                                             *
        ' *                                                                                 *
        ' ***********************************************************************************

        GetFileName = Mid(SourcePath, InStrRev(SourcePath, IO.Path.DirectorySeparatorChar) + 1, Len(SourcePath) - InStrRev(SourcePath, IO.Path.DirectorySeparatorChar))

    End Function

    Private Function GetFilePath(ByRef SourcePath As String) As String

        ' ***********************************************************************************
        ' *                                                                                 *
        ' *  Name: GetFilePath (Function)                                                   *
        ' *  Process: ファイル パスへの変換                                                 *
        ' *  Parm: SourcePath (ByRef String)                                                *
        ' *  Return: (String)ファイル パス                                                  *
        ' *  Note: なし                                                                     *
        ' *  History:                                                                       *
        ' *    Date        Update                                                           *
        ' *    2003/02/07  作成                                                             *
        ' *                                                                                 *
        ' ***********************************************************************************

        GetFilePath = Mid(SourcePath, 1, InStrRev(SourcePath, IO.Path.DirectorySeparatorChar))
    End Function

End Class
