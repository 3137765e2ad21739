Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>A hospital's settings.</summary>
    Public Class HospitalSettingsDto
        ''' <summary>The prefix of the hospital's patient numbers.</summary>
        Public Property PatientPrefix As String
        ''' <summary>The length of a patient number, prefix included.</summary>
        Public Property PatientNumberLength As Integer
    End Class

End Namespace
