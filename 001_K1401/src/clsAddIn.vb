' Excel COM add-in that adds a bottom command bar with a button and a dropdown. The button creates
' a workbook flagged with a True Boolean custom property "xlRezepte", and the dropdown lists the
' open flagged workbooks and activates the one chosen. OnConnection must run first, since it sets
' applicationObject and creates the controls that FillComboBox and every handler use. FillComboBox
' rebuilds the list after the button click and on the new-workbook, activate and deactivate
' events. OnDisconnection removes the bar.
Imports System.Runtime.InteropServices
Imports Extensibility
Imports Office = Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel

<GuidAttribute("5F91E7B9-1FC0-44EE-835C-1CAE4E8BD0C7"), ProgIdAttribute("K14_01.AddIn")> _
Public Class clsAddIn : Implements Extensibility.IDTExtensibility2

    Dim WithEvents applicationObject As Excel.Application
    Dim WithEvents cbbNew As Office.CommandBarButton
    Dim WithEvents cbcAct As Office.CommandBarComboBox
    Dim cb As Office.CommandBar


    Public Sub OnBeginShutdown(ByRef custom As System.Array) _
      Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) _
      Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) _
      Implements Extensibility.IDTExtensibility2.OnStartupComplete
    End Sub

    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, _
                               ByRef custom As System.Array) _
      Implements Extensibility.IDTExtensibility2.OnDisconnection
        ' Errors are swallowed, including the case where cb was never set.
        Try
            cb.Delete()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub OnConnection(ByVal application As Object, _
                            ByVal connectMode As Extensibility.ext_ConnectMode, _
                            ByVal addInInst As Object, ByRef custom As System.Array) _
      Implements Extensibility.IDTExtensibility2.OnConnection
        applicationObject = CType(application, Excel.Application)


        Try
            ' Item throws when no bar named "K14_01" exists, so the Catch creates one, marked
            ' temporary by the final True.
            cb = applicationObject.CommandBars.Item("K14_01")
        Catch ex As Exception
            cb = applicationObject.CommandBars.Add("K14_01", Office.MsoBarPosition.msoBarBottom, , True)

        End Try
        ' Clears controls left from an earlier connection; index 1 is always deleted because the
        ' rest shift down.
        While cb.Controls.Count > 0
            cb.Controls(1).Delete()
        End While

        cbbNew = cb.Controls.Add(Office.MsoControlType.msoControlButton, , , , True)
        cbbNew.Style = Office.MsoButtonStyle.msoButtonIcon
        cbbNew.FaceId = 18

        cbcAct = cb.Controls.Add(Office.MsoControlType.msoControlDropdown, , , , True)


        cb.Protection = Office.MsoBarProtection.msoBarNoCustomize
        cb.Visible = True

        FillComboBox()

    End Sub

    Sub FillComboBox()

        Dim index As Int32
        Dim gefunden As Boolean
        Dim active As Int32
        Dim activeString As String
        Dim wb As Excel.Workbook


        cbcAct.Clear()

        For Each wb In applicationObject.Workbooks
            Try
                ' Workbooks without the property throw here, leaving gefunden False; it is reset
                ' after each add so the next workbook starts unflagged.
                gefunden = wb.CustomDocumentProperties("xlRezepte").value()
            Catch ex As Exception
            Finally
                If gefunden Then
                    cbcAct.AddItem(wb.Name)
                    gefunden = False
                End If
            End Try
        Next

        ' With no workbook open (at startup) there is no active one to select.
        If applicationObject.ActiveWorkbook IsNot Nothing Then activeString = applicationObject.ActiveWorkbook.Name

        ' List is 1-based; for items "A","B" with "B" active, active becomes 2, while no match
        ' leaves 0.
        For index = 1 To cbcAct.ListCount
            If cbcAct.List(index) = activeString Then active = index
        Next
        cbcAct.ListIndex = active

    End Sub

    Private Sub cbbNew_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles cbbNew.Click


        Dim wbNew As Excel.Workbook = applicationObject.Workbooks.Add
        ' Adds the flag FillComboBox looks for: not linked to content, Boolean type, value True.
        wbNew.CustomDocumentProperties.add("xlRezepte", False, Office.MsoDocProperties.msoPropertyTypeBoolean, True)


        Dim wsTemp As Excel.Worksheet = wbNew.Worksheets(1)
        ' Writes the creation time into A1, then widens the column to fit it.
        wsTemp.Range("A1").Value = Now()
        wsTemp.UsedRange.Columns.AutoFit()
        FillComboBox()

    End Sub

    Private Sub applicationObject_NewWorkbook(ByVal Wb As Excel.Workbook) Handles applicationObject.NewWorkbook
        FillComboBox()
    End Sub


    ''' <summary>
    ''' Deactivation also fires when a workbook closes, so a closed workbook drops out of the list.
    ''' </summary>
    Private Sub applicationObject_WorkbookDeactivate(ByVal Wb As Excel.Workbook) Handles applicationObject.WorkbookDeactivate
        FillComboBox()
    End Sub

    Private Sub applicationObject_WorkbookActivate(ByVal Wb As Excel.Workbook) Handles applicationObject.WorkbookActivate
        FillComboBox()
    End Sub

    Private Sub cbcAct_Change(ByVal Ctrl As Microsoft.Office.Core.CommandBarComboBox) Handles cbcAct.Change

        ' Activates the workbook by its listed name; the activation events that follow rebuild the
        ' list.
        applicationObject.Workbooks.Item(cbcAct.List(cbcAct.ListIndex)).Activate()

    End Sub

End Class
