Imports System.IO
Imports UglyToad.PdfPig.Content
Imports UglyToad.PdfPig.Fonts.Standard14Fonts
Imports UglyToad.PdfPig.Writer
Imports Xunit
Imports ZallaVel

''' <summary>
''' A PDF open in the viewer is tracked by its page view window, linked to the PDF connection of
''' its name, and read: page count, and the text of the node under a screen point.
''' </summary>
Public Class CPdfDocsTests
    Implements IDisposable

    Private ReadOnly mstrFolder As String = Path.Combine(Path.GetTempPath(), "ZallaVel_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly mobjAVDoc As New Acrobat.AcroAVDoc

    Public Sub New()
        Directory.CreateDirectory(mstrFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mobjAVDoc.Close(1)
        Directory.Delete(mstrFolder, True)
    End Sub

    ''' <summary>Writes a PDF with one word per page ("First" on page 1, "Second" on page 2).</summary>
    Private Function MakePdf(strName As String) As String
        Dim objBuilder As New PdfDocumentBuilder
        Dim objFont = objBuilder.AddStandard14Font(Standard14Font.Helvetica)
        For Each strWord As String In {"First", "Second"}
            objBuilder.AddPage(PageSize.A4).AddText(strWord, 24, New UglyToad.PdfPig.Core.PdfPoint(72, 720), objFont)
        Next
        Dim strPath As String = Path.Combine(mstrFolder, strName)
        File.WriteAllBytes(strPath, objBuilder.Build())
        Return strPath
    End Function

    <Fact>
    Public Sub OpenPdfIsTrackedLinkedToItsConnectionAndRead()
        Assert.True(mobjAVDoc.Open(MakePdf("report.pdf"), ""))

        Dim objCore As New JalriRel.CCore
        Dim objPdfDocs As New CPdfDocs
        Dim objPdfConnections As New CPdfConnections With {.Core = objCore, .Dirty = New JalriRel.CDirty, .PdfDocs = objPdfDocs}
        objPdfDocs.PdfConnections = objPdfConnections
        Assert.True(objPdfConnections.AddPdfConnection("p", "report", ""))

        Assert.True(objPdfDocs.AddPdfDocByHwnd(mobjAVDoc.PageViewHwnd, mobjAVDoc.SDIWindowHwnd, False))
        Assert.True(objPdfDocs.PdfDocExistsFromHwnd(mobjAVDoc.PageViewHwnd))

        Dim objPdfDoc As CPdfDoc = Nothing
        Dim objDomDoc As AcrobatAccessLib.IPDDomDocument = Nothing
        Assert.True(objPdfDocs.GetIPDDomDocByHwnd(mobjAVDoc.PageViewHwnd, objPdfDoc, objDomDoc))
        Assert.Equal(2, objPdfDoc.GetPageCount())
        Assert.Equal("report", objPdfDoc.GetFileName())
        ' The viewer's own document of that file name was found for it.
        Assert.Same(mobjAVDoc, objPdfDoc.LiveAcroAVDoc)

        ' Connection P (PdfName "report") is linked to the open document.
        objPdfConnections.SynchIPDDomDocRefs()
        Dim strLetter As String = ""
        Assert.True(objPdfConnections.ConnectionExists(objPdfDoc, strLetter))
        Assert.Equal("P", strLetter)
        Assert.Same(objDomDoc, objPdfConnections.GetConnectionFromLetter("P").LiveIPDDomDoc)

        ' The node under a point of the second page's word is that word.
        Dim objWord As AcrobatAccessLib.IPDDomNode = objDomDoc.GetChild(1).GetChild(0).GetChild(0)
        Dim intLeft, intTop, intWidth, intHeight As Integer
        objWord.GetLocation(intLeft, intTop, intWidth, intHeight)
        Dim objHit As AcrobatAccessLib.IPDDomNode = Nothing
        Assert.True(objPdfDocs.GetIPDDomNodeAtPoint(mobjAVDoc.PageViewHwnd, intLeft + intWidth \ 2, intTop + intHeight \ 2, objHit))
        Dim objNode As New CPdfNode With {.LiveIPDDomNode = objHit}
        Assert.Equal("Second", objNode.MyGetTextContent())
    End Sub

End Class
