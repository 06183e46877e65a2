' Stand-in for Excel's object model (Microsoft.Office.Interop.Excel): plain classes that keep their
' state in memory and raise the events that Excel raises. It computes no formulas, draws nothing and
' reads no .xls.
Imports System.Xml.Linq
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public Event NewWorkbook(Wb As Workbook)
        Public Event WorkbookActivate(Wb As Workbook)
        Public Event WorkbookDeactivate(Wb As Workbook)
        Public Event WindowActivate(Wb As Workbook, Wn As Window)
        Public Event WindowDeactivate(Wb As Workbook, Wn As Window)

        Public ReadOnly Property CommandBars As New CommandBars
        Public ReadOnly Property Workbooks As Workbooks
        Friend Active As Workbook

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Active
            End Get
        End Property

        Friend Sub Activate(Wb As Workbook)
            Dim old = Active
            If old Is Wb Then Return
            Active = Wb
            If old IsNot Nothing Then
                RaiseEvent WorkbookDeactivate(old)
                RaiseEvent WindowDeactivate(old, old.Window)
            End If
            RaiseEvent WorkbookActivate(Wb)
            RaiseEvent WindowActivate(Wb, Wb.Window)
        End Sub

        Friend Sub RaiseNewWorkbook(Wb As Workbook)
            RaiseEvent NewWorkbook(Wb)
        End Sub
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly App As Application
        Friend ReadOnly List As New List(Of Workbook)
        Private Created As Integer

        Friend Sub New(App As Application)
            Me.App = App
        End Sub

        ''' <summary>By name or 1-based number; throws when there is none.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then Return List.First(Function(wb) wb.Name = Index)
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function

        ''' <summary>A new workbook with one worksheet, made the active one, then NewWorkbook.</summary>
        Public Function Add() As Workbook
            Created += 1
            Dim wb As New Workbook(App, "Mappe" & Created, {"Tabelle1"})
            List.Add(wb)
            App.Activate(wb)
            App.RaiseNewWorkbook(wb)
            Return wb
        End Function

        ''' <summary>
        ''' Opens a workbook with these worksheets and makes it the active one. Loader plays the part
        ''' of the code-behind's loader: it runs before the workbook's Open event is raised.
        ''' </summary>
        Public Function Open(Filename As String, SheetNames As String(), Loader As Action(Of Workbook)) As Workbook
            Dim wb As New Workbook(App, Filename, SheetNames)
            List.Add(wb)
            App.Activate(wb)
            Loader(wb)
            wb.RaiseOpen()
            Return wb
        End Function
    End Class

    Public Class Window
    End Class

    Public Class Workbook
        Public Event Open()
        Public Event BeforeClose(ByRef Cancel As Boolean)
        Public Event SheetActivate(Sh As Object)
        Public Event SheetDeactivate(Sh As Object)
        Public Event NewSheet(Sh As Object)

        Public ReadOnly Property Application As Application
        Public ReadOnly Property Name As String
        Public ReadOnly Property CustomDocumentProperties As New DocumentProperties
        Public ReadOnly Property XmlMaps As New XmlMaps
        Public ReadOnly Property Worksheets As Sheets
        Public ReadOnly Property Charts As Sheets
        ''' <summary>Worksheets and chart sheets in their order.</summary>
        Friend ReadOnly AllSheets As New List(Of Object)
        Friend ReadOnly Window As New Window
        Private Active As Object

        Friend Sub New(Application As Application, Name As String, SheetNames As String())
            Me.Application = Application
            Me.Name = Name
            Worksheets = New Sheets(Me, GetType(Worksheet))
            Charts = New Sheets(Me, GetType(Chart))
            For Each sheetName In SheetNames
                AllSheets.Add(New Worksheet(Me, sheetName))
            Next
            Active = AllSheets(0)
        End Sub

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return Active
            End Get
        End Property

        Public Sub Activate()
            Application.Activate(Me)
        End Sub

        ''' <summary>Raises BeforeClose and, unless cancelled, removes the workbook.</summary>
        Public Sub Close()
            Dim cancel As Boolean
            RaiseEvent BeforeClose(cancel)
            If cancel Then Return
            Application.Workbooks.List.Remove(Me)
            If Application.Active Is Me Then Application.Active = Application.Workbooks.List.LastOrDefault()
        End Sub

        Friend Sub ActivateSheet(Sheet As Object)
            Dim old = Active
            If old Is Sheet Then Return
            Active = Sheet
            RaiseEvent SheetDeactivate(old)
            RaiseEvent SheetActivate(Sheet)
        End Sub

        Friend Sub RaiseOpen()
            RaiseEvent Open()
        End Sub

        Friend Sub RaiseNewSheet(Sh As Object)
            RaiseEvent NewSheet(Sh)
        End Sub
    End Class

    ''' <summary>A workbook's worksheets, or its chart sheets.</summary>
    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly Book As Workbook
        Private ReadOnly Kind As Type

        Friend Sub New(Book As Workbook, Kind As Type)
            Me.Book = Book
            Me.Kind = Kind
        End Sub

        Private Function Members() As List(Of Object)
            Return Book.AllSheets.FindAll(AddressOf Kind.IsInstanceOfType)
        End Function

        ''' <summary>By name or 1-based number; throws when there is none.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then Return Members().First(Function(sheet) sheet.Name = Index)
                Return Members()(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Members().Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Members().GetEnumerator()
        End Function

        ''' <summary>Appends a new sheet of this kind and raises NewSheet.</summary>
        Public Function Add() As Object
            Dim sheet As Object
            If Kind Is GetType(Chart) Then
                sheet = New Chart(Book, "Diagramm" & (Count + 1))
            Else
                sheet = New Worksheet(Book, "Tabelle" & (Count + 1))
            End If
            Book.AllSheets.Add(sheet)
            Book.RaiseNewSheet(sheet)
            Return sheet
        End Function
    End Class

    Public Class Chart
        Public ReadOnly Property Parent As Workbook
        Public ReadOnly Property Name As String

        Friend Sub New(Parent As Workbook, Name As String)
            Me.Parent = Parent
            Me.Name = Name
        End Sub

        Public Sub Delete()
            Parent.AllSheets.Remove(Me)
        End Sub
    End Class

    Public Class Worksheet
        Public ReadOnly Property Parent As Workbook
        Public Property Name As String
        Public ReadOnly Property OLEObjects As New OLEObjects
        Friend ReadOnly Cells As New List(Of Range)

        Friend Sub New(Parent As Workbook, Name As String)
            Me.Parent = Parent
            Me.Name = Name
        End Sub

        ''' <summary>1-based position among the workbook's sheets.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return Parent.AllSheets.IndexOf(Me) + 1
            End Get
        End Property

        ''' <summary>Raises the workbook's SheetDeactivate, then SheetActivate.</summary>
        Public Sub Activate()
            Parent.ActivateSheet(Me)
        End Sub

        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            If Before Is Me OrElse After Is Me Then Return
            Dim sheets = Parent.AllSheets
            sheets.Remove(Me)
            If After IsNot Nothing Then sheets.Insert(sheets.IndexOf(After) + 1, Me) Else sheets.Insert(sheets.IndexOf(Before), Me)
        End Sub

        ''' <summary>A cell in "A1" notation.</summary>
        Public Function Range(Cell1 As String) As Range
            Dim column = 0, i = 0
            While Char.IsLetter(Cell1(i))
                column = column * 26 + Asc(Char.ToUpperInvariant(Cell1(i))) - Asc("A") + 1
                i += 1
            End While
            Return Cell(CInt(Cell1.Substring(i)), column)
        End Function

        Public ReadOnly Property UsedRange As Range
            Get
                Return Cell(1, 1)
            End Get
        End Property

        Friend Function Cell(Row As Integer, Column As Integer) As Range
            Dim found = Cells.Find(Function(c) c.Row = Row AndAlso c.Column = Column)
            If found Is Nothing Then
                found = New Range(Me, Row, Column)
                Cells.Add(found)
            End If
            Return found
        End Function
    End Class

    ''' <summary>One cell of a worksheet; it moves down with its content when rows are inserted above it.</summary>
    Public Class Range
        Public ReadOnly Property Parent As Worksheet
        Friend Row, Column As Integer
        Public Property Value As Object
        ''' <summary>Kept as text, never computed.</summary>
        Public Property Formula As Object
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Interior As New Interior

        Friend Sub New(Parent As Worksheet, Row As Integer, Column As Integer)
            Me.Parent = Parent
            Me.Row = Row
            Me.Column = Column
        End Sub

        Public ReadOnly Property Offset(Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0) As Range
            Get
                Return Parent.Cell(Row + RowOffset, Column + ColumnOffset)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return Parent.Cell(Row, 1)
            End Get
        End Property

        ''' <summary>Inserts a row here: everything at and below this row moves down one.</summary>
        Public Sub Insert()
            Dim at = Row
            For Each c In Parent.Cells
                If c.Row >= at Then c.Row += 1
            Next
        End Sub

        Public ReadOnly Property Columns As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Nothing is drawn, so there is nothing to fit.</summary>
        Public Sub AutoFit()
        End Sub
    End Class

    Public Class Font
        Public Property Bold As Boolean
    End Class

    Public Class Interior
        Public Property Color As Integer
    End Class

    Public Class OLEObjects
        Private ReadOnly List As New List(Of OLEObject)

        ''' <summary>Throws when there is no object of that name.</summary>
        Default Public ReadOnly Property Item(Index As String) As OLEObject
            Get
                Return List.First(Function(o) o.Name = Index)
            End Get
        End Property

        ''' <summary>For the host: puts a control on the sheet under a name.</summary>
        Public Function Add(Name As String, [Object] As Object) As OLEObject
            Dim o As New OLEObject(Name, [Object])
            List.Add(o)
            Return o
        End Function
    End Class

    Public Class OLEObject
        Public ReadOnly Property Name As String
        Public ReadOnly Property [Object] As Object

        Friend Sub New(Name As String, [Object] As Object)
            Me.Name = Name
            Me.Object = [Object]
        End Sub
    End Class

    Public Class XmlMaps
        Private ReadOnly List As New List(Of XmlMap)

        ''' <summary>Throws when there is no map of that name.</summary>
        Default Public ReadOnly Property Item(Index As String) As XmlMap
            Get
                Return List.First(Function(m) m.Name = Index)
            End Get
        End Property

        ''' <summary>
        ''' For the host: the map that the workbook carries for a schema (its target namespace) and
        ''' root element, named as German Excel names it.
        ''' </summary>
        Public Function Add(Schema As String, RootElementName As String) As XmlMap
            Dim map As New XmlMap(XName.Get(RootElementName, Schema))
            List.Add(map)
            Return map
        End Function
    End Class

    Public Class XmlMap
        Public ReadOnly Property Name As String
        Private ReadOnly Root As XName
        Private Data As XDocument

        Friend Sub New(Root As XName)
            Me.Root = Root
            Name = Root.LocalName & "_Zuordnung"
        End Sub

        ''' <summary>Loads the file and holds its data; throws when it can't, or when it doesn't fit the map.</summary>
        Public Sub Import(Url As String, Optional Overwrite As Boolean = False)
            Dim doc = XDocument.Load(Url)
            If doc.Root.Name <> Root Then Throw New ArgumentException(Url & " does not fit the map " & Name & ".")
            Data = doc
        End Sub

        ''' <summary>Writes what the map holds, an empty root element when it holds nothing.</summary>
        Public Sub Export(Url As String, Optional Overwrite As Boolean = False)
            Held().Save(Url)
        End Sub

        Public Sub ExportXml(ByRef Data As String)
            Data = Held().ToString()
        End Sub

        Private Function Held() As XDocument
            Return If(Data, New XDocument(New XElement(Root)))
        End Function
    End Class

End Namespace
