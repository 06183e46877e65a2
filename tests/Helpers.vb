Imports Microsoft.Office.Core

' Test runs share one message box closer and Console, so tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers

    Function Entries(box As CommandBarComboBox) As String()
        Return Enumerable.Range(1, box.ListCount).Select(Function(i) box.List(i)).ToArray()
    End Function

End Module
