' Stand-in for the paid Aspose.Pdf: the members ElvoVel calls, over PDFsharp (pages, images) and
' PdfPig (page text). Pages are numbered from 1, as in Aspose.
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf.IO
Imports PdfSharpDocument = PdfSharp.Pdf.PdfDocument
Imports PdfSharpPage = PdfSharp.Pdf.PdfPage

Namespace Aspose.Pdf

    Public Enum SaveFormat
        Pdf
        Doc
    End Enum

    Public Enum Rotation
        None
        on90
        on270
    End Enum

    Public Enum HorizontalAlignment
        Center
    End Enum

    Public Enum VerticalAlignment
        Center
    End Enum

    Public Class MarginInfo
        Public Property Left As Double
        Public Property Bottom As Double
        Public Property Right As Double
        Public Property Top As Double

        Public Sub New(ByVal left As Double, ByVal bottom As Double, ByVal right As Double, ByVal top As Double)
            Me.Left = left
            Me.Bottom = bottom
            Me.Right = right
            Me.Top = top
        End Sub
    End Class

    Public Class PageInfo
        Public Property Width As Double
        Public Property Height As Double
        Public Property Margin As MarginInfo
    End Class

    Public Class Document
        Friend Pdf As PdfSharpDocument

        Public Sub New(ByVal file As String)
            Using stream As New MemoryStream(IO.File.ReadAllBytes(file))
                Pdf = PdfReader.Open(stream, PdfDocumentOpenMode.Modify)
            End Using
        End Sub

        ''' <summary>The size of the first page.</summary>
        Public ReadOnly Property PageInfo As PageInfo
            Get
                Return Pages(1).PageInfo
            End Get
        End Property

        Public ReadOnly Property Pages As PageCollection
            Get
                Return New PageCollection(Me)
            End Get
        End Property

        ''' <summary>
        ''' The document as it stands now, for saving, importing its pages or reading their text.
        ''' PDFsharp saves a document only once, so it is opened again from what was saved.
        ''' </summary>
        Friend Function Snapshot() As Byte()
            Dim bytes() As Byte
            Using stream As New MemoryStream()
                Pdf.Save(stream, False)
                bytes = stream.ToArray()
            End Using
            ' Reopening replaces Pdf, so any Page taken before a Save, an import of this
            ' document's pages or a text read points at the discarded copy: its Index gives 0 and
            ' stamps drawn on it are lost. Page objects in Aspose.Pdf stay tied to their document
            ' after saving.
            Pdf = PdfReader.Open(New MemoryStream(bytes), PdfDocumentOpenMode.Modify)
            Return bytes
        End Function

        ''' <summary>A copy of the document as it stands now, opened for importing its pages.</summary>
        Friend Function ImportCopy() As PdfSharpDocument
            Return PdfReader.Open(New MemoryStream(Snapshot()), PdfDocumentOpenMode.Import)
        End Function

        Public Sub Save(ByVal file As String)
            IO.File.WriteAllBytes(file, Snapshot())
        End Sub

        Public Sub Save(ByVal file As String, ByVal format As SaveFormat)
            ' Aspose.Pdf converts the PDF to a Word file for SaveFormat.Doc; this stub throws for
            ' it and writes a PDF for every other format.
            If format = SaveFormat.Doc Then Throw New NotSupportedException("The Aspose.Pdf stand-in does not convert PDF to Word.")
            Save(file)
        End Sub
    End Class

    Public Class PageCollection
        Friend ReadOnly Owner As Document

        Friend Sub New(ByVal document As Document)
            Owner = document
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Owner.Pdf.PageCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Page
            Get
                Return New Page(Owner, Owner.Pdf.Pages(index - 1))
            End Get
        End Property

        ''' <summary>A new blank page at index.</summary>
        Public Function Insert(ByVal index As Integer) As Page
            Return New Page(Owner, Owner.Pdf.InsertPage(index - 1))
        End Function

        ''' <summary>A copy of a page of another document, at index.</summary>
        Public Function Insert(ByVal index As Integer, ByVal page As Page) As Page
            Dim number As Integer = page.Index
            Dim source As PdfSharpDocument = page.Owner.ImportCopy()
            Return New Page(Owner, Owner.Pdf.Pages.Insert(index - 1, source.Pages(number - 1)))
        End Function

        ''' <summary>Copies of all pages of another document, from index on.</summary>
        Public Function Insert(ByVal index As Integer, ByVal pages As PageCollection) As Boolean
            Dim source As PdfSharpDocument = pages.Owner.ImportCopy()
            For i As Integer = 0 To source.PageCount - 1
                Owner.Pdf.Pages.Insert(index - 1 + i, source.Pages(i))
            Next
            Return True
        End Function

        Public Sub Add(ByVal pages As PageCollection)
            Insert(Count + 1, pages)
        End Sub

        Public Sub Delete(ByVal index As Integer)
            Owner.Pdf.Pages.RemoveAt(index - 1)
        End Sub
    End Class

    Public Class Page
        Friend ReadOnly Owner As Document
        Private ReadOnly PdfPage As PdfSharpPage
        Private ReadOnly Info As New PageInfo()

        Friend Sub New(ByVal document As Document, ByVal page As PdfSharpPage)
            Owner = document
            PdfPage = page
        End Sub

        Friend ReadOnly Property Index As Integer
            Get
                For i As Integer = 0 To Owner.Pdf.PageCount - 1
                    If Owner.Pdf.Pages(i) Is PdfPage Then Return i + 1
                Next
                Return 0
            End Get
        End Property

        Public ReadOnly Property PageInfo As PageInfo
            Get
                Info.Width = PdfPage.Width.Point
                Info.Height = PdfPage.Height.Point
                Return Info
            End Get
        End Property

        Public Sub SetPageSize(ByVal width As Double, ByVal height As Double)
            PdfPage.Width = XUnit.FromPoint(width)
            PdfPage.Height = XUnit.FromPoint(height)
        End Sub

        ''' <summary>Draws the stamp's image as a Width x Height box centred on the page, turned by Rotate.</summary>
        Public Sub AddStamp(ByVal stamp As Stamp)
            Dim image As ImageStamp = DirectCast(stamp, ImageStamp)
            ' Alignment and Background are ignored here: the image is always centred and drawn
            ' over the page content. Aspose.Pdf places a stamp by its alignment and puts it behind
            ' the content when Background is True.
            Using gfx As XGraphics = XGraphics.FromPdfPage(PdfPage, XGraphicsPdfPageOptions.Append)
                gfx.TranslateTransform(PdfPage.Width.Point / 2, PdfPage.Height.Point / 2)
                Select Case image.Rotate
                    Case Rotation.on90 : gfx.RotateTransform(90)
                    Case Rotation.on270 : gfx.RotateTransform(270)
                End Select
                Using picture As XImage = XImage.FromFile(image.File)
                    gfx.DrawImage(picture, -image.Width / 2, -image.Height / 2, image.Width, image.Height)
                End Using
            End Using
        End Sub

        Public Sub Accept(ByVal absorber As Text.TextAbsorber)
            Dim number As Integer = Index
            Using reader = UglyToad.PdfPig.PdfDocument.Open(Owner.Snapshot())
                absorber.Text = reader.GetPage(number).Text
            End Using
        End Sub
    End Class

    Public MustInherit Class Stamp
        Public Property HorizontalAlignment As HorizontalAlignment
        Public Property VerticalAlignment As VerticalAlignment
        Public Property Background As Boolean
        Public Property Rotate As Rotation
        Public Property Width As Double
        Public Property Height As Double
        Private StampId As Integer

        Public Sub setStampId(ByVal id As Integer)
            StampId = id
        End Sub
    End Class

    Public Class ImageStamp
        Inherits Stamp
        Friend ReadOnly File As String

        ''' <summary>Width and Height start at the image's size in pixels.</summary>
        Public Sub New(ByVal file As String)
            Me.File = file
            Using picture As XImage = XImage.FromFile(file)
                Width = picture.PixelWidth
                Height = picture.PixelHeight
            End Using
        End Sub
    End Class

End Namespace

Namespace Aspose.Pdf.Text

    Public Class TextAbsorber
        Public Property Text As String
    End Class

End Namespace
