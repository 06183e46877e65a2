Imports System.IO
Imports Extensibility
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.SmartTag
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Plays Excel's part of loading an add-in: its first argument names the part, which it starts as
''' Excel would; it prints what Excel would then show and shuts the part down as Excel would.
''' </summary>
Module Host
    Private Const DefaultType = "http://schemas.microsoft.com/office/smartdocuments/2003#default"

    Sub Main(args As String())
        Select Case args(0)
            Case "K14_01"
                AddIn()
            Case "K14_02"
                CodeBehind(args.Skip(1).DefaultIfEmpty("Tabelle1").ToArray())
            Case "K14_03"
                SmartTags(String.Join(" ", args.Skip(1)))
            Case "K14_04"
                SmartDocument("K14_04.clsK14_04", "K14_04")
            Case "diffkalk"
                SmartDocument("clsCalcNET.clsCalc", "diffkalk")
        End Select
    End Sub

    ''' <summary>Excel with one workbook loads the COM add-in at startup and unloads it on exit.</summary>
    Sub AddIn()
        Dim app As New Excel.Application()
        app.Workbooks.Add()
        Dim connection As IDTExtensibility2 = CreateObject("K14_01.AddIn")
        connection.OnConnection(app, ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
        PrintBar(app.CommandBars("K14_01"))
        connection.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
    End Sub

    ''' <summary>
    ''' Excel opens a workbook with these worksheets: the loader starts its code-behind, then the
    ''' workbook's Open event builds the bar. Excel then closes it.
    ''' </summary>
    Sub CodeBehind(sheetNames As String())
        Dim app As New Excel.Application()
        Dim code As New K14_02.OfficeCodeBehind()
        Dim book = app.Workbooks.Open("K14_02.xls", sheetNames, Sub(wb) code._Startup(app, wb))
        PrintBar(app.CommandBars("K14_02"))
        book.Close()
        code._Shutdown()
    End Sub

    ''' <summary>
    ''' Excel makes the recognizer and the action by their ProgIds, lets the recognizer look at a
    ''' cell's text and offers the verbs of each tag that it commits.
    ''' </summary>
    Sub SmartTags(text As String)
        Dim recognizer As ISmartTagRecognizer2 = CreateObject("K14_03.SmartTagRecognizer")
        Dim action As Object = CreateObject("K14_03.SmartTagAction")
        Dim verbs As ISmartTagAction = action, verbs2 As ISmartTagAction2 = action
        recognizer.SmartTagInitialize("Excel")
        verbs2.SmartTagInitialize("Excel")
        Dim site As New RecognizerSite()
        recognizer.Recognize2(text, IF_TYPE.IF_TYPE_CELL, 1031, site, "Excel", Nothing)
        For Each tag In site.Committed
            Console.WriteLine($"{tag.Name} ab {tag.Start}, Länge {tag.Length}")
            For index = 1 To verbs.VerbCount(tag.Name)
                Dim id = verbs.VerbID(tag.Name, index)
                Console.WriteLine($"  {id} {verbs2.VerbCaptionFromID2(id, "Excel", 1031, tag.Properties, text, "", Nothing)}")
            Next
        Next
    End Sub

    ''' <summary>
    ''' Excel makes the smart document's class for a workbook attached to its solution, hands it the
    ''' solution folder and builds the task pane from it: each XML type's caption and its controls,
    ''' with their help and radio entries.
    ''' </summary>
    Sub SmartDocument(progId As String, folder As String)
        Dim book As Object = New Excel.Application().Workbooks.Add()
        Dim cell As Object = book.Worksheets(1).Range("B2")
        Dim doc As ISmartDocument = CreateObject(progId)
        doc.SmartDocInitialize("Excel", book, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, folder), "")
        For typeId = 1 To doc.SmartDocXmlTypeCount
            Dim typeName = doc.SmartDocXmlTypeName(typeId)
            Dim target = If(typeName = DefaultType, book, cell)
            Console.WriteLine(doc.SmartDocXmlTypeCaption(typeId, 1031))
            For index = 1 To doc.ControlCount(typeName)
                Dim id = doc.ControlID(typeName, index)
                Dim type = doc.ControlTypeFromID(id, "Excel", 1031)
                Console.WriteLine($"  {id} {type} {doc.ControlCaptionFromID(id, "Excel", 1031, "", "", target)}")
                Dim props As New PropertyBag()
                If type = C_TYPE.C_TYPE_HELP OrElse type = C_TYPE.C_TYPE_HELPURL Then
                    Dim content As String = Nothing
                    doc.PopulateHelpContent(id, "Excel", 1031, "", "", target, props, content)
                    Console.WriteLine($"    {content} (ExpandHelp: {props.Read("ExpandHelp")})")
                ElseIf type = C_TYPE.C_TYPE_RADIOGROUP Then
                    Dim entries As Array = New String(20) {}, count = 0, selected = 0
                    doc.PopulateRadioGroup(id, "Excel", 1031, "", "", target, props, entries, count, selected)
                    For entry = 1 To count
                        Console.WriteLine($"    ( ) {entries(entry)}")
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>The bar's controls; a list's entries with the selected one marked *.</summary>
    Sub PrintBar(bar As CommandBar)
        Console.WriteLine($"Leiste {bar.Name} ({bar.Position}, sichtbar: {bar.Visible})")
        For i = 1 To bar.Controls.Count
            Dim control = bar.Controls(i)
            Console.Write($"  {control.Type} ""{control.Caption}""")
            Dim button = TryCast(control, CommandBarButton)
            If button IsNot Nothing Then Console.WriteLine($" FaceId {button.FaceId}")
            Dim box = TryCast(control, CommandBarComboBox)
            If box Is Nothing Then Continue For
            Console.WriteLine($", {box.ListCount} Einträge")
            For entry = 1 To box.ListCount
                Console.WriteLine($"    {If(entry = box.ListIndex, "*", " ")} {box.List(entry)}")
            Next
        Next
    End Sub

End Module
