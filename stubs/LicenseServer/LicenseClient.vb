' Stand-in for the licence server (and the client library the program talks to it through).
' Nothing is sent anywhere: every key is refused, so the program stays a trial. See README.md.
Namespace LicenseServer

    ''' <summary>Client of the licence server at an address (a setting that points at this machine).</summary>
    Public Class LicenseClient

        ''' <summary>
        ''' Asks the server at serverAddress to activate the key for the product. Always False; reply
        ''' holds the server's answer.
        ''' </summary>
        Public Shared Function ActivateKey(ByVal serverAddress As String, ByVal productName As String, ByVal licenseKey As String, ByRef reply As String) As Boolean
            reply = "The licence server at " & serverAddress & " refused the key for " & productName & "."
            Return False
        End Function

    End Class

End Namespace
