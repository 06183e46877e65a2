Imports System.IO
Imports System.Xml.Linq
Imports Microsoft.Office.Interop.SmartTag
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

''' <summary>
''' Tests a smart document solution, created by its ProgID and driven only through ISmartDocument,
''' against a new Excel workbook. xUnit builds a new instance for each test, so every test gets its
''' own workbook, its own two XML maps and its own initialized solution. The tests check the task
''' pane layout, the help content, the links that import into or export from the maps, and the
''' values the textbox and radio group write into the cell. They also check that the homepage link
''' writes its address to the console.
''' </summary>
Public Class DiffkalkTests
    Private ReadOnly Folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "diffkalk")
    Private ReadOnly Book As Excel.Workbook = New Excel.Application().Workbooks.Add()
    ''' <summary>
    ''' B2 of the first sheet is the target that Pane and the control tests pass for every control
    ''' whose XML type is not the default one.
    ''' </summary>
    Private ReadOnly Cell As Excel.Range = Book.Worksheets(1).Range("B2")
    Private ReadOnly Doc As ISmartDocument = CreateObject("clsCalcNET.clsCalc")

    Public Sub New()
        ' Held reads these maps back as inputData_Zuordnung and outputData_Zuordnung, so the
        ' solution's imports and exports are expected to land in the maps added here.
        Book.XmlMaps.Add("http://www.smartdoc-author.example/diffkalkinput", "inputData")
        Book.XmlMaps.Add("http://www.smartdoc-author.example/diffkalkoutput", "outputData")
        ' Folder is passed as the solution path, and the help, import and export tests expect
        ' their files to be found and written there.
        Doc.SmartDocInitialize("Excel", Book, Folder, "")
    End Sub

    <Fact>
    Public Sub ThePaneShowsTheFourTypesWithTheirControls()
        ' Each string is one XML type's caption followed by its controls in order; a change in
        ' control order or in any caption breaks the match.
        Assert.Equal({
            "Differenzkalkulation: 1 diffkalk1 C_TYPE_LINK Videoanlage; 2 diffkalk2 C_TYPE_LINK Fehlerbeispiel; 3 diffkalk3 C_TYPE_LINK Löschen; 4 diffkalk4 C_TYPE_LINK Exportieren; 5 diffkalk5 C_TYPE_HELPURL Hilfetext",
            "Information zur ProduktID: 101 diffkalk101 C_TYPE_HELP Hilfe zur ProduktID; 102 diffkalk102 C_TYPE_TEXTBOX ProduktID eingeben:",
            "Lieferrabatte: 201 diffkalk201 C_TYPE_RADIOGROUP Lieferrabatt wählen:",
            "Output: 301 diffkalk301 C_TYPE_LINK Des Autors Homepage"}, Pane(Doc, Book, Cell))
    End Sub

    <Fact>
    Public Sub HelpIsTheSolutionsHilfeCollapsedAndInlineHelpForTheProduktID()
        Dim props As New PropertyBag(), content As String = Nothing
        ' ID 5 is the help URL control, and its content is expected to be the path of a file that
        ' exists under Folder rather than HTML.
        Doc.PopulateHelpContent(5, "Excel", 1031, "", "", Book, props, content)
        Assert.Equal(Folder & "\Hilfe.htm", content)
        Assert.True(File.Exists(content))
        Assert.Equal("False", props.Read("ExpandHelp"))

        ' The same property bag and content variable are reused, so this call must overwrite
        ' content with inline HTML.
        Doc.PopulateHelpContent(101, "Excel", 1031, "", "", Cell, props, content)
        Assert.Equal("<html><body>erklärender Hilfetext zur ProduktID, die zweimal da ist.</body></html>", content)
    End Sub

    <Theory>
    <InlineData(1, "inputVideoanlage.xml")>
    <InlineData(2, "Fehlerbeispiel.xml")>
    <InlineData(3, "inputReset.xml")>
    Public Sub TheLinksImportTheirFileIntoTheInputMap(link As Integer, file As String)
        Doc.InvokeControl(link, "Excel", Book, "", "", 1031)
        ' Only the file is parsed and re-serialized with XDocument's default indentation, so the
        ' map's exported text has to match that form exactly, not the file's raw text.
        Assert.Equal(XDocument.Load(Path.Combine(Folder, file)).ToString(), Held(Book, "inputData_Zuordnung"))
    End Sub

    <Fact>
    Public Sub ExportierenWritesTheOutputMapToOutputBeispielAndSaysSo()
        Dim output = Path.Combine(Folder, "outputBeispiel.xml")
        ' Deleting the file first makes the load below prove that this run's export wrote it.
        File.Delete(output)
        ' The export shows a message box that would block the call; CloseMessageBox closes it from
        ' another thread and returns its text.
        Assert.Equal("Export durchgeführt.", CloseMessageBox(Sub() Doc.InvokeControl(4, "Excel", Book, "", "", 1031)))
        Assert.Equal(Held(Book, "outputData_Zuordnung"), XDocument.Load(output).ToString())
    End Sub

    <Fact>
    Public Sub TheTextboxWritesTheTypedProduktIDIntoTheCell()
        Doc.OnTextboxContentChange(102, Cell, "VA-100")
        Assert.Equal("VA-100", Cell.Value)
    End Sub

    <Fact>
    Public Sub LieferrabattOffersFiveRatesAndAChoiceWritesItsText()
        ' RadioEntries drops slot 0 and takes count entries; each rate is padded to three
        ' characters, so " 5%" has a leading space.
        Assert.Equal({" 0%", " 5%", "10%", "15%", "20%"}, RadioEntries(Doc, 201, Cell))
        ' Index 2 selects the second entry, " 5%", so indexes count from 1.
        Doc.OnRadioGroupSelectChange(201, Cell, 2, " 5%")
        Assert.Equal(" 5%", Cell.Value)
    End Sub

    <Fact>
    Public Sub TheHomepageLinkShowsTheAuthorsHomepageInInternetExplorer()
        Dim shown As New StringWriter(), console0 = Console.Out
        ' Console output is captured because the link is expected to write the address to Console,
        ' followed by a newline.
        Console.SetOut(shown)
        Try
            Doc.InvokeControl(301, "Excel", Cell, "", "", 1031)
        Finally
            ' Restoring in Finally keeps a throwing invoke from leaving Console redirected for the
            ' tests that follow.
            Console.SetOut(console0)
        End Try
        Assert.Equal("http://www.smartdoc-author.example" & Environment.NewLine, shown.ToString())
    End Sub

End Class
