''' <summary>
''' Creates the activity's licence object. Callers check its Status and dispose it.
''' </summary>
Public NotInheritable Class ActivityLicense
    Public Shared Function CreateLicense() As LogicNP.CryptoLicensing.CryptoLicense
        Return New LogicNP.CryptoLicensing.CryptoLicense()
    End Function
End Class
