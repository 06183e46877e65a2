Imports Microsoft.Office.Interop.SmartTag
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

''' <summary>
''' Tests a smart tag recognizer and its action object, both created by ProgID. They do nothing
''' until SmartTagInitialize has run. Once initialized, the recognizer commits both tags for every
''' keyword match, and the action offers two verbs for the body tag and four for the area tag. Each
''' verb inserts a titled calculation block with a formula below the recognized cell.
''' </summary>
Public Class K1403Tests
    Private Const Body = "xlRezepteNET#Körper", Areas = "xlRezepteNET#Flächen"
    Private ReadOnly Recognizer As ISmartTagRecognizer2 = CreateObject("K14_03.SmartTagRecognizer")
    ''' <summary>
    ''' One object serves both action interfaces, so it is held as Object and cast to
    ''' ISmartTagAction or ISmartTagAction2 where each is needed.
    ''' </summary>
    Private ReadOnly Action As Object = CreateObject("K14_03.SmartTagAction")

    <Fact>
    Public Sub Recognize2CommitsBothTagsForEveryKeywordInAnyCaseOnceInitialized()
        Dim site As New RecognizerSite()
        Recognizer.Recognize2("Geometrie und BERECHNUNG, geometrie", IF_TYPE.IF_TYPE_CELL, 1031, site, "Excel", Nothing)
        ' Before SmartTagInitialize, nothing is committed.
        Assert.Empty(site.Committed)

        Recognizer.SmartTagInitialize("Excel")
        Recognizer.Recognize2("Geometrie und BERECHNUNG, geometrie", IF_TYPE.IF_TYPE_CELL, 1031, site, "Excel", Nothing)
        ' Positions count from 1: "Geometrie" is at 1 and "geometrie" at 27, both of length 9, and
        ' "BERECHNUNG" is at 15 with length 10. The order expects each keyword's matches left to
        ' right, body tag before area tag, and the keyword order shown here.
        Assert.Equal({(Body, 1, 9), (Areas, 1, 9), (Body, 27, 9), (Areas, 27, 9), (Body, 15, 10), (Areas, 15, 10)},
                     site.Committed.Select(Function(tag) (tag.Name, tag.Start, tag.Length)))
        ' All six commits must carry distinct property objects.
        Assert.Equal(6, site.Committed.Select(Function(tag) tag.Properties).Distinct().Count())
    End Sub

    <Fact>
    Public Sub BothTagsOfferTheirVerbsOnceInitializedAndAnUnknownTagNone()
        Dim verbs As ISmartTagAction = Action, verbs2 As ISmartTagAction2 = Action
        ' Before initialization, even a known tag offers no verbs.
        Assert.Equal(0, verbs.VerbCount(Body))
        verbs2.SmartTagInitialize("Excel")
        Dim offered = Function(tag As String) Enumerable.Range(1, verbs.VerbCount(tag)).Select(
            Function(index)
                Dim id = verbs.VerbID(tag, index)
                Return $"{id} {verbs.VerbNameFromID(id)} {verbs2.VerbCaptionFromID2(id, "Excel", 1031, Nothing, "", "", Nothing)}"
            End Function)

        Assert.Equal({Body, Areas}, Enumerable.Range(1, verbs.SmartTagCount).Select(Function(id) verbs.SmartTagName(id)))
        Assert.Equal({"Volumen", "Flächen"}, {verbs.SmartTagCaption(1, 1031), verbs.SmartTagCaption(2, 1031)})
        Assert.Equal({"1 VKugel Kugel", "2 VQuader Quader"}, offered(Body))
        Assert.Equal({"101 FKreis Kreis", "102 FKugel Kugel", "103 FRechteck Rechteck", "104 FQuader Quader"}, offered(Areas))
        ' A tag name the action does not know gets zero verbs, not an error.
        Assert.Equal(0, verbs.VerbCount("xlRezepteNET#Unbekannt"))
    End Sub

    <Theory>
    <InlineData(1, "Kugel", "Radius", "Volumen", "=4/3*PI()*Z(-1)S^3")>
    <InlineData(2, "Quader", "Länge Breite Höhe", "Volumen", "=Z(-3)S*Z(-2)S*Z(-1)S")>
    <InlineData(101, "Kreis", "Radius", "Fläche", "=PI()*Z(-1)S^2")>
    <InlineData(102, "Kugel", "Radius", "Fläche", "=4*PI()*Z(-1)S^2")>
    <InlineData(103, "Rechteck", "Länge Breite", "Fläche", "=Z(-2)S*Z(-1)S")>
    <InlineData(104, "Quader", "Länge Breite Höhe", "Fläche", "=2*(Z(-3)S*Z(-2)S+Z(-3)S*Z(-1)S+Z(-2)S*Z(-1)S)")>
    Public Sub InvokeVerb2InsertsFiveRowsBelowTheCellAndWritesTheTemplate(verb As Integer, title As String, inputs As String,
                                                                         result As String, formula As String)
        Dim sheet As Excel.Worksheet = New Excel.Application().Workbooks.Add().Worksheets(1)
        sheet.Range("A1").Value = "Geometrie"
        ' A2 holds a marker to see where the rows are inserted.
        sheet.Range("A2").Value = "darunter"
        CType(Action, ISmartTagAction2).InvokeVerb2(verb, "Excel", sheet.Range("A1"), Nothing, "Geometrie", "", 1031)

        ' The marker moving from A2 to A7 shows that five rows were inserted directly below A1.
        Assert.Equal("darunter", sheet.Range("A7").Value)
        Assert.Null(sheet.Range("A2").Value)
        Assert.Equal(title, sheet.Range("B2").Value)
        Assert.True(sheet.Range("B2").Font.Bold)
        Dim labels = inputs.Split(" "c)
        For i = 0 To labels.Length - 1
            Assert.Equal(labels(i), sheet.Range("B" & (3 + i)).Value)
            ' Every input cell in column C is expected to have the same fill color value.
            Assert.Equal(13434828, sheet.Range("C" & (3 + i)).Interior.Color)
        Next
        Assert.Equal(result, sheet.Range("B" & (3 + labels.Length)).Value)
        ' The result row follows the inputs; for Quader the labels fill B3 to B5, the result is in
        ' B6, and its formula Z(-3)S*Z(-2)S*Z(-1)S multiplies C3, C4 and C5.
        Assert.Equal(formula, sheet.Range("C" & (3 + labels.Length)).Formula)
    End Sub

End Class
