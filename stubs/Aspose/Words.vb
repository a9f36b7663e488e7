' Stand-in for the paid Aspose.Words: the members ElvoVel calls, reading .docx through NPOI.
Imports NPOI.XWPF.UserModel

Namespace Aspose.Words

    Public Enum SaveFormat
        Pdf
    End Enum

    Public Class Range
        Public Property Text As String
    End Class

    Public Class Document
        Private ReadOnly Pages As New List(Of List(Of String))
        Private ReadOnly Body As New Text.StringBuilder

        Public Sub New(ByVal file As String)
            ' Aspose.Words also opens .doc, .rtf, .odt and other formats; this stub throws for any
            ' file whose name does not end in .docx, whatever the file holds.
            If Not file.EndsWith(".docx", StringComparison.OrdinalIgnoreCase) Then
                Throw New NotSupportedException("The Aspose.Words stand-in reads .docx files only: " & file)
            End If
            Pages.Add(New List(Of String))
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                Dim docx As New XWPFDocument(stream)
                For Each element As IBodyElement In docx.BodyElements
                    If TypeOf element Is XWPFParagraph Then
                        Dim line As String = ReadParagraph(DirectCast(element, XWPFParagraph))
                        Body.Append(line).Append(vbCr)
                        AddLine(line)
                    ElseIf TypeOf element Is XWPFTable Then
                        For Each row As XWPFTableRow In DirectCast(element, XWPFTable).Rows
                            Dim cells As New List(Of String)
                            For Each cell As XWPFTableCell In row.GetTableCells()
                                Dim parts As List(Of String) = cell.Paragraphs.Select(Function(p) ReadParagraph(p)).ToList()
                                Body.Append(String.Join(vbCr, parts)).Append(ChrW(7))
                                cells.Add(String.Join(" ", parts))
                            Next
                            Body.Append(ChrW(7))
                            AddLine(String.Join("  ", cells))
                        Next
                    End If
                Next
            End Using
        End Sub

        ''' <summary>A page break in the text starts a new page.</summary>
        Private Sub AddLine(ByVal line As String)
            Dim parts() As String = line.Split(ChrW(12))
            For i As Integer = 0 To parts.Length - 1
                If i > 0 Then Pages.Add(New List(Of String))
                If parts(i) <> "" OrElse i = 0 Then Pages(Pages.Count - 1).Add(parts(i))
            Next
        End Sub

        Private Shared Function ReadParagraph(ByVal paragraph As XWPFParagraph) As String
            Dim text As New Text.StringBuilder
            If paragraph.IsPageBreak Then text.Append(ChrW(12))
            For Each run As XWPFRun In paragraph.Runs
                For Each item As Object In run.GetCTR().Items
                    If TypeOf item Is NPOI.OpenXmlFormats.Wordprocessing.CT_Text Then
                        text.Append(DirectCast(item, NPOI.OpenXmlFormats.Wordprocessing.CT_Text).Value)
                    ElseIf TypeOf item Is NPOI.OpenXmlFormats.Wordprocessing.CT_Br Then
                        Dim br = DirectCast(item, NPOI.OpenXmlFormats.Wordprocessing.CT_Br)
                        text.Append(If(br.type = NPOI.OpenXmlFormats.Wordprocessing.ST_BrType.page, ChrW(12), vbLf))
                    End If
                Next
            Next
            Return text.ToString()
        End Function

        Public ReadOnly Property Document As Document
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The text as Aspose gives it: CR after a paragraph, BEL after a cell and a row, FF at a page break.</summary>
        Public ReadOnly Property Range As Range
            Get
                Return New Range With {.Text = Body.ToString()}
            End Get
        End Property

        Public Sub Save(ByVal file As String, ByVal format As SaveFormat)
            ' Aspose.Words lays the text out on pages of the document's size with its formatting;
            ' here a page ends only at a written page break, and each table row becomes one line
            ' of its cell texts.
            TextPdf.Write(file, Pages, False)
        End Sub
    End Class

End Namespace
