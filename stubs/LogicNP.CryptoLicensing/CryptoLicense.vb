' Stand-in for the licensing library (LogicNP.CryptoLicensing): a licence object that is never Valid
' on its own. It makes no key and checks none; only a test's own call sets TestStatus.

Namespace LogicNP.CryptoLicensing

    Public Enum LicenseStatus
        NotValidated
        Valid
        Invalid
    End Enum

    Public Class CryptoLicense
        Implements IDisposable

        ''' <summary>
        ''' The status every licence reports. Nothing but a test's own call sets it.
        ''' </summary>
        Public Shared Property TestStatus As LicenseStatus = LicenseStatus.NotValidated

        Public ReadOnly Property Status As LicenseStatus
            Get
                Return TestStatus
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
