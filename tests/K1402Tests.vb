Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

''' <summary>
''' Tests the workbook code-behind class directly, with no COM, by opening K14_02.xls with chosen
''' sheet names and running its startup code. That code is expected to build the bar K14_02 with an
''' "Ordnen" button first and a dropdown of the worksheets second. It keeps the dropdown in step
''' with sorting, activation and new sheets, refuses chart sheets, and enables the bar only while
''' this workbook is active. Book is set only by Open, so every test calls Open first.
''' </summary>
Public Class K1402Tests
    Private ReadOnly App As New Excel.Application()
    Private ReadOnly Code As New K14_02.OfficeCodeBehind()
    Private Book As Excel.Workbook

    Private Sub Open(ParamArray sheetNames As String())
        ' The callback runs _Startup with the opened workbook, so the bar exists by the time the
        ' test queries it.
        Book = App.Workbooks.Open("K14_02.xls", sheetNames, Sub(wb) Code._Startup(App, wb))
    End Sub

    Private Function Bar() As CommandBar
        Return App.CommandBars("K14_02")
    End Function

    Private Function List() As CommandBarComboBox
        Return Bar().Controls(2)
    End Function

    <Fact>
    Public Sub OpenListsTheWorksheetsWithTheActiveOneSelected()
        Open("C", "A", "B")

        Assert.True(Bar().Visible)
        Assert.Equal("Ordnen", Bar().Controls(1).Caption)
        ' Sheets are listed in workbook order, not sorted, and the first sheet is the active one.
        Assert.Equal({"C", "A", "B"}, Entries(List()))
        Assert.Equal(1, List().ListIndex)
    End Sub

    <Fact>
    Public Sub OrdnenSortsTheWorksheetsByNameAndActivatesTheFirst()
        Open("C", "A", "B")
        Bar().Controls(1).Execute()

        Assert.Equal({"A", "B", "C"}, Book.Worksheets.Cast(Of Excel.Worksheet).Select(Function(s) s.Name))
        Assert.Equal("A", Book.ActiveSheet.Name)
        Assert.Equal({"A", "B", "C"}, Entries(List()))
        Assert.Equal(1, List().ListIndex)
    End Sub

    <Fact>
    Public Sub OrdnenRefreshesTheListWhenTheFirstSheetIsAlreadyActive()
        ' A is already first and active, so sorting causes no activation change; the list must
        ' still be refreshed to the new order.
        Open("A", "C", "B")
        Bar().Controls(1).Execute()

        Assert.Equal({"A", "B", "C"}, Entries(List()))
    End Sub

    <Fact>
    Public Sub ChoosingAnEntryActivatesThatSheetAndTheSelectionFollows()
        Open("C", "A", "B")
        ' Entry 3 of C, A, B is B.
        List().ListIndex = 3
        List().Execute()
        Assert.Equal("B", Book.ActiveSheet.Name)

        Book.Worksheets("A").Activate()
        ' A is the second entry in the unsorted order C, A, B.
        Assert.Equal(2, List().ListIndex)
    End Sub

    <Fact>
    Public Sub ANewWorksheetIsListedAndANewChartSheetIsRefused()
        Open("A")
        Book.Worksheets.Add()
        ' The added sheet takes the next default name and is expected to appear in the list.
        Assert.Equal({"A", "Tabelle2"}, Entries(List()))

        ' Adding a chart sheet is expected to show this message and remove the chart again,
        ' leaving the list unchanged.
        Assert.Equal("Nur Arbeitsblätter erlaubt", CloseMessageBox(Sub() Book.Charts.Add()))
        Assert.Equal(0, Book.Charts.Count)
        Assert.Equal({"A", "Tabelle2"}, Entries(List()))
    End Sub

    <Fact>
    Public Sub TheBarIsEnabledOnlyWhileThisWorkbooksWindowIsActive()
        Open("A")
        ' The new workbook becomes active, which is expected to disable the bar.
        App.Workbooks.Add()
        Assert.False(Bar().Enabled)

        Book.Activate()
        Assert.True(Bar().Enabled)
    End Sub

    <Fact>
    Public Sub CloseDeletesTheBarAndTheWorkbookCloses()
        Open("A")
        Book.Close()
        ' _Shutdown runs after Close and is expected to delete the bar.
        Code._Shutdown()

        Assert.Throws(Of InvalidOperationException)(Function() App.CommandBars("K14_02"))
        Assert.Empty(App.Workbooks)
    End Sub

    <Fact>
    Public Sub FindControlGivesTheNamedControlOnTheActiveOrTheGivenSheet()
        Open("A", "B")
        Dim onA As New Object(), onB As New Object()
        Book.Worksheets("A").OLEObjects.Add("Knopf", onA)
        Book.Worksheets("B").OLEObjects.Add("Knopf", onB)

        ' Without a sheet argument the lookup uses the active sheet, which is A after Open.
        Assert.Same(onA, Code.FindControl("Knopf"))
        Assert.Same(onB, Code.FindControl("Knopf", Book.Worksheets("B")))
        ' A name with no control gives Nothing rather than an error.
        Assert.Null(Code.FindControl("Fehlt"))
    End Sub

End Class
