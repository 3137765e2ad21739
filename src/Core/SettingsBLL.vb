Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>The settings of the signed-in hospital.</summary>
    Public Class SettingsBLL

        ''' <summary>
        ''' Reads the settings of the hospital held in Session("HoCode"); the upper-case column
        ''' names match because GetDataTable renames every column to upper case.
        ''' </summary>
        Public Function GetHospitalSettings() As HospitalSettingsDto
            ' With no settings row for that hospital, Rows(0) throws IndexOutOfRangeException, and
            ' AnExceptionIsWrittenToTheLog depends on this.
            Dim row As DataRow = GetDataTable("SELECT PTC_PREFIX, PTN_LENGTH FROM HOSPITALSETTINGS WHERE MH_CODE = @HoCode",
                                              "@HoCode", HttpContext.Current.Session("HoCode")).Rows(0)
            Return New HospitalSettingsDto With {.PatientPrefix = CStr(row("PTC_PREFIX")), .PatientNumberLength = CInt(row("PTN_LENGTH"))}
        End Function

    End Class

End Namespace
