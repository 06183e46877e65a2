Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Imports Xunit

Public Class K1401Tests

    <Fact>
    Public Sub Probe()
        Dim app As New Excel.Application()
        app.Workbooks.Add()
        Dim addIn As Extensibility.IDTExtensibility2 = CreateObject("K14_01.AddIn")
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, Nothing, Nothing)
        Assert.Equal(2, app.CommandBars("K14_01").Controls.Count)
    End Sub

End Class
