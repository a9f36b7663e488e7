' Part of the Aspose stand-in: the plain text-to-PDF writer that the Cells and Words stand-ins
' share. ASCII is drawn with DejaVu Sans and everything else with Droid Sans Fallback.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Aspose

    Friend Class FontFiles
        Implements IFontResolver

        Friend Const Latin As String = "DejaVu Sans"
        Friend Const Chinese As String = "Droid Sans Fallback"

        ''' <summary>
        ''' Bold and italic are ignored, so styled text comes out in the regular face, unlike
        ''' Aspose, which keeps the document's styles.
        ''' </summary>
        Public Function ResolveTypeface(ByVal familyName As String, ByVal bold As Boolean, ByVal italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(If(familyName = Chinese, Chinese, Latin))
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            If faceName = Chinese Then Return File.ReadAllBytes("/usr/share/fonts/truetype/droid/DroidSansFallbackFull.ttf")
            Return File.ReadAllBytes("/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf")
        End Function
    End Class

    Friend Module TextPdf
        Private Const Margin As Double = 50

        ''' <summary>
        ''' Writes A4 pages of text lines. With onePagePerItem each item is one page and the type
        ''' shrinks to fit; otherwise long lines wrap and a full page goes on to the next.
        ''' </summary>
        Friend Sub Write(ByVal file As String, ByVal items As List(Of List(Of String)), ByVal onePagePerItem As Boolean)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New FontFiles()
            ' Aspose renders a document's own layout, fonts, tables and images into the PDF; this
            ' writer draws only the given text lines in black on A4 pages, at 10 points or
            ' smaller.
            Dim document As New PdfDocument()
            For Each lines As List(Of String) In items
                Dim size As Double = 10
                If onePagePerItem AndAlso lines.Count > 0 Then size = Math.Min(10, (842 - 2 * Margin) / (lines.Count * 1.4))
                Dim page As PdfPage = Nothing
                Dim gfx As XGraphics = Nothing
                Dim y As Double = 0
                Dim latin As New XFont(FontFiles.Latin, size)
                Dim chinese As New XFont(FontFiles.Chinese, size)
                Dim wrapped As New List(Of String)
                For Each line As String In lines
                    wrapped.AddRange(If(onePagePerItem, {line}, Wrap(line, latin, chinese)))
                Next
                If wrapped.Count = 0 Then wrapped.Add("")
                For Each line As String In wrapped
                    If page Is Nothing OrElse y + size * 1.4 > 842 - Margin Then
                        If gfx IsNot Nothing Then gfx.Dispose()
                        page = document.AddPage()
                        page.Width = XUnit.FromPoint(595)
                        page.Height = XUnit.FromPoint(842)
                        gfx = XGraphics.FromPdfPage(page)
                        y = Margin
                    End If
                    DrawLine(gfx, line, Margin, y + size, latin, chinese)
                    y += size * 1.4
                Next
                gfx.Dispose()
            Next
            document.Save(file)
        End Sub

        Private Function Runs(ByVal line As String) As List(Of KeyValuePair(Of Boolean, String))
            Dim result As New List(Of KeyValuePair(Of Boolean, String))
            For Each ch As Char In line
                Dim ascii As Boolean = AscW(ch) < 128
                If result.Count > 0 AndAlso result(result.Count - 1).Key = ascii Then
                    result(result.Count - 1) = New KeyValuePair(Of Boolean, String)(ascii, result(result.Count - 1).Value & ch)
                Else
                    result.Add(New KeyValuePair(Of Boolean, String)(ascii, ch))
                End If
            Next
            Return result
        End Function

        Private Function Wrap(ByVal line As String, ByVal latin As XFont, ByVal chinese As XFont) As List(Of String)
            Dim measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(595, 842), XGraphicsUnit.Point, XPageDirection.Downwards)
            Dim result As New List(Of String)
            Dim current As String = ""
            Dim used As Double = 0
            For Each ch As Char In line
                Dim size As Double = measure.MeasureString(ch, If(AscW(ch) < 128, latin, chinese)).Width
                If current <> "" AndAlso used + size > 595 - 2 * Margin Then
                    result.Add(current)
                    current = ""
                    used = 0
                End If
                current &= ch
                used += size
            Next
            result.Add(current)
            Return result
        End Function

        Private Sub DrawLine(ByVal gfx As XGraphics, ByVal line As String, ByVal x As Double, ByVal baseline As Double, ByVal latin As XFont, ByVal chinese As XFont)
            For Each run In Runs(line)
                Dim font As XFont = If(run.Key, latin, chinese)
                gfx.DrawString(run.Value, font, XBrushes.Black, x, baseline)
                x += gfx.MeasureString(run.Value, font).Width
            Next
        End Sub
    End Module

End Namespace
