Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Office.Interop.SmartTag
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

''' <summary>
''' Tests a second smart document solution, created by its ProgID, against a new workbook with a
''' single XML map. The pane is expected to show six XML types. Three of them share the caption
''' Bestelldetails and differ only by their control IDs in the 100s, 200s and 300s. The tests also
''' check help expansion, import and reset of an order, the VAT rates the links write into the cell,
''' and the Skonto radio group.
''' </summary>
Public Class K1404Tests
    Private ReadOnly Folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "K14_04")
    Private ReadOnly Book As Excel.Workbook = New Excel.Application().Workbooks.Add()
    Private ReadOnly Cell As Excel.Range = Book.Worksheets(1).Range("B2")
    Private ReadOnly Doc As ISmartDocument = CreateObject("K14_04.clsK14_04")

    Public Sub New()
        ' Held reads this map back as Bestellungen_Zuordnung.
        Book.XmlMaps.Add("www.author.example/xlRezepteNETinput", "Bestellungen")
        Doc.SmartDocInitialize("Excel", Book, Folder, "")
    End Sub

    <Fact>
    Public Sub ThePaneShowsTheSixTypesWithTheirControls()
        Assert.Equal({
            "Abrechnung: 1 K14_041 C_TYPE_HELPURL Hilfetext",
            "Bestelldetails: 101 K14_04101 C_TYPE_LINK Bestelldetails holen; 102 K14_04102 C_TYPE_LINK Reset; 103 K14_04103 C_TYPE_HELP Hilfe",
            "Bestelldetails: 201 K14_04201 C_TYPE_LINK Bestelldetails holen; 202 K14_04202 C_TYPE_LINK Reset; 203 K14_04203 C_TYPE_HELP Hilfe",
            "Bestelldetails: 301 K14_04301 C_TYPE_LINK Bestelldetails holen; 302 K14_04302 C_TYPE_LINK Reset; 303 K14_04303 C_TYPE_HELP Hilfe",
            "Mehrwertsteuersatz: 401 K14_04401 C_TYPE_LINK normaler Mehrwertsteuersatz; 402 K14_04402 C_TYPE_LINK ermäßigter Mehrwertsteuersatz; 403 K14_04403 C_TYPE_LINK Mehrwertsteuer entfällt",
            "Skonto: 501 K14_04501 C_TYPE_RADIOGROUP Skonti auswählen"}, Pane(Doc, Book, Cell))
    End Sub

    <Fact>
    Public Sub HelpIsTheSolutionsHilfeExpandedAndTheInlineHelpCollapsed()
        Dim props As New PropertyBag(), content As String = Nothing
        Doc.PopulateHelpContent(1, "Excel", 1031, "", "", Book, props, content)
        Assert.Equal(Folder & "\Hilfe.htm", content)
        Assert.True(File.Exists(content))
        ' Unlike the other solution, this one expects its solution help expanded.
        Assert.Equal("True", props.Read("ExpandHelp"))

        Doc.PopulateHelpContent(103, "Excel", 1031, "", "", Cell, props, content)
        Assert.Equal("<html><body>Daten durch obige Links holen oder entfernen.</body></html>", content)
        ' The same bag is reused, so the inline help call must set ExpandHelp back to False.
        Assert.Equal("False", props.Read("ExpandHelp"))
    End Sub

    <Fact>
    Public Sub BestelldetailsHolenImportsTheOrderAndResetReplacesIt()
        Doc.InvokeControl(101, "Excel", Cell, "", "", 1031)
        Assert.Equal(XDocument.Load(Path.Combine(Folder, "bestellung.xml")).ToString(), Held(Book, "Bestellungen_Zuordnung"))

        ' Reset runs after the import and must replace the imported order in the same map.
        Doc.InvokeControl(102, "Excel", Cell, "", "", 1031)
        Assert.Equal(XDocument.Load(Path.Combine(Folder, "reset.xml")).ToString(), Held(Book, "Bestellungen_Zuordnung"))
    End Sub

    <Fact>
    Public Sub TheVatLinksWriteTheirRatesIntoTheCell()
        ' Each pair is a link ID and the rate it writes as a fraction, so 0.16 stands for 16
        ' percent.
        For Each link In {(401, 0.16), (402, 0.07), (403, 0.0)}
            Doc.InvokeControl(link.Item1, "Excel", Cell, "", "", 1031)
            ' Cell.Value comes back as Object, so it is converted to Double before the exact
            ' comparison.
            Assert.Equal(link.Item2, CDbl(Cell.Value))
        Next
    End Sub

    <Fact>
    Public Sub SkontoOffersFourRatesAndAChoiceWritesItsText()
        ' The rates run from highest to lowest, so index 2 below selects "2%".
        Assert.Equal({"3%", "2%", "1%", "0%"}, RadioEntries(Doc, 501, Cell))
        Doc.OnRadioGroupSelectChange(501, Cell, 2, "2%")
        Assert.Equal("2%", Cell.Value)
    End Sub

End Class
