Imports System.IO.Compression

''' <summary>
''' The compress jobs of frmZipPack, run from its buttons, read back from the archives they leave.
''' </summary>
Public Class PackTests
    Inherits FormTest

    ''' <summary>
    ''' Copy target for the archives, passed to Prepare.
    ''' </summary>
    Private ReadOnly Property Output As String
        Get
            Return Path.Combine(Work, "out")
        End Get
    End Property

    ''' <summary>
    ''' Names are sorted ordinally so assertions do not depend on the order the archiver wrote them;
    ''' folder entries keep their trailing slash.
    ''' </summary>
    Private Shared Function ZipEntries(strArchive As String) As String()
        Using objZip As New ZipArchive(File.OpenRead(strArchive))
            Return objZip.Entries.Select(Function(e) e.FullName).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
        End Using
    End Function

    Private Shared Function ZipText(strArchive As String, strEntry As String) As String
        ' GetEntry returns Nothing for a missing name, so Open then throws and the test fails at
        ' this point.
        Using objZip As New ZipArchive(File.OpenRead(strArchive)), objReader As New StreamReader(objZip.GetEntry(strEntry).Open())
            Return objReader.ReadToEnd()
        End Using
    End Function

    Private Shared Function LzhEntries(strArchive As String) As String()
        ' LZH archives are listed by running the lhasa command, which must be found on the PATH.
        Dim objStart As New Diagnostics.ProcessStartInfo("lhasa", "l """ & strArchive & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using objProcess = Diagnostics.Process.Start(objStart)
            Dim strLines = objProcess.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            objProcess.WaitForExit()
            ' Entry rows sit between two rows of dashes; the last space-separated field of each
            ' row is taken as the name.
            Return strLines.SkipWhile(Function(l) Not l.StartsWith("-")).Skip(1).TakeWhile(Function(l) Not l.StartsWith("-")) _
                           .Select(Function(l) l.Split(" "c).Last()).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
        End Using
    End Function

    Private Function OutputFiles() As String()
        ' Paths are relative to Output, so the +1 drops the separator and a history copy comes
        ' back as "History\his_X\..." and sorts ahead of the archive, since "H" precedes "P".
        Return Directory.GetFiles(Output, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(Output.Length + 1)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
    End Function

    Private ReadOnly Property Log As String()
        Get
            Return Ctl(Of ListBox)("LstLog").Items.Cast(Of String)().ToArray()
        End Get
    End Property

    Private Sub NoPowerPoint()
        ' Turns off PowerPoint conversion, both PDF options and history, so each test starts from
        ' the plain compress path and turns on only what it checks.
        For Each strBox In {"ChkPPt", "ChkPDFConvert", "ChkPDFCopy", "ChkHistory"}
            Ctl(Of CheckBox)(strBox).Checked = False
        Next
    End Sub

    ''' <summary>
    ''' A file deleted after listing is skipped without a dialog; the archive name is upper-cased
    ''' and its entries are stored without folder names.
    ''' </summary>
    <Fact>
    Public Sub StartPacksTheListedFilesThatExistIntoAZipInTheOutputFolder()
        Dim strA = MakeFile("a.txt"), strB = MakeFile("sub/b.txt"), strGone = MakeFile("gone.txt")
        NoPowerPoint()
        Prepare("Pack1", Output, strA, strB, strGone)
        File.Delete(strGone)

        Click("CmdStart")

        Assert.Equal({"PACK1.ZIP"}, OutputFiles())
        Assert.Equal({"a.txt", "b.txt"}, ZipEntries(Path.Combine(Output, "PACK1.ZIP")))
        ' The entry b.txt holds "sub/b.txt", so files are made with their relative name as content
        ' and this one was stored without its folder.
        Assert.Equal("sub/b.txt", ZipText(Path.Combine(Output, "PACK1.ZIP"), "b.txt"))
        ' The temporary folder still exists but has no files left once the archive has been copied
        ' to the output folder.
        Assert.Empty(Directory.GetFiles(Path.Combine(Work, "temp dir")))
        Assert.Contains(vbTab & strA, Log)
        ' 9 is the byte length of "sub/b.txt", so this is the size line for b.txt.
        Assert.Contains(vbTab & "FileSize:9", Log)
        ' The deleted file leaves no path line in the log.
        Assert.DoesNotContain(vbTab & strGone, Log)
        Assert.Contains(Log, Function(l) l.StartsWith(vbTab & "処理時間:"))
        Assert.Empty(Dialogs.Texts)
    End Sub

    <Fact>
    Public Sub StartPacksAnLzhWithoutFolderNames()
        NoPowerPoint()
        Prepare("PACK2", Output, MakeFile("a.txt"), MakeFile("sub/b.txt"))
        ' rdoLha is set after Prepare, and b.txt must still lose its subfolder in the LZH.
        Ctl(Of RadioButton)("rdoLha").Checked = True

        Click("CmdStart")

        Assert.Equal({"PACK2.LZH"}, OutputFiles())
        Assert.Equal({"a.txt", "b.txt"}, LzhEntries(Path.Combine(Output, "PACK2.LZH")))
    End Sub

    <Fact>
    Public Sub WithoutAnOutputFolderTheArchiveStaysInTheTemporaryFolder()
        NoPowerPoint()
        Prepare("PACK3", "", MakeFile("a.txt"))

        Click("CmdStart")

        ' With no output folder the archive is only written to the temporary folder.
        Assert.Equal({"a.txt"}, ZipEntries(Path.Combine(Work, "temp dir", "PACK3.ZIP")))
    End Sub

    ''' <summary>
    ''' Each of three runs stops before any work; nothing is created in either folder, and the
    ''' temporary folder is not even made.
    ''' </summary>
    <Fact>
    Public Sub NameChecksStopTheRunWithTheProgramsMessage()
        NoPowerPoint()
        Prepare("BAD:NAME", Output, MakeFile("a.txt"))
        Click("CmdStart")
        Ctl(Of TextBox)("TxtPathPut").Text = Path.Combine(Work, "temp dir")
        Ctl(Of ComboBox)("CmbLhaFile").Text = "GOOD"
        Click("CmdStart")
        ' The third run keeps the same folders as the second, so the empty list is reported ahead
        ' of the folder clash.
        Ctl(Of ListBox)("LstFile").Items.Clear()
        Click("CmdStart")

        Assert.Equal({"圧縮ファイル名に禁止文字が含まれています.", "複写先と一時保管先が同じです.", "圧縮するファイルが未設定です."}, Dialogs.Texts)
        Assert.False(Directory.Exists(Path.Combine(Work, "temp dir")))
        Assert.Empty(Directory.GetFiles(Output))
    End Sub

    ''' <summary>
    ''' Three runs on one day: the second keeps the first archive under History\his_PACK5 and the
    ''' third overwrites it with the second, so one history file per day holds the archive the last
    ''' run replaced.
    ''' </summary>
    <Fact>
    Public Sub HistoryKeepsTheReplacedArchiveOnceADay()
        Dim strA = MakeFile("a.txt")
        NoPowerPoint()
        Ctl(Of CheckBox)("ChkHistory").Checked = True
        Prepare("PACK5", Output, strA)
        ' The history name is the archive name, an underscore and today's date as eight digits,
        ' year, month, day.
        Dim strHistory = Path.Combine("History", "his_PACK5", "PACK5.ZIP_" & Format(Now, "yyyyMMdd"))

        For Each strText In {"first", "second", "third"}
            File.WriteAllText(strA, strText)
            Click("CmdStart")
        Next

        Assert.Equal({strHistory, "PACK5.ZIP"}, OutputFiles())
        Assert.Equal("third", ZipText(Path.Combine(Output, "PACK5.ZIP"), "a.txt"))
        Assert.Equal("second", ZipText(Path.Combine(Output, strHistory), "a.txt"))
    End Sub

    ''' <summary>
    ''' With chkFolderOK the dropped folder is stored under its own name with its subfolders, and
    ''' folder entries appear with trailing slashes.
    ''' </summary>
    <Fact>
    Public Sub FolderCompressionPacksADroppedFolderWithItsContents()
        Dim strFolder = Path.GetDirectoryName(MakeFile("docs/x.txt"))
        MakeFile("docs/y/z.txt")
        NoPowerPoint()
        Ctl(Of CheckBox)("chkFolderOK").Checked = True
        Prepare("PACK6", Output, strFolder)

        Click("CmdStart")

        Assert.Equal({"docs/", "docs/x.txt", "docs/y/", "docs/y/z.txt"}, ZipEntries(Path.Combine(Output, "PACK6.ZIP")))
    End Sub

    <Fact>
    Public Sub StartAllPacksEverySavedDefinitionWithItsOwnTypeAndList()
        Dim strA = MakeFile("a.txt")
        NoPowerPoint()
        Prepare("alpha", Output, strA)
        Click("CmdAddnew")
        Prepare("beta", Output, MakeFile("b.txt"))
        Ctl(Of RadioButton)("rdoLha").Checked = True
        Click("CmdAddnew")
        Ctl(Of CheckBox)("ChkUpper").Checked = True
        ' With output equal to temp the first StartAll stops on the folder message before its
        ' confirmation.
        Ctl(Of TextBox)("TxtPathPut").Text = Ctl(Of TextBox)("TxtPathTemp").Text
        Click("CmdStartAll")
        Ctl(Of TextBox)("TxtPathPut").Text = Output
        Choose("alpha")
        Dim strTitles As New List(Of String)
        ' Records every title change, since the run restores the version title before the
        ' assertions.
        AddHandler Form.TextChanged, Sub() strTitles.Add(Form.Text)

        Click("CmdStartAll")

        Assert.Equal({"ALPHA.ZIP", "BETA.LZH"}, OutputFiles())
        Assert.Equal({"a.txt"}, ZipEntries(Path.Combine(Output, "ALPHA.ZIP")))
        Assert.Equal({"b.txt"}, LzhEntries(Path.Combine(Output, "BETA.LZH")))
        ' The counter runs to 3 with two saved definitions.
        Assert.Equal({"zip... 1 / 3", "zip... 2 / 3", "zip... 3 / 3"}, strTitles.Take(3))
        Assert.StartsWith("garvoDex ver:", Form.Text)
        ' After StartAll the name box and file list are cleared.
        Assert.Equal("", Ctl(Of ComboBox)("CmbLhaFile").Text)
        Assert.Empty(Files)
        Assert.Equal({"複写先と一時保管先が同じです.", "定義されているすべての圧縮処理を実行します."}, Dialogs.Texts)

        ' Choosing with the keyboard after the run saves nothing over the archive shown before it.
        Ctl(Of ComboBox)("CmbLhaFile").SelectedItem = "beta"
        Application.DoEvents()
        Choose("alpha")
        Assert.Equal({strA}, Files)
        ' alpha still has its ZIP type, so beta's LHA setting was not saved over it.
        Assert.True(Ctl(Of RadioButton)("rdoZip").Checked)
    End Sub

    ''' <summary>
    ''' With ChkPPt and ChkPDFCopy the presentation is archived as a PDF of the same base name, and
    ''' that PDF is also copied beside the archive.
    ''' </summary>
    <Fact>
    Public Sub PowerPointIsPackedAsItsPdfAndCopiedToTheOutputFolder()
        NoPowerPoint()
        Ctl(Of CheckBox)("ChkPPt").Checked = True
        Ctl(Of CheckBox)("ChkPDFCopy").Checked = True
        Prepare("PACK8", Output, MakeFile("deck.pptx"))

        Click("CmdStart")

        Assert.Equal({"deck.pdf"}, ZipEntries(Path.Combine(Output, "PACK8.ZIP")))
        Assert.StartsWith("%PDF-", ZipText(Path.Combine(Output, "PACK8.ZIP"), "deck.pdf"))
        ' The PowerPoint SaveAs used here writes the source file name in parentheses, which ties
        ' this PDF to deck.pptx.
        Assert.Contains("(deck.pptx)", ZipText(Path.Combine(Output, "PACK8.ZIP"), "deck.pdf"))
        Assert.Equal({"PACK8.ZIP", "deck.pdf"}, OutputFiles())
    End Sub

    ''' <summary>
    ''' With ChkPDFConvert a listed PDF with a .pptx of the same base name beside it is made again
    ''' from that presentation before packing.
    ''' </summary>
    <Fact>
    Public Sub AListedPdfIsRemadeFromThePresentationBesideIt()
        Dim strPdf = MakeFile("deck.pdf")
        MakeFile("deck.pptx")
        NoPowerPoint()
        Ctl(Of CheckBox)("ChkPDFConvert").Checked = True
        Prepare("PACK9", Output, strPdf)

        Click("CmdStart")

        Assert.Equal({"deck.pdf"}, ZipEntries(Path.Combine(Output, "PACK9.ZIP")))
        Assert.Contains("(deck.pptx)", ZipText(Path.Combine(Output, "PACK9.ZIP"), "deck.pdf"))
    End Sub
End Class
