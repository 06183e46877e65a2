Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel

Public Class OfficeCodeBehind
    Friend WithEvents ThisWorkbook As Excel.Workbook
	Friend WithEvents ThisApplication As Excel.Application
	Friend cb As Microsoft.Office.Core.CommandBar
	Friend WithEvents cbb As Microsoft.Office.Core.CommandBarButton
	Friend WithEvents cbp As Microsoft.Office.Core.CommandBarComboBox
	
	Public Sub _Startup(ByVal application As Object, ByVal workbook As Object)
		ThisApplication = application
		ThisWorkbook = workbook
	End Sub

	Public Sub _Shutdown()
		ThisApplication = Nothing
		ThisWorkbook = Nothing
	End Sub


	Public Function FindControl(ByVal name As String) As Object
		FindControl = FindControl(name, ThisWorkbook.ActiveSheet)
	End Function
	
	Public Function FindControl(ByVal name As String, ByVal sheet As Excel.Worksheet) As Object
		Try
			Dim oleobj As Excel.OLEObject = sheet.OLEObjects(name)
			FindControl = oleobj.object
		Catch ex As Exception
			FindControl = Nothing
		End Try
	End Function

	
	Private Sub ThisWorkbook_Open() Handles ThisWorkbook.Open
		Try
			' An existing bar with this name is reused; otherwise a temporary one is created.
			cb = ThisApplication.CommandBars("K14_02")
		Catch
			cb = ThisApplication.CommandBars.Add("K14_02", , , True)
		End Try
		cb.Visible = True
		cbb = cb.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
		cbb.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonCaption
		cbb.Caption = "Ordnen"
		cbp = cb.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlComboBox)
		FillComboBox()
	End Sub
	
	Private Sub ThisWorkbook_BeforeClose(ByRef Cancel As Boolean) Handles ThisWorkbook.BeforeClose
		Try
			' Errors are ignored so that closing still goes ahead.
			cb.Delete()
		Catch ex As Exception
		End Try
		Cancel = False
	End Sub

	Private Sub ThisApplication_WindowDeactivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window) Handles ThisApplication.WindowDeactivate
		If Wb Is ThisWorkbook Then cb.Enabled = False
	End Sub

	Private Sub ThisApplication_WindowActivate(ByVal Wb As Excel.Workbook, ByVal Wn As Excel.Window) Handles ThisApplication.WindowActivate
		If Wb Is ThisWorkbook Then cb.Enabled = True Else cb.Enabled = False
	End Sub

	Private Sub ThisWorkbook_SheetActivate(ByVal Sh As Object) Handles ThisWorkbook.SheetActivate
		FillComboBox()
	End Sub

	Private Sub ThisWorkbook_SheetDeactivate(ByVal Sh As Object) Handles ThisWorkbook.SheetDeactivate
		FillComboBox()
	End Sub
	
	Private Sub ThisWorkbook_NewSheet(ByVal Sh As Object) Handles ThisWorkbook.NewSheet
		Try
			' The conversion fails for a sheet that is not a worksheet, and that sheet is deleted.
			' Finally refreshes the list in both cases.
			Dim dummy As Excel.Worksheet = Sh
		Catch ex As Exception
			MsgBox("Nur Arbeitsblätter erlaubt")
			Sh.delete
		Finally
			FillComboBox()
		End Try
	End Sub
    
    Public  Sub FillComboBox()
		cbp.Clear()
		Dim sheet As Excel.Worksheet
		For Each sheet In ThisWorkbook.Worksheets
			cbp.AddItem(sheet.Name)
			' ListIndex is 1-based and counts the worksheets alone, while the sheet Index counts chart
			' sheets too, so the active sheet's entry is selected by its place in this list.
			If sheet Is ThisWorkbook.ActiveSheet Then cbp.ListIndex = cbp.ListCount
		Next sheet
    End Sub
    
    Private Sub cbp_Change(ByVal Ctrl As Microsoft.Office.Core.CommandBarComboBox) Handles cbp.Change
		' The 1-based ListIndex picks the worksheet at the same position; typed text that is no
		' entry leaves it 0 and picks none.
		If cbp.ListIndex > 0 Then ThisWorkbook.Worksheets(cbp.ListIndex).activate
	End Sub

	Private Sub cbb_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles cbb.Click
		Dim i as integer
		Dim n As Integer = ThisWorkbook.Worksheets.Count
		Dim names(n - 1) As String
		Dim s As Excel.Worksheet
		For Each s In ThisWorkbook.Worksheets
			' Index counts chart sheets too, so the worksheets are counted here, the first in slot 0.
			names(i) = s.name
			i += 1
		Next s
		Array.Sort(names)
		' Each sorted name is moved after the current last sheet, so after n moves the order is
		' sorted. For example, C,A,B becomes C,B,A, then C,A,B, then A,B,C.
		For i = 1 to n
			ThisWorkbook.Worksheets(names(i - 1)).move(after := ThisWorkbook.Worksheets(n))
		Next i
		ThisWorkbook.Worksheets(1).activate
		' Activating the sheet that is already active raises no event, so the list is refilled here.
		FillComboBox()
	End Sub

End Class
