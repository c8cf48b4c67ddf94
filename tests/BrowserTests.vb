Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome

''' <summary>
''' The page's client script in headless Chromium (Debian's chromium and chromedriver): signing in
''' through the stand-in, searching, the uncollected-bill check, the pending-bill popup and Save.
''' </summary>
<TestFixture>
Public Class BrowserTests
    ''' <summary>
    ''' One browser serves the whole fixture. The tests share its signed-in session and page state,
    ''' so the Order attributes fix the sequence they rely on.
    ''' </summary>
    Private _Driver As ChromeDriver

    <OneTimeSetUp>
    Public Sub StartBrowser()
        ' The browser binary and the chromedriver are both expected in /usr/bin.
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        ' The browser runs headless without a sandbox. The other switches turn off background
        ' networking, updates and sync, so mostly the site's own requests reach the network.
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run",
                             "--disable-background-networking", "--disable-component-update", "--disable-sync")
        _Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        ' With no session, CheckSession redirects this request to the sign-in page. Submitting
        ' user U001 there returns the browser to the list through ReturnUrl.
        _Driver.Navigate().GoToUrl(Site.BaseUrl & Site.PagePath)
        _Driver.FindElement(By.Name("UserCode")).SendKeys("U001")
        _Driver.FindElement(By.CssSelector("button[type=submit]")).Click()
    End Sub

    <OneTimeTearDown>
    Public Sub StopBrowser()
        _Driver.Quit()
    End Sub

    ''' <summary>
    ''' Polls up to 50 times, 100 ms apart, giving about five seconds for client script and async
    ''' postbacks. On timeout it returns False instead of throwing, so each Assert reports its own
    ''' failure.
    ''' </summary>
    Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 50
            If condition() Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Finds the table row that contains the visit's input carrying data-vscslno. FindElement
    ''' throws if no such row exists.
    ''' </summary>
    Private Function Row(ByVal vscslno As String) As IWebElement
        Return _Driver.FindElement(By.XPath("//tr[.//input[@data-vscslno='" & vscslno & "']]"))
    End Function

    Private Function Message() As String
        Return _Driver.FindElement(By.Id("divMessage")).Text
    End Function

    Private Function RowsShown() As Integer
        ' Counts only the direct body rows of #tblvisit, one per listed visit.
        Return _Driver.FindElements(By.CssSelector("#tblvisit > tbody > tr")).Count
    End Function

    <Test, Order(1)>
    Public Sub List_HasDatePickersPagerAndSearchByUser()
        Assert.AreEqual("1", _Driver.FindElement(By.CssSelector("#divPager a.PagerCurrent")).Text)
        _Driver.FindElement(By.Id("txtFrom")).Click()
        Assert.IsTrue(WaitFor(Function() _Driver.FindElement(By.Id("ui-datepicker-div")).Displayed))
        _Driver.FindElement(By.Id("txtFrom")).Clear()
        _Driver.FindElement(By.Id("txtFrom")).SendKeys(Date.Today.AddDays(-3).ToString("dd/MM/yyyy"))
        ' The user filter, with From set three days back, should list only the two visits that
        ' U002 made.
        _Driver.FindElement(By.Id("drpdwn_user")).SendKeys("U002")
        _Driver.FindElement(By.Id("BtnShow")).Click()
        Assert.IsTrue(WaitFor(Function() RowsShown() = 2), "the visits that U002 made")
        ' Clearing the user filter widens the same date range back to more than two rows.
        _Driver.FindElement(By.Id("drpdwn_user")).Clear()
        _Driver.FindElement(By.Id("BtnShow")).Click()
        Assert.IsTrue(WaitFor(Function() RowsShown() > 2))
    End Sub

    <Test, Order(2)>
    Public Sub TickingAVisitWithAnUncollectedBill_WarnsAndUnticks()
        ' V0002 has an uncollected bill of its doctor. The page must refuse the tick, clear it
        ' again and keep the row's reason list disabled.
        Dim box As IWebElement = Row("V0002").FindElement(By.CssSelector("input[type=checkbox]"))
        box.Click()
        Assert.IsTrue(WaitFor(Function() Message() = "Can't Close the Visit, OP Bills Yet Not Collected"))
        Assert.IsFalse(box.Selected)
        Assert.IsFalse(Row("V0002").FindElement(By.TagName("select")).Enabled)
    End Sub

    <Test, Order(3)>
    Public Sub PendingBillImage_ShowsTheBillsInAPopup()
        ' The image button fills divPendBills and shows it as a dialog. The grand total is printed
        ' with a thousands separator and three decimals.
        Row("V0002").FindElement(By.CssSelector("input[type=image]")).Click()
        Assert.IsTrue(WaitFor(Function() _Driver.FindElement(By.Id("divPendBills")).Displayed))
        StringAssert.Contains("Grand Total : 1,385.250", _Driver.FindElement(By.Id("divPendBills")).Text)
        ' Closing the dialog frees the page for the Save test that follows.
        _Driver.FindElement(By.CssSelector(".ui-dialog-titlebar-close")).Click()
    End Sub

    <Test, Order(4)>
    Public Sub Save_ClosesATickedVisitWithReasonAndRemarks()
        ' Ticking V0007 enables Save. A first Save without a reason is rejected; once reason R02
        ' and remarks are filled in, the saved visit leaves the list.
        Row("V0007").FindElement(By.CssSelector("input[type=checkbox]")).Click()
        Assert.IsTrue(WaitFor(Function() _Driver.FindElement(By.Id("btSave")).Enabled))
        _Driver.FindElement(By.Id("btSave")).Click()
        Assert.IsTrue(WaitFor(Function() Message().StartsWith("Choose a closing reason")))
        Row("V0007").FindElement(By.CssSelector("select option[value=R02]")).Click()
        Row("V0007").FindElement(By.CssSelector("input[type=text]")).SendKeys("No show")
        _Driver.FindElement(By.Id("btSave")).Click()
        Assert.IsTrue(WaitFor(Function() Message() = "Data saved successfully"))
        Assert.AreEqual(0, _Driver.FindElements(By.CssSelector("input[data-vscslno=V0007]")).Count)
    End Sub
End Class
