Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.SmartTag

' Tests share Console and the message boxes that they close, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    Private Const DefaultType = "http://schemas.microsoft.com/office/smartdocuments/2003#default"

    Function Entries(box As CommandBarComboBox) As String()
        Return Enumerable.Range(1, box.ListCount).Select(Function(i) box.List(i)).ToArray()
    End Function

    ''' <summary>
    ''' Runs action, which shows a message box and waits; closes that box from another thread and
    ''' gives its text, or Nothing when no box showed within ten seconds.
    ''' </summary>
    Function CloseMessageBox(action As Action) As String
        Dim text As String = Nothing
        Dim closer As New Thread(
            Sub()
                For waited = 1 To 200
                    If Application.OpenForms.Count > 0 Then Exit For
                    Thread.Sleep(50)
                Next
                If Application.OpenForms.Count = 0 Then Return
                Dim box = Application.OpenForms(0)
                ' Mono's message box keeps its text in the field msgbox_text.
                box.Invoke(Sub()
                               text = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
                               box.Close()
                           End Sub)
            End Sub)
        closer.Start()
        action()
        closer.Join()
        Return text
    End Function

    ''' <summary>
    ''' The task pane, a line for each XML type: its caption, then each control's ID, name, type and
    ''' caption. A control of the default type has the workbook as its target, any other the cell.
    ''' </summary>
    Function Pane(doc As ISmartDocument, book As Object, cell As Object) As String()
        Return Enumerable.Range(1, doc.SmartDocXmlTypeCount).Select(
            Function(typeId)
                Dim typeName = doc.SmartDocXmlTypeName(typeId)
                Dim target = If(typeName = DefaultType, book, cell)
                Return doc.SmartDocXmlTypeCaption(typeId, 1031) & ": " & String.Join("; ", Enumerable.Range(1, doc.ControlCount(typeName)).Select(
                    Function(index)
                        Dim id = doc.ControlID(typeName, index)
                        Return $"{id} {doc.ControlNameFromID(id)} {doc.ControlTypeFromID(id, "Excel", 1031)} {doc.ControlCaptionFromID(id, "Excel", 1031, "", "", target)}"
                    End Function))
            End Function).ToArray()
    End Function

    Function RadioEntries(doc As ISmartDocument, id As Integer, cell As Object) As String()
        Dim list As Array = New String(20) {}, count = 0, selected = 0
        doc.PopulateRadioGroup(id, "Excel", 1031, "", "", cell, New PropertyBag(), list, count, selected)
        Return list.Cast(Of String).Skip(1).Take(count).ToArray()
    End Function

    ''' <summary>The data that the workbook's map holds.</summary>
    Function Held(book As Microsoft.Office.Interop.Excel.Workbook, map As String) As String
        Dim data As String = Nothing
        book.XmlMaps(map).ExportXml(data)
        Return data
    End Function

End Module
