Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>Patients.</summary>
    Public Class PatientBLL

        ''' <summary>Turns what a user typed into the stored patient number: a bare number gets the hospital's prefix
        ''' and zero padding; anything else comes back in upper case.</summary>
        Public Function PatientNumberConvert(ByVal patientNumber As String) As String
            If patientNumber <> "" AndAlso patientNumber.All(AddressOf Char.IsDigit) Then
                Dim settings As HospitalSettingsDto = New SettingsBLL().GetHospitalSettings()
                Return settings.PatientPrefix & patientNumber.PadLeft(settings.PatientNumberLength - settings.PatientPrefix.Length, "0"c)
            End If
            Return patientNumber.ToUpper()
        End Function

    End Class

End Namespace
