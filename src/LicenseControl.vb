''' <summary>
''' The License Dialog panel: shows whether the activity is licensed.
''' </summary>
Public Class LicenseControl
    Inherits Laserfiche.UI.EditPanel.EditPanelControlBase

    Public Sub New()
        InitializeComponent()
        Using license As LogicNP.CryptoLicensing.CryptoLicense = ActivityLicense.CreateLicense()
            If license.Status = LogicNP.CryptoLicensing.LicenseStatus.Valid Then
                uxStatusLabel.Text = "This activity is licensed."
            Else
                uxStatusLabel.Text = "This activity is not licensed or the evaluation period is over."
            End If
        End Using
    End Sub

End Class
