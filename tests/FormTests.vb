''' <summary>
''' The jobs of frmZipPack's own screen: its saved settings, the file list and the archive
''' definitions.
''' </summary>
Public Class FormTests
    Inherits FormTest

    ''' <summary>
    ''' Closing must save folders, check boxes, definition names and window position, and reopening
    ''' must restore them; ChkHistory is expected on although this test never sets it.
    ''' </summary>
    <Fact>
    Public Sub WindowOpensWithWhatTheLastCloseSaved()
        Ctl(Of TextBox)("TxtPathTemp").Text = Path.Combine(Work, "temp")
        Ctl(Of TextBox)("TxtPathPut").Text = Path.Combine(Work, "out")
        Ctl(Of CheckBox)("ChkUpper").Checked = True
        Ctl(Of CheckBox)("ChkPPt").Checked = False
        Ctl(Of ComboBox)("CmbLhaFile").Text = "ALPHA"
        Form.Location = New Drawing.Point(123, 77)
        CloseForm()

        OpenForm()

        Assert.Equal(Path.Combine(Work, "temp"), Ctl(Of TextBox)("TxtPathTemp").Text)
        Assert.Equal(Path.Combine(Work, "out"), Ctl(Of TextBox)("TxtPathPut").Text)
        Assert.True(Ctl(Of CheckBox)("ChkUpper").Checked)
        Assert.False(Ctl(Of CheckBox)("ChkPPt").Checked)
        Assert.True(Ctl(Of CheckBox)("ChkHistory").Checked)
        Assert.Equal({"<新しい圧縮ファイルを入力して下さい>", "ALPHA"}, Names)
        Assert.Equal(New Drawing.Point(123, 77), Form.Location)
        Assert.StartsWith("garvoDex ver:", Form.Text)
    End Sub

    ''' <summary>
    ''' Dropping needs an archive name first; folders are refused with a message unless chkFolderOK
    ''' is checked, and a file already listed is not added twice.
    ''' </summary>
    <Fact>
    Public Sub DroppingFilesAddsThemAndRefusesFoldersAndUnnamedDrops()
        Dim strFile = MakeFile("a.txt"), strFolder = Path.GetDirectoryName(MakeFile("sub/b.txt"))

        Drop(strFile)
        Assert.Empty(Files)
        Assert.Equal({"圧縮ファイル名が指定されていないので追加できません."}, Dialogs.Texts)

        Ctl(Of ComboBox)("CmbLhaFile").Text = "ALPHA"
        Drop(strFile, strFolder)
        Drop(strFile)
        Assert.Equal({strFile}, Files)
        Assert.StartsWith("フォルダは追加できませんでした.", Dialogs.Texts.Last())

        Ctl(Of CheckBox)("chkFolderOK").Checked = True
        Drop(strFolder)
        Assert.Equal({strFile, strFolder}, Files)
        ' Only two messages in all, so the duplicate drop and the allowed folder drop show none.
        Assert.Equal(2, Dialogs.Texts.Count)
    End Sub
End Class
