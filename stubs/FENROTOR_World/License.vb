' Stand-in for the FENROTOR licence library, which answers from a licence server that is not to be
' had here. It always refuses: every check returns the same refusal text, whatever the options, key,
' setting or date. The checks are Overridable so that only a test may hand in a licence of its own.

Public Class LicenseOptions
    Public AppPath As String
    Public iCode As String
    Public ProductName As String
    Public ProductVersion As Version
    Public AcadAppCOM As Object
    Public SpecialKey As String
    Public TrialLimit As Integer
    Public TrialMode As License.TrialMode
End Class

Public Class License

    Public Enum TrialMode
        Days
    End Enum

    Public Const Refused As String = "Not licensed: the licence server cannot be reached."

    Protected Sub New()
    End Sub

    Public Shared Function NewLicense(options As LicenseOptions, key As String) As License
        Return New License()
    End Function

    Public Overridable Function CheckLicenseOrTrial(showDialog As Boolean, days As Integer, quiet As Boolean) As String
        Return Refused
    End Function

    Public Overridable Function Licensed(showDialog As Boolean, quiet As Boolean, checkOnly As Boolean) As String
        Return Refused
    End Function

    Public Overridable Function EnterActivationKey(key As String, mode As Integer) As String
        Return Refused
    End Function

End Class
