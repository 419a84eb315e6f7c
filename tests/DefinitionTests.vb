''' <summary>
''' The archive definitions: choosing one, 追加 and 削除, and the edits of a file list.
''' </summary>
Public Class DefinitionTests
    Inherits FormTest

    ''' <summary>
    ''' The placeholder entry that heads the combo box list; the tests expect it first in Names
    ''' ahead of every saved definition.
    ''' </summary>
    Private Const NEW_NAME As String = "<新しい圧縮ファイルを入力して下さい>"

    ''' <summary>
    ''' BETA is never added, so after switching away and back its files, type and folder option can
    ''' only survive if choosing another name saves the definition shown first; ALPHA likewise must
    ''' come back with all three settings.
    ''' </summary>
    <Fact>
    Public Sub ChoosingAnotherArchiveSavesTheOneShownAndLoadsTheChosenOne()
        Dim strA = MakeFile("a.txt"), strB = MakeFile("b.txt")
        Ctl(Of ComboBox)("CmbLhaFile").Text = "ALPHA"
        Ctl(Of RadioButton)("rdoLha").Checked = True
        Ctl(Of CheckBox)("chkFolderOK").Checked = True
        Drop(strA)
        Click("CmdAddnew")
        Ctl(Of ComboBox)("CmbLhaFile").Text = "BETA"
        Ctl(Of RadioButton)("rdoZip").Checked = True
        Ctl(Of CheckBox)("chkFolderOK").Checked = False
        Drop(strB)

        Choose("ALPHA")
        Assert.Equal({strA}, Files)
        Assert.True(Ctl(Of RadioButton)("rdoLha").Checked)
        Assert.True(Ctl(Of CheckBox)("chkFolderOK").Checked)

        Choose("BETA")
        Assert.Equal({strB}, Files)
        Assert.True(Ctl(Of RadioButton)("rdoZip").Checked)
        Assert.False(Ctl(Of CheckBox)("chkFolderOK").Checked)
        ' Neither switch may raise a dialog.
        Assert.Empty(Dialogs.Texts)
    End Sub

    ''' <summary>
    ''' Covers persistence across reopening the form, a No answer that keeps the definition, a Yes
    ''' that removes it, and the message for deleting with no name.
    ''' </summary>
    <Fact>
    Public Sub AddKeepsADefinitionAndDeleteRemovesIt()
        Dim strA = MakeFile("a.txt")
        Ctl(Of ComboBox)("CmbLhaFile").Text = "ALPHA"
        Drop(strA)
        Click("CmdAddnew")
        ' Adding clears the name box and the file list, ready for the next definition.
        Assert.Equal("", Ctl(Of ComboBox)("CmbLhaFile").Text)
        Assert.Empty(Files)
        CloseForm()

        OpenForm()
        Assert.Equal({NEW_NAME, "ALPHA"}, Names)
        Choose("ALPHA")
        Assert.Equal({strA}, Files)

        Dialogs.Answer = DialogResult.No
        Click("CmdDelList")
        Assert.Equal({NEW_NAME, "ALPHA"}, Names)
        Dialogs.Answer = DialogResult.Yes
        Click("CmdDelList")
        Assert.Equal({NEW_NAME}, Names)
        ' Deletion is checked on disk too: the definition's list file under Route\Setting must be
        ' gone.
        Assert.False(File.Exists(Path.Combine(Route, "Setting", "ALPHA_lha.lst")))
        Assert.StartsWith("ALPHAを圧縮リストから削除します.", Dialogs.Texts.Last())

        ' An empty name must give its own message instead of the delete prompt.
        Ctl(Of ComboBox)("CmbLhaFile").Text = ""
        Click("CmdDelList")
        Assert.Equal("削除する圧縮ファイル名が未選択です.", Dialogs.Texts.Last())
        CloseForm()

        ' Reopening shows the delete was stored, not only taken out of the combo box.
        OpenForm()
        Assert.Equal({NEW_NAME}, Names)
    End Sub

    ''' <summary>
    ''' The list box's context menu: objMenuDel removes only the selected file without asking, and
    ''' objMenuDelAll asks first, keeping the list on No and emptying it on Yes.
    ''' </summary>
    <Fact>
    Public Sub DeleteSelectedAndDeleteAllEditTheList()
        Dim strA = MakeFile("a.txt"), strB = MakeFile("b.txt"), strC = MakeFile("c.txt")
        Ctl(Of ComboBox)("CmbLhaFile").Text = "ALPHA"
        Drop(strA, strB, strC)
        Dim objMenu = Ctl(Of ListBox)("LstFile").ContextMenuStrip.Items

        Ctl(Of ListBox)("LstFile").SelectedItem = strB
        objMenu("objMenuDel").PerformClick()
        Assert.Equal({strA, strC}, Files)

        Dialogs.Answer = DialogResult.No
        objMenu("objMenuDelAll").PerformClick()
        Assert.Equal({strA, strC}, Files)
        Dialogs.Answer = DialogResult.Yes
        objMenu("objMenuDelAll").PerformClick()
        Assert.Empty(Files)
        ' Both delete-all clicks show the same prompt, and deleting one item shows none.
        Assert.Equal({"ファイルリストをクリアします.", "ファイルリストをクリアします."}, Dialogs.Texts)
    End Sub

    ''' <summary>
    ''' Ctrl+V reaching the form while the name box is active passes through when the box is empty,
    ''' but is swallowed with a message once it holds a name, leaving the text unchanged.
    ''' </summary>
    <Fact>
    Public Sub PastingIsRefusedOverAnExistingName()
        Dim objCombo = Ctl(Of ComboBox)("CmbLhaFile")
        Dim objPaste As New KeyEventArgs(Keys.Control Or Keys.V)
        Form.ActiveControl = objCombo
        objCombo.Text = ""
        Raise(Form, "OnKeyDown", objPaste)
        Assert.False(objPaste.Handled)
        Assert.Empty(Dialogs.Texts)

        objPaste = New KeyEventArgs(Keys.Control Or Keys.V)
        objCombo.Text = "ALPHA"
        Raise(Form, "OnKeyDown", objPaste)
        Assert.True(objPaste.Handled)
        ' SuppressKeyPress as well as Handled, so no KeyPress for the V reaches the box either.
        Assert.True(objPaste.SuppressKeyPress)
        Assert.Equal("ALPHA", objCombo.Text)
        Assert.Equal({"新規以外は、複写できません."}, Dialogs.Texts)
    End Sub

    ''' <summary>
    ''' The status bar names the selected file, the log and its close button appear after CmdStart,
    ''' selecting a log line shows that line, and closing hides both.
    ''' </summary>
    <Fact>
    Public Sub LogButtonAndStatusBarFollowTheRunAndTheSelection()
        Dim strA = MakeFile("a.txt")
        Dim objStatus = DirectCast(Ctl(Of StatusStrip)("objStatus").Items("lblMessageStatus"), ToolStripStatusLabel)
        Prepare("ALPHA", "", strA, MakeFile("gone.txt"))
        ' gone.txt is listed but deleted before the run, so the run meets a missing file.
        File.Delete(Path.Combine(Work, "gone.txt"))
        Assert.False(Ctl(Of Button)("CmdCloseLog").Visible)

        Ctl(Of ListBox)("LstFile").SelectedItem = strA
        ' Only the file name part of the selected path is shown.
        Assert.Equal("a.txt", objStatus.Text)

        Click("CmdStart")
        Assert.True(Ctl(Of ListBox)("LstLog").Visible)
        Assert.Equal("ログを閉じる", Ctl(Of Button)("CmdCloseLog").Text)
        Assert.True(Ctl(Of Button)("CmdCloseLog").Visible)
        Ctl(Of ListBox)("LstLog").SelectedIndex = 1
        Assert.Equal("圧縮ファイル名:ALPHA", objStatus.Text)

        Click("CmdCloseLog")
        Assert.False(Ctl(Of ListBox)("LstLog").Visible)
        Assert.False(Ctl(Of Button)("CmdCloseLog").Visible)
    End Sub
End Class
