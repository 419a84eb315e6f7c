Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers the program's message boxes while a test runs, so that no test waits on one: the text
''' of each box is kept and the box is closed with the answer given.
''' </summary>
Public Class MessageBoxes
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.Yes
    Private ReadOnly mTimer As New Timer With {.Interval = 50}
    Private ReadOnly mSeen As New HashSet(Of Form)

    Public Sub New()
        AddHandler mTimer.Tick, AddressOf Tick
        mTimer.Start()
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each objForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If objForm.GetType().Name <> "MessageBoxForm" OrElse Not mSeen.Add(objForm) Then Continue For
            Texts.Add(CStr(objForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(objForm)))
            Dim objButtons = objForm.Controls.OfType(Of Button)()
            Dim objButton = If(objButtons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = Answer.ToString()), objButtons.First())
            objButton.PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class

''' <summary>
''' Each test works on a fresh frmZipPack, started as the program starts it, with no saved settings
''' left by another test, and with its own folder for the files it packs.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected Shared ReadOnly Route As String = Path.GetDirectoryName(GetType(frmZipPack).Assembly.Location)
    Protected ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "garvoDexTest-" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Dialogs As New MessageBoxes()
    Protected Form As frmZipPack

    Protected Sub New()
        File.Delete(Path.Combine(Route, "nasuarc.lst"))
        For Each strFile In Directory.GetFiles(Route, "*.ini")
            File.Delete(strFile)
        Next
        For Each strFolder In {"Setting", "garvoDex"}
            If Directory.Exists(Path.Combine(Route, strFolder)) Then Directory.Delete(Path.Combine(Route, strFolder), True)
        Next
        Directory.CreateDirectory(Work)
        OpenForm()
    End Sub

    Protected Sub OpenForm()
        Form = New frmZipPack()
        Form.Show()
        Application.DoEvents()
    End Sub

    Protected Sub CloseForm()
        Form.Close()
        Form.Dispose()
        Application.DoEvents()
    End Sub

    Protected Function Ctl(Of T As Control)(strName As String) As T
        Return DirectCast(Form.Controls.Find(strName, True).Single(), T)
    End Function

    Protected ReadOnly Property Files As String()
        Get
            Return Ctl(Of ListBox)("LstFile").Items.Cast(Of String)().ToArray()
        End Get
    End Property

    Protected ReadOnly Property Names As String()
        Get
            Return Ctl(Of ComboBox)("CmbLhaFile").Items.Cast(Of String)().ToArray()
        End Get
    End Property

    ''' <summary>Makes a file of the test's folder, with its own name as its text.</summary>
    Protected Function MakeFile(strName As String) As String
        Dim strFile As String = Path.Combine(Work, strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        File.WriteAllText(strFile, strName)
        Return strFile
    End Function

    Protected Sub Click(strButton As String)
        Ctl(Of Button)(strButton).PerformClick()
        Application.DoEvents()
    End Sub

    Protected Sub Raise(objControl As Control, strMethod As String, objArgs As EventArgs)
        GetType(Control).GetMethod(strMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objControl, {objArgs})
        Application.DoEvents()
    End Sub

    ''' <summary>Drops files and folders on the file list.</summary>
    Protected Sub Drop(ParamArray strPaths As String())
        Dim objData As New DataObject(DataFormats.FileDrop, strPaths)
        Raise(Ctl(Of ListBox)("LstFile"), "OnDragDrop", New DragEventArgs(objData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
    End Sub

    ''' <summary>Opens the archive name list and chooses a name from it.</summary>
    Protected Sub Choose(strName As String)
        Dim objCombo = Ctl(Of ComboBox)("CmbLhaFile")
        Raise(objCombo, "OnClick", EventArgs.Empty)
        objCombo.SelectedItem = strName
        Application.DoEvents()
    End Sub

    ''' <summary>Types a new archive name, sets the folders (the output folder chosen exists) and drops the files, as a user does before 開始. The temporary folder's name holds a space.</summary>
    Protected Sub Prepare(strName As String, strOutput As String, ParamArray strPaths As String())
        If strOutput <> "" Then Directory.CreateDirectory(strOutput)
        Ctl(Of ComboBox)("CmbLhaFile").Text = strName
        Ctl(Of TextBox)("TxtPathTemp").Text = Path.Combine(Work, "temp dir")
        Ctl(Of TextBox)("TxtPathPut").Text = strOutput
        Drop(strPaths)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then CloseForm()
        Dialogs.Dispose()
        Directory.Delete(Work, True)
    End Sub
End Class
