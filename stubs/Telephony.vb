' Stand-in for Microsoft.WindowsMobile.Telephony, the phone's dialler: it writes the number that
' the phone would dial to standard output.
Namespace Microsoft.WindowsMobile.Telephony

    Public Class Phone
        Public Sub Talk(ByVal Numero As String)
            Console.WriteLine("Talk " & Numero)
        End Sub
    End Class

End Namespace
