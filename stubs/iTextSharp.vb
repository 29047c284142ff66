' Stands in for iTextSharp (not served here): the members search_listview calls to read the text of
' a PDF page, handing the work on to PdfPig.
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace iTextSharp.text.pdf
    Public Class PdfReader
        Public Shared unethicalreading As Boolean
        Friend ReadOnly Document As PdfDocument

        Public Sub New(filename As String)
            Document = PdfDocument.Open(filename)
        End Sub

        Public ReadOnly Property NumberOfPages As Integer
            Get
                Return Document.NumberOfPages
            End Get
        End Property

        Public Sub Close()
            Document.Dispose()
        End Sub
    End Class
End Namespace

Namespace iTextSharp.text.pdf.parser
    Public Interface ITextExtractionStrategy
    End Interface

    ''' <summary>Text in reading order, the only order this stand-in knows.</summary>
    Public Class SimpleTextExtractionStrategy
        Implements ITextExtractionStrategy
    End Class

    Public NotInheritable Class PdfTextExtractor
        ''' <summary>The text of the 1-based page pageNumber, spaces between words kept.</summary>
        Public Shared Function GetTextFromPage(reader As PdfReader, pageNumber As Integer, strategy As ITextExtractionStrategy) As String
            Return ContentOrderTextExtractor.GetText(reader.Document.GetPage(pageNumber))
        End Function
    End Class
End Namespace
