' Stand-in for the PowerPoint host program, which cannot run here. It holds only the members that
' basPPT calls. Open refuses a missing file; SaveAs with ppSaveAsPDF writes a small one-page PDF
' naming the presentation it came from. Nothing here is COM.
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoTriStateMixed = -2
    End Enum

End Namespace

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpWindowState
        ppWindowMinimized = 2
    End Enum

    Public Enum PpSaveAsFileType
        ppSaveAsPDF = 32
    End Enum

    Public Class Application
        Public Property Visible As Microsoft.Office.Core.MsoTriState
        Public Property WindowState As PpWindowState
        Public ReadOnly Property Presentations As New Presentations

        ''' <summary>
        ''' An empty Quit here, unlike PowerPoint, which closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Presentations
        Public Function Open(FileName As String,
                             [ReadOnly] As Microsoft.Office.Core.MsoTriState,
                             Untitled As Microsoft.Office.Core.MsoTriState,
                             WithWindow As Microsoft.Office.Core.MsoTriState) As Presentation
            If Not File.Exists(FileName) Then
                Throw New FileNotFoundException("The presentation does not exist.", FileName)
            End If
            Return New Presentation(FileName)
        End Function
    End Class

    Public Class Presentation
        Private ReadOnly mFullName As String

        Public Property Saved As Microsoft.Office.Core.MsoTriState

        Friend Sub New(strFullName As String)
            mFullName = strFullName
        End Sub

        ''' <summary>
        ''' Here SaveAs writes a one-page PDF showing the file name instead of the slides, ignores
        ''' EmbedTrueTypeFonts, and refuses every format but PDF, which PowerPoint does not.
        ''' </summary>
        Public Sub SaveAs(FileName As String, FileFormat As PpSaveAsFileType,
                          EmbedTrueTypeFonts As Microsoft.Office.Core.MsoTriState)
            If FileFormat <> PpSaveAsFileType.ppSaveAsPDF Then
                Throw New NotSupportedException("Only ppSaveAsPDF is supported.")
            End If
            Dim strText As New StringBuilder()
            For Each c As Char In Path.GetFileName(mFullName)
                If c = "("c Or c = ")"c Or c = "\"c Then strText.Append("\"c)
                strText.Append(If(AscW(c) < 32 Or AscW(c) > 126, "?"c, c))
            Next
            Dim strStream As String = "BT /F1 18 Tf 72 720 Td (" & strText.ToString() & ") Tj ET"
            Dim strObjects() As String = {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] /Contents 4 0 R /Resources << /Font << /F1 5 0 R >> >> >>",
                "<< /Length " & strStream.Length & " >>" & vbLf & "stream" & vbLf & strStream & vbLf & "endstream",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>"}
            Dim strPdf As New StringBuilder("%PDF-1.4" & vbLf)
            Dim strXref As New StringBuilder("xref" & vbLf & "0 6" & vbLf & "0000000000 65535 f " & vbLf)
            For i As Integer = 0 To strObjects.Length - 1
                strXref.Append(strPdf.Length.ToString("0000000000") & " 00000 n " & vbLf)
                strPdf.Append((i + 1) & " 0 obj" & vbLf & strObjects(i) & vbLf & "endobj" & vbLf)
            Next
            Dim intXref As Integer = strPdf.Length
            strPdf.Append(strXref.ToString())
            strPdf.Append("trailer" & vbLf & "<< /Size 6 /Root 1 0 R >>" & vbLf & "startxref" & vbLf & intXref & vbLf & "%%EOF" & vbLf)
            File.WriteAllText(FileName, strPdf.ToString(), Encoding.ASCII)
        End Sub

        ''' <summary>
        ''' An empty Close here, where PowerPoint closes the presentation.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

End Namespace
