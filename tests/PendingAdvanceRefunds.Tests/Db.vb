''' <summary>The site's database, as src/Web.config names it; the tests put their own rows into it, in a test hospital.</summary>
Public Module Db

    Public Const Hospital As String = "TH"
    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../../.."))
    Public ReadOnly LogFile As String = Path.Combine(Root, "src/App_Data/Error.log")
    Private ReadOnly ConnectionString As String = XDocument.Load(Path.Combine(Root, "src/Web.config")).Descendants("connectionStrings").Elements("add").First().Attribute("connectionString").Value

    Sub New()
        ' Patient numbers of the test hospital: TH and 8 digits.
        Execute("INSERT INTO HOSPITALSETTINGS VALUES (@p0, @p0, 10) ON CONFLICT DO NOTHING", Hospital)
    End Sub

    Public Sub Execute(sql As String, ParamArray values() As Object)
        Using connection As New NpgsqlConnection(ConnectionString), command As New NpgsqlCommand(sql, connection)
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            connection.Open()
            command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>A new patient of the test hospital; returns its number.</summary>
    Public Function NewPatient(name As String) As String
        Dim number = Hospital & Random.Shared.Next(10000000, 100000000)
        Execute("INSERT INTO PATIENT VALUES (@p0, @p1)", number, name)
        Return number
    End Function

    ''' <summary>A new user (codes of one length, so that no code holds another), with or without the menu entry CL_PRINT.</summary>
    Public Function NewUser(Optional canPrint As Boolean = True) As String
        Dim code = "U" & Random.Shared.Next(1000000, 10000000)
        Execute("INSERT INTO USERMAST VALUES (@p0, @p1)", code, "User " & code)
        If canPrint Then Execute("INSERT INTO USERMENU VALUES (@p0, @p1, 'CL', 'CL_PRINT')", Hospital, code)
        Return code
    End Function

    Public Sub AddRequest(patient As String, user As String, requested As Date, Optional approved As String = "N", Optional cancelled As String = "N",
                          Optional moduleFlag As String = "OPC_OP", Optional billType As String = "", Optional hospitalCode As String = Hospital, Optional remarks As String = "Advance")
        Execute("INSERT INTO REFUNDREQMAST (RFD_DATE, MH_CODE, PT_NO, US_CODE, IP_NO, RFC_REMARKS, REFPAYMODE, RFC_APPROVED, RFC_CANCEL, RFC_BILLTYPE, " & moduleFlag &
                ") VALUES (@p0, @p1, @p2, @p3, 'IP7', @p4, 'Cash', @p5, @p6, @p7, 'Y')", requested, hospitalCode, patient, user, remarks, approved, cancelled, billType)
    End Sub

End Module
