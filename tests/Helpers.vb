Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Core

' Tests share Console and the message boxes that they close, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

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

End Module
