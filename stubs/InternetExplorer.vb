' Stand-in for Internet Explorer's automation object: CreateObject("InternetExplorer.Application")
' finds it by its ProgId. It opens no window; once visible, it prints the address that it shows.
Namespace SHDocVw

    <Runtime.InteropServices.ProgId("InternetExplorer.Application")>
    Public Class InternetExplorer
        Private Address As String
        Private Shown As Boolean

        Public Sub Navigate2(URL As Object)
            Address = CStr(URL)
            If Shown Then Console.WriteLine(Address)
        End Sub

        Public Property Visible As Boolean
            Get
                Return Shown
            End Get
            Set(value As Boolean)
                Shown = value
                If Shown Then Console.WriteLine(Address)
            End Set
        End Property
    End Class

End Namespace
