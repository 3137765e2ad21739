''' <summary>The page's browser side, in Debian's Chromium (headless) on the running site.</summary>
Public Class BrowserTests

    <Fact>
    Public Sub PageSearchesByItselfPicksDatesShowsMessagesAndCloses()
        ' The request at 10:00 today falls inside the page's default range of two days ago to
        ' today, so the search the page runs by itself finds it.
        Dim user = NewUser(), patient = NewPatient("Browser Patient")
        AddRequest(patient, user, Date.Today.AddHours(10))
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        ' A fresh temporary profile and these switches let each headless run start clean, with no
        ' background network traffic.
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--user-data-dir=" & Directory.CreateTempSubdirectory().FullName)
        Using driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            Dim wait As New WebDriverWait(driver, TimeSpan.FromSeconds(30))
            driver.Navigate().GoToUrl(Site.BaseUrl & Site.PagePath)
            ' The sign-in form appears first; HoCode is cleared because SendKeys appends to
            ' whatever the box already holds.
            driver.FindElement(By.Name("HoCode")).Clear()
            driver.FindElement(By.Name("HoCode")).SendKeys(Hospital)
            driver.FindElement(By.Name("UserCode")).SendKeys(user)
            driver.FindElement(By.Name("UserCode")).Submit()
            ' The patient is new and has exactly one request, so exactly one grid cell with its
            ' number proves the page searched without a button click.
            Dim searched = Function(d As IWebDriver) d.FindElements(By.XPath("//table[@id='grRefundRequisition']//td[text()='" & patient & "']")).Count = 1
            wait.Until(searched)

            ' The picker opens on the month of the current From date, which is two days ago, so
            ' day 1 is the first of that month. If today is 2 March, From is 28 February and the
            ' expected value is 01/02.
            driver.FindElement(By.Id("txtFrom")).Click()
            driver.FindElement(By.CssSelector("#ui-datepicker-div a[data-date='1']")).Click()
            Dim shown = Date.Today.AddDays(-2)
            Assert.Equal(New Date(shown.Year, shown.Month, 1).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture), driver.FindElement(By.Id("txtFrom")).GetDomProperty("value"))

            ' Setting the dates by script skips the picker and puts From after To, which the page
            ' refuses in divErrorMessage.
            driver.ExecuteScript("$('#txtFrom').val(arguments[0]); $('#txtTo').val(arguments[1]);", Site.Today, Site.TwoDaysAgo)
            driver.FindElement(By.Id("btnPatientSearch")).Click()
            wait.Until(Function(d) d.FindElement(By.Id("divErrorMessage")).Text = "From date cannot be greater than to date")

            ' The new window shares the session cookie, so it opens signed in and searches again.
            ' btnDialogClose closes that window, leaving one handle.
            driver.ExecuteScript("window.open(arguments[0])", driver.Url)
            driver.SwitchTo().Window(driver.WindowHandles.Last())
            wait.Until(searched)
            driver.FindElement(By.Id("btnDialogClose")).Click()
            wait.Until(Function(d) driver.WindowHandles.Count = 1)
        End Using
    End Sub

End Class
