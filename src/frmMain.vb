''' <summary>
''' Converts a message log file with the .dat extension into one HTML page, taking the page title
''' from a folder.idx file in the same folder. Two button handlers collect the source and
''' destination paths through file dialogs, and the source picker also shows the looked-up title in
''' the status label. The start button checks both paths, asks before overwriting, then calls
''' ConvertShell. ConvertShell reads the index and the source whole into memory and writes the page
''' through VB file numbers. GetFilePath and GetFileName split a path at its last directory
''' separator for both title lookups.
''' </summary>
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

    ''' <summary>
    ''' The single-threaded apartment is required for the Windows Forms message loop and the common
    ''' file dialogs; the application lives as long as this form.
    ''' </summary>
    <System.STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

    Private Sub btnSourceRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSourceRef.Click
        ' The ShowDialog result is ignored; a cancel is detected only by FileName still being
        ' empty.
        Dim dlg As New OpenFileDialog

        ' フィルタを設定する
        dlg.Filter = "datファイル(*.dat)|*.dat"
        ' ダイアログを表示する
        dlg.ShowDialog()

        ' 開くファイルが選択されたとき
        If dlg.FileName <> "" Then
            txtSourcePath.Text = dlg.FileName

            Dim contents As String, lines() As String, fields() As String, x As Integer, IdxPath As String, filename As String, inFile As Integer

            ' GetFilePath keeps the trailing separator, so appending works: "C:\log\123.dat" gives
            ' "C:\log\folder.idx" and the file name "123.dat".
            IdxPath = GetFilePath(txtSourcePath.Text) & "folder.idx"
            filename = GetFileName(txtSourcePath.Text)

            inFile = FreeFile()
            FileOpen(inFile, IdxPath, OpenMode.Binary)
            ' LOF gives the file length, so the whole index is read as one string before it is
            ' split into lines.
            contents = InputString(inFile, LOF(inFile))
            lines = Split(contents, vbNewLine)

            ' Starting at 1 skips the first index line; fields are separated by character code 1,
            ' field 1 is the file name and field 2 the title, and the first match wins.
            For x = 1 To lines.Length - 1
                fields = Split(lines(x), Chr(&H1))
                If fields.Length > 2 AndAlso fields(1) = filename Then
                    lblStatus.Text = "スレッド タイトル: " & fields(2)
                    Exit For
                End If
            Next

            ' If no line matches, the status label keeps its earlier text.
            FileClose(inFile)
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
        ' The checks run in this order and the first failure stops; Dir returns an empty string
        ' when no file matches the path.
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
            ' Only No cancels; Yes falls through to the conversion.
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

        Dim NameAndE_mail() As String, IdxPath As String, filename As String, x As Integer, inFile As Integer, contents As String, lines() As String, fields() As String, outFile As Integer, Title As String
        Dim SourcePath As String = txtSourcePath.Text
        Dim ToPath As String = txtToPath.Text

        ' The same title lookup as in btnSourceRef_Click; if no line matches, Title stays Nothing
        ' and is concatenated as empty text.
        IdxPath = GetFilePath(SourcePath) & "folder.idx"
        filename = GetFileName(SourcePath)

        inFile = FreeFile()
        FileOpen(inFile, IdxPath, OpenMode.Binary)
        contents = InputString(inFile, LOF(inFile))
        lines = Split(contents, vbNewLine)

        For x = 1 To lines.Length - 1
            fields = Split(lines(x), Chr(&H1))
            If fields.Length > 2 AndAlso fields(1) = filename Then
                Title = fields(2)
                Exit For
            End If
        Next

        ' The closed file number is reused to open the source; FreeFile for outFile is called only
        ' after that open, so it returns a different number.
        FileClose(inFile)

        ' ------------------------------------------
        FileOpen(inFile, SourcePath, OpenMode.Binary)

        ' ------------------------------------------

        outFile = FreeFile()

        Try
            ' Output mode creates the destination or truncates an existing one, which the
            ' overwrite prompt in btnStart_Click has already allowed.
            FileOpen(outFile, ToPath, OpenMode.Output)

            lblStatus.Text = "Head 領域を書き込み中..."
            ' DoEvents lets the label repaint, because the whole conversion runs on the UI thread.
            Application.DoEvents()

            ' ------------------------------------------
            ' [1.HEADERの作成]
            Dim preStr As String

            preStr = "<html lang=""ja""><head>" & vbNewLine & _
                      "<meta http-equiv=""Content-type"" content=""text/html; charset=Shift_JIS"">" & vbNewLine & _
                      "<title>" & Title & "</title></head>" & vbNewLine

            ' Print adds no line terminator, so line breaks come only from the vbNewLine values
            ' inside each string.
            Print(outFile, preStr)
            lblStatus.Text = "Body 領域を書き込み中..."
            Application.DoEvents()
            preStr = "<body TEXT=""#000000"" BGCOLOR=""#EFEFEF"" link=""#0000FF"" alink=""#FF0000"" vlink=""#660099"">" & vbNewLine & _
                      "<a name=""top""></a>" & vbNewLine & _
                      "<font size=+1 color=""#FF0000"">"
            Print(outFile, preStr)
            preStr = Title & "</font>" & vbNewLine & _
                      "<dl>" & vbNewLine & _
                      "</dl>" & vbNewLine & _
                      "<a name=""new""></a>" & vbNewLine & vbNewLine & _
            "<dl>" & vbNewLine

            Print(outFile, preStr)

            '  ------------------------------------------

            '  本文の読み込み
            lblStatus.Text = "本文を読み込み中..."
            Application.DoEvents()
            contents = InputString(inFile, LOF(inFile))
            lines = Split(contents, vbNewLine)
            lblStatus.Text = "本文を書き込み中..."
            Application.DoEvents()

            '  ------------------------------------------

            For x = 1 To lines.Length - 1
                ' lines(x - 1) pairs post number x with the zero-based line; the loop stops at
                ' Length - 1, so the last element, which is empty when the file ends with a
                ' newline, is skipped. Each line needs at least four "<>"-separated fields (name,
                ' mail, date, body); fewer raise an index error.
                NameAndE_mail = Split(lines(x - 1), "<>")
                ' An empty mail field shows the name in green bold; otherwise the name becomes a
                ' mailto link.
                If NameAndE_mail(1) = "" Then
                    preStr = "<dt>" & x & " 名前：<font color=""forestgreen""><b> " & NameAndE_mail(0) & " </b></font>"
                    Print(outFile, preStr)

                    preStr = " 投稿日： " & NameAndE_mail(2) & "<br><dd>" & NameAndE_mail(3) & "<br><br><br>" & vbNewLine
                    Print(outFile, preStr)
                Else
                    preStr = "<dt>" & x & " 名前：<a href=""mailto:" & NameAndE_mail(1) & """><b> " & NameAndE_mail(0) & " </b></a>"
                    Print(outFile, preStr)

                    preStr = " 投稿日： " & NameAndE_mail(2) & "<br><dd>" & NameAndE_mail(3) & "<br><br><br>" & vbNewLine
                    Print(outFile, preStr)
                End If

                ' With 101 elements there are 100 posts, so post 37 gives 37; the Double is
                ' implicitly converted to the Integer Value, and the last post reaches 100.
                ProgressBar1.Value = x / (lines.Length - 1) * 100
            Next
        Finally
            ' Both files are closed even when writing fails, but "完了" is set only when no
            ' exception escapes the Try.
            FileClose(inFile)
            FileClose(outFile)
        End Try

        lblStatus.Text = "完了"
    End Sub

    ''' <summary>
    ''' Takes everything after the last separator: for "C:\log\123.dat" the separator is at 7, so
    ''' Mid(s, 8, 14 - 7) is "123.dat". With no separator InStrRev returns 0 and the whole string
    ''' comes back.
    ''' </summary>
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

    ''' <summary>
    ''' Keeps everything up to and including the last separator, so "C:\log\123.dat" gives
    ''' "C:\log\"; with no separator the result is empty, and folder.idx is then looked up relative
    ''' to the current directory.
    ''' </summary>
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
