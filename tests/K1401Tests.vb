Imports Extensibility
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

''' <summary>
''' Tests a COM add-in, created by its ProgID and connected to a new Excel instance through
''' IDTExtensibility2. On connection it is expected to build the command bar K14_01 with a button
''' first and a dropdown second. The dropdown lists only the workbooks whose custom property
''' xlRezepte is True. The button adds a workbook, and choosing an entry activates that workbook.
''' Activating a workbook moves the selection to it, and disconnecting deletes the bar. Each test
''' first sets up the workbooks and then calls Connect, because the list reflects what is open at
''' connection time.
''' </summary>
Public Class K1401Tests
    Private ReadOnly App As New Excel.Application()
    Private ReadOnly AddIn As IDTExtensibility2 = CreateObject("K14_01.AddIn")

    Private Sub Connect()
        AddIn.OnConnection(App, ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
    End Sub

    Private Function Button() As CommandBarButton
        ' Controls are indexed from 1, so index 1 is the button and index 2 the dropdown.
        Return App.CommandBars("K14_01").Controls(1)
    End Function

    Private Function List() As CommandBarComboBox
        Return App.CommandBars("K14_01").Controls(2)
    End Function

    <Fact>
    Public Sub ConnectListsOnlyTheTaggedWorkbooksWithTheActiveOneSelected()
        Dim tagged = App.Workbooks.Add()
        ' One workbook is tagged True, one has no property, and one is tagged False; only the
        ' first is expected in the list.
        tagged.CustomDocumentProperties.Add("xlRezepte", False, MsoDocProperties.msoPropertyTypeBoolean, True)
        App.Workbooks.Add()
        App.Workbooks.Add().CustomDocumentProperties.Add("xlRezepte", False, MsoDocProperties.msoPropertyTypeBoolean, False)
        tagged.Activate()
        Connect()

        Dim bar = App.CommandBars("K14_01")
        Assert.Equal(MsoBarPosition.msoBarBottom, bar.Position)
        Assert.Equal(MsoBarProtection.msoBarNoCustomize, bar.Protection)
        Assert.True(bar.Visible)
        Assert.Equal(MsoButtonStyle.msoButtonIcon, Button().Style)
        Assert.Equal(18, Button().FaceId)
        Assert.Equal(MsoControlType.msoControlDropdown, List().Type)
        Assert.Equal({tagged.Name}, Entries(List()))
        ' ListIndex counts from 1, so 1 is the first and only entry, the active tagged workbook.
        Assert.Equal(1, List().ListIndex)
    End Sub

    <Fact>
    Public Sub ConnectWithNoWorkbookOpenLeavesTheListEmptyUntilTheButtonAddsOne()
        Connect()
        Assert.Empty(Entries(List()))

        Button().Execute()
        ' The button's new workbook takes the first default name and is listed and selected.
        Assert.Equal({"Mappe1"}, Entries(List()))
        Assert.Equal(1, List().ListIndex)
    End Sub

    <Fact>
    Public Sub TheButtonAddsTaggedWorkbooksAndSelectsTheNewest()
        App.Workbooks.Add()
        Connect()
        Button().Execute()
        Button().Execute()

        ' The untagged workbook added before Connect takes Mappe1 and stays unlisted; the two
        ' button presses create Mappe2 and Mappe3.
        Assert.Equal({"Mappe2", "Mappe3"}, Entries(List()))
        Assert.Equal("Mappe3", App.ActiveWorkbook.Name)
        Assert.Equal(2, List().ListIndex)
        ' A new workbook is expected to get a date value in A1 of its first sheet.
        Assert.IsType(Of Date)(App.ActiveWorkbook.Worksheets(1).Range("A1").Value)
    End Sub

    <Fact>
    Public Sub ChoosingAnEntryActivatesThatWorkbookAndTheSelectionFollows()
        App.Workbooks.Add()
        Connect()
        Button().Execute()
        Button().Execute()

        List().ListIndex = 1
        ' Setting ListIndex alone does nothing; Execute is what makes the add-in act on the
        ' choice.
        List().Execute()
        Assert.Equal("Mappe2", App.ActiveWorkbook.Name)

        ' This activation happens outside the bar, so the selection following it shows that the
        ' add-in reacts to workbook activation.
        App.Workbooks("Mappe3").Activate()
        Assert.Equal(2, List().ListIndex)
    End Sub

    <Fact>
    Public Sub DisconnectDeletesTheBarAndAMissingBarIsNoError()
        App.Workbooks.Add()
        Connect()
        AddIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
        Assert.Throws(Of InvalidOperationException)(Function() App.CommandBars("K14_01"))

        ' A second disconnect finds no bar and must not throw.
        AddIn.OnDisconnection(ext_DisconnectMode.ext_dm_HostShutdown, Nothing)
    End Sub

    <Fact>
    Public Sub ConnectReusesAndEmptiesAnExistingBar()
        App.Workbooks.Add()
        ' The pre-existing bar holds three controls; Connect is expected to keep this same object
        ' and leave exactly its two own controls.
        Dim bar = App.CommandBars.Add("K14_01")
        bar.Controls.Add()
        bar.Controls.Add()
        bar.Controls.Add()
        Connect()

        Assert.Same(bar, App.CommandBars("K14_01"))
        Assert.Equal(2, bar.Controls.Count)
        Assert.Equal(MsoControlType.msoControlDropdown, List().Type)
    End Sub

End Class
