''' <summary>The page's jobs, driven over HTTP as a browser does, each on rows that the test puts into the database.</summary>
Public Class PageTests

    ''' <summary>
    ''' A fixed hour makes the rendered time "10:00:00 AM" predictable; Yesterday and today both lie
    ''' in the default range of two days ago to today.
    ''' </summary>
    Private Shared ReadOnly TenOClockToday As Date = Date.Today.AddHours(10)
    Private Shared ReadOnly Yesterday As Date = Date.Today.AddDays(-1)

    ''' <summary>
    ''' Returns 0 before the log exists; tests compare lengths before and after a search to see
    ''' whether anything was written.
    ''' </summary>
    Private Shared Function LogLength() As Long
        Return If(File.Exists(LogFile), New FileInfo(LogFile).Length, 0)
    End Function

    <Fact>
    Public Sub OpeningWithoutSignInGoesToTheSignInAndBack()
        ' Opening without a session redirects to /SignIn.aspx with a ReturnUrl; signing in follows
        ' the redirect back to the same query.
        Dim page As New Site()
        page.Open("?Module=OP")
        Assert.Equal("/SignIn.aspx", page.Address.AbsolutePath)
        page.SignIn(NewUser(), Hospital)
        Assert.Equal(Site.PagePath & "?Module=OP", page.Address.PathAndQuery)
        Assert.Contains("id=""btnPatientSearch""", page.Html)
    End Sub

    <Fact>
    Public Sub OpeningSetsTheDatesAndFocusAndSearchesByItself()
        Dim page = Site.SignedIn(NewUser(), "?Module=OP")
        Assert.Equal(Site.TwoDaysAgo, page.Value("txtFrom"))
        Assert.Equal(Site.Today, page.Value("txtTo"))
        Assert.Contains("WebForm_AutoFocus('txtPatientID')", page.Html)
        Assert.Contains("$('#btnPatientSearch').click();", page.Html)
        Assert.Contains("dateload();", page.Html)
    End Sub

    <Fact>
    Public Sub SearchListsTheRequestsThatAreNotCancelledApprovedOrNot()
        ' Only the cancelled request should be dropped; the results are ordered by RFD_DATE, so
        ' yesterday's pending row comes before today's approved row.
        Dim user = NewUser(), patient = NewPatient("Asha Verma")
        AddRequest(patient, user, Yesterday, remarks:="Pending one")
        AddRequest(patient, user, TenOClockToday, approved:="Y", remarks:="Approved one")
        AddRequest(patient, user, Yesterday, cancelled:="Y", remarks:="Cancelled one")
        Dim page = Site.SignedIn(user, "")
        ' An unchanged log length after the search shows that it wrote no exception.
        Dim logBefore = LogLength()
        page.Search(patient)

        ' The Status column is present because NewUser grants CL_PRINT by default.
        Assert.Equal({"Sl#", "Requested Date", "Requested User", "Patient ID", "Patient Name", "IP#", "Remark", "Payment Mode", "Status"}, page.Headers())
        Dim rows = page.Rows()
        Assert.Equal(2, rows.Length)
        Assert.Contains(">Pending one<", rows(0))
        Assert.Contains(">Pending<", rows(0))
        Assert.DoesNotContain("disabled", rows(0))
        Assert.Contains(">" & Site.Today & " 10:00:00 AM<", rows(1))
        For Each cell In {"User " & user, patient, "Asha Verma", "IP7", "Approved one", "Cash", "Approved"}
            Assert.Contains(">" & cell & "<", rows(1))
        Next
        ' An approved request shows its status select disabled with "Y" selected, while the
        ' pending row's select stays enabled.
        Assert.Matches("<select [^>]*disabled=""disabled""", rows(1))
        Assert.Contains("<option selected=""selected"" value=""Y"">", rows(1))
        Assert.Equal(logBefore, LogLength())
    End Sub

    <Fact>
    Public Sub SearchNarrowsByTypedNumberByNameInAnyCaseAndByModule()
        ' A random upper-case suffix makes the name unique, so the lower-case search below finds
        ' only this patient.
        Dim user = NewUser(), name = "Kiran " & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Dim patient = NewPatient(name)
        AddRequest(patient, user, Yesterday, moduleFlag:="OPC_OP", remarks:="Outpatient")
        AddRequest(patient, user, Yesterday, moduleFlag:="OPC_IP", remarks:="Inpatient")

        Dim page = Site.SignedIn(user, "")
        ' A bare number is expanded to the stored form. For TH00123456 the typed "123456" is
        ' padded to 10 - 2 = 8 digits behind the prefix TH, and that full number is written back
        ' into the box.
        page.Search(patient.Substring(Hospital.Length).TrimStart("0"c))
        Assert.Equal(patient, page.Value("txtPatientID"))
        Assert.Equal(2, page.Rows().Length)

        ' Dropping "Kir" searches by part of the name, in lower case.
        page.Search(patientName:=name.Substring(3).ToLower())
        Assert.Equal(2, page.Rows().Length)

        ' Module=IP restricts the list to requests flagged OPC_IP.
        page = Site.SignedIn(user, "?Module=IP")
        page.Search(patient)
        Assert.Contains(">Inpatient<", Assert.Single(page.Rows()))

        ' A typed quote goes back into the box as text of the script.
        page.Search("TH'1")
        Assert.Contains("$('#txtPatientID').val('TH\u00271')", page.Html)
    End Sub

    <Fact>
    Public Sub CancelModeListsTheUsersOwnRequestsOfTheHospitalWithTheirBoxes()
        ' Codes are "U" plus 7 digits, so user & "9" has the own code as a prefix. Only the own
        ' three requests in the test hospital may appear, not the other user's, the longer code's
        ' or hospital TX's.
        Dim user = NewUser(), patient = NewPatient("Meera Nair")
        AddRequest(patient, user, Yesterday, remarks:="Open")
        AddRequest(patient, user, Yesterday.AddHours(1), approved:="Y", remarks:="Approved")
        AddRequest(patient, user, Yesterday.AddHours(2), cancelled:="Y", remarks:="Cancelled")
        AddRequest(patient, NewUser(), Yesterday, remarks:="Another user's")
        Execute("INSERT INTO USERMAST VALUES (@p0, @p0)", user & "9")
        AddRequest(patient, user & "9", Yesterday, remarks:="A longer code's")
        AddRequest(patient, user, Yesterday, hospitalCode:="TX", remarks:="Another hospital's")

        Dim page = Site.SignedIn(user, "?Cancel=S")
        page.Search(patient)
        Assert.Contains("Cancel", page.Headers())
        ' In date order: the open request's box is enabled and unchecked, the approved one's is
        ' disabled and unchecked, and the cancelled one's is checked and disabled.
        Dim boxes = page.Rows().Select(Function(row) Regex.Match(row, "<input [^>]*chkcancel[^>]*>").Value).ToArray()
        Assert.Equal(3, boxes.Length)
        Assert.DoesNotContain("checked", boxes(0))
        Assert.DoesNotContain("disabled", boxes(0))
        Assert.DoesNotContain("checked", boxes(1))
        Assert.Contains("disabled=""disabled""", boxes(1))
        Assert.Contains("checked=""checked""", boxes(2))
        Assert.Contains("disabled=""disabled""", boxes(2))

        ' A typed quote is also escaped in cancel mode.
        page.Search("TH'1")
        Assert.Contains("$('#txtPatientID').val('TH\u00271')", page.Html)
    End Sub

    <Fact>
    Public Sub CancelModeFromPharmacyBillingListsThatBillTypeOnly()
        Dim user = NewUser(), patient = NewPatient("Farah Khan")
        AddRequest(patient, user, Yesterday, billType:="PH", remarks:="Pharmacy bill")
        AddRequest(patient, user, Yesterday, remarks:="Other bill")
        ' With callingfrom=PB and billType=PH, only requests of bill type PH are listed; the
        ' request with an empty bill type is left out.
        Dim page = Site.SignedIn(user, "?Cancel=S&callingfrom=PB&billType=PH")
        page.Search(patient)
        Assert.Contains(">Pharmacy bill<", Assert.Single(page.Rows()))
    End Sub

    <Fact>
    Public Sub FromLaterThanToIsRefusedWithoutASearch()
        Dim page = Site.SignedIn(NewUser(), "")
        ' The search is refused before it runs, so neither the "No details found" warning nor any
        ' rows appear.
        page.Search(fromDate:=Site.Today, toDate:=Site.TwoDaysAgo)
        Assert.Contains("ShowError('Info','From date cannot be greater than to date')", page.Html)
        Assert.DoesNotContain("No details found", page.Html)
        Assert.Empty(page.Rows())
    End Sub

    <Fact>
    Public Sub NothingFoundWarnsWithAnEmptyGrid()
        Dim page = Site.SignedIn(NewUser(), "")
        ' A new patient has no requests, which gives the warning case.
        page.Search(NewPatient("Nobody Refunded"))
        Assert.Contains("ShowError('Warning','No details found in given criteria')", page.Html)
        Assert.Empty(page.Rows())
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheFormAndTheGrid()
        Dim user = NewUser(), patient = NewPatient("Leela Das")
        AddRequest(patient, user, Yesterday)
        Dim page = Site.SignedIn(user, "")
        ' After a search over the last nine days, Clear must restore the default dates and empty
        ' the boxes and the grid.
        page.Search(patient, "Leela", Date.Today.AddDays(-9).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), Site.Today)
        Assert.Single(page.Rows())
        page.PostBack("btnCancel")
        Assert.Equal("", page.Value("txtPatientID"))
        Assert.Equal("", page.Value("txtPatientName"))
        Assert.Equal(Site.TwoDaysAgo, page.Value("txtFrom"))
        Assert.Equal(Site.Today, page.Value("txtTo"))
        Assert.Empty(page.Rows())
    End Sub

    <Fact>
    Public Sub StatusColumnIsShownOnlyWithThePrintRight()
        ' Without CL_PRINT the grid ends at Payment Mode. A second user who holds the right sees
        ' Status on the same patient's request.
        Dim user = NewUser(canPrint:=False), patient = NewPatient("Ravi Rao")
        AddRequest(patient, user, Yesterday)
        Dim page = Site.SignedIn(user, "")
        page.Search(patient)
        Assert.Equal("Payment Mode", page.Headers().Last())
        Assert.DoesNotContain("Pending", Assert.Single(page.Rows()))

        page = Site.SignedIn(NewUser(), "")
        page.Search(patient)
        Assert.Equal("Status", page.Headers().Last())
        Assert.Contains(">Pending<", Assert.Single(page.Rows()))
    End Sub

    <Fact>
    Public Sub AnExceptionIsWrittenToTheLog()
        ' A hospital that has no settings: the search fails where it reads them.
        Dim page = Site.SignedIn(NewUser(), "", hospitalCode:="NO")
        ' File length in bytes is used as a character offset, which holds while the log holds
        ' single-byte text.
        Dim logBefore = LogLength()
        page.Search()
        Dim written = File.ReadAllText(LogFile).Substring(CInt(logBefore))
        ' The message the page logs names the method where the exception was caught.
        Assert.Contains("Method : GetRefundApprovalProcedures , Exception: ", written)
        Assert.Contains("System.IndexOutOfRangeException", written)
    End Sub

End Class
