Imports System.Text

''' <summary>
''' Each test drives a shown frmMain through its buttons, answering any dialog it opens, and checks
''' the text boxes, the status label and the Shift_JIS files left in Folder.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    Private Shared ReadOnly Sjis As Encoding = Encoding.GetEncoding("shift_jis")
    ''' <summary>
    ''' Folder is a fresh random directory under the temp path for each instance, so files from one
    ''' test never meet another's; it is created on first use and removed in Dispose.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
    End Sub

    ' 一行ずつ CRLF で区切った Shift_JIS のファイルを作る
    Private Function WriteLines(ByVal name As String, ByVal ParamArray lines() As String) As String
        IO.Directory.CreateDirectory(Folder)
        Dim path As String = Folder & "/" & name
        ' The lines are joined with CRLF and a CRLF is added after the last, so WriteLines(name,
        ' "x") writes the Shift_JIS bytes of "x" & vbCrLf, which is what the unchanged-file checks
        ' compare against.
        IO.File.WriteAllBytes(path, Sjis.GetBytes(String.Join(vbCrLf, lines) & vbCrLf))
        Return path
    End Function

    Private Function WriteThread() As String
        ' Each folder.idx row has three Chr(1)-separated fields, the middle being the dat name and
        ' the last its title, and only the second row names the dat written next.
        WriteLines("folder.idx", "header", "0" & Chr(1) & "1000000000.dat" & Chr(1) & "別のスレ", "0" & Chr(1) & "1100000001.dat" & Chr(1) & "テスト スレッド")
        ' Each post is name<>mail<>date<>body<>, and only the first line carries the thread title
        ' after the last separator.
        Return WriteLines("1100000001.dat", "名無しさん<>sage<>2003/02/07 12:00<>本文その一<>テスト スレッド", "太郎<><>2003/02/07 12:05<>本文その二<>")
    End Function

    ' ボタンを押し、開いたダイアログ (frmMain でないフォーム) に reply で答え、その数を数える
    Private Shared Function Answer(ByVal click As Button, ByVal reply As Action(Of Form)) As Integer
        Dim count As Integer = 0
        ' PerformClick blocks while a modal dialog runs, so the dialog is answered from a Windows
        ' Forms timer, which ticks inside the dialog's own message loop.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not TypeOf f Is frmMain AndAlso f.Visible Then
                                           count += 1
                                           reply(f)
                                           ' Only one dialog is answered per tick, and count grows
                                           ' by one for each dialog answered.
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
        click.PerformClick()
        ' The timer is disposed once the click returns, so it cannot answer a dialog opened by a
        ' later call.
        timer.Dispose()
        Return count
    End Function

    Private Shared Function Answer(ByVal click As Button, ByVal result As DialogResult) As Integer
        Return Answer(click, Sub(f) f.DialogResult = result)
    End Function

    ' ファイル ダイアログにパスを打ち込んで決める
    Private Shared Function Choose(ByVal click As Button, ByVal path As String) As Integer
        Return Answer(click, Sub(f)
                                 For Each c As Control In f.Controls
                                     ' The file name is typed into the dialog's editable combo
                                     ' box, and the dialog's accept button then confirms it.
                                     If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = path
                                 Next
                                 CType(f.AcceptButton, Button).PerformClick()
                             End Sub)
    End Function

    <Fact>
    Public Sub SourceRefShowsTitleFromFolderIdx()
        Dim source As String = WriteThread()
        Using form As New frmMain
            form.Show()
            Assert.Equal(1, Choose(form.btnSourceRef, source))
            Assert.Equal(source, form.txtSourcePath.Text)
            Assert.Equal("スレッド タイトル: テスト スレッド", form.lblStatus.Text)

            ' folder.idx にない dat も選べる
            Dim other As String = WriteLines("1200000002.dat", "花子<><>2003/02/09 10:00<>本文<>")
            ' A dat missing from folder.idx is still accepted; only the path is checked here, not
            ' the status text.
            Assert.Equal(1, Choose(form.btnSourceRef, other))
            Assert.Equal(other, form.txtSourcePath.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ToRefSetsDestination()
        IO.Directory.CreateDirectory(Folder)
        Using form As New frmMain
            form.Show()
            Assert.Equal(1, Choose(form.btnToRef, Folder & "/out.html"))
            Assert.Equal(Folder & "/out.html", form.txtToPath.Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartWritesThreadAsShiftJisHtml()
        Dim source As String = WriteThread()
        Using form As New frmMain
            form.Show()
            form.txtSourcePath.Text = source
            form.txtToPath.Text = Folder & "/out.html"
            ' Zero means the write to a new file raised no dialog at all.
            Assert.Equal(0, Answer(form.btnStart, DialogResult.OK))

            Dim html As String = IO.File.ReadAllText(Folder & "/out.html", Sjis)
            Assert.Contains("<title>テスト スレッド</title>", html)
            ' A post with a mail field is written with a mailto link around the name.
            Assert.Contains("<dt>1 名前：<a href=""mailto:sage""><b> 名無しさん </b></a> 投稿日： 2003/02/07 12:00<br><dd>本文その一<br>", html)
            ' A post with an empty mail field gets the forestgreen font instead.
            Assert.Contains("<dt>2 名前：<font color=""forestgreen""><b> 太郎 </b></font> 投稿日： 2003/02/07 12:05<br><dd>本文その二<br>", html)
            ' The dat has two lines, so no third post may appear.
            Assert.DoesNotContain("<dt>3", html)
            Assert.Equal(100, form.ProgressBar1.Value)
            Assert.Equal("完了", form.lblStatus.Text)

            ' folder.idx にない dat: タイトルなしで書く
            form.txtSourcePath.Text = WriteLines("1200000002.dat", "花子<><>2003/02/09 10:00<>本文<>")
            form.txtToPath.Text = Folder & "/other.html"
            Assert.Equal(0, Answer(form.btnStart, DialogResult.OK))
            html = IO.File.ReadAllText(Folder & "/other.html", Sjis)
            ' With no folder.idx row for this dat, the title element is written empty.
            Assert.Contains("<title></title>", html)
            Assert.Contains("<dt>1 名前：<font color=""forestgreen""><b> 花子 </b></font>", html)
        End Using
    End Sub

    <Fact>
    Public Sub StartChecksPathsBeforeWriting()
        Dim source As String = WriteThread()
        Dim target As String = WriteLines("out.html", "前のページ")
        Using form As New frmMain
            form.Show()
            ' ソースも保存先もない、ソースがない: 知らせて何もしない
            For Each paths As String() In {New String() {"", target}, New String() {source, ""}, New String() {Folder & "/none.dat", target}}
                form.txtSourcePath.Text = paths(0)
                form.txtToPath.Text = paths(1)
                ' Each bad pair raises exactly one dialog and leaves the existing target
                ' unchanged.
                Assert.Equal(1, Answer(form.btnStart, DialogResult.OK))
                Assert.Equal("前のページ" & vbCrLf, IO.File.ReadAllText(target, Sjis))
            Next

            ' 保存先がある: いいえ なら残し、はい なら書き直す
            form.txtSourcePath.Text = source
            ' With both paths valid and the target present, the dialog asks whether to overwrite,
            ' and No keeps the old file.
            Assert.Equal(1, Answer(form.btnStart, DialogResult.No))
            Assert.Equal("前のページ" & vbCrLf, IO.File.ReadAllText(target, Sjis))
            ' Declining also leaves the status label empty.
            Assert.Equal("", form.lblStatus.Text)

            ' Yes overwrites the target with the generated page.
            Assert.Equal(1, Answer(form.btnStart, DialogResult.Yes))
            Assert.StartsWith("<html", IO.File.ReadAllText(target, Sjis))
            Assert.Equal("完了", form.lblStatus.Text)
        End Using
    End Sub

End Class
