Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>The page in Debian's headless Chromium, driven as a user would.</summary>
Public Class BrowserTests
    Implements IDisposable

    Private ReadOnly _browser As ChromeDriver
    Private ReadOnly _wait As WebDriverWait

    Public Sub New()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.SetLoggingPreference(LogType.Browser, LogLevel.All)
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--window-size=1400,1000")
        _browser = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        _wait = New WebDriverWait(_browser, TimeSpan.FromSeconds(20))
        ' A partial postback replaces the elements a wait may be looking at.
        _wait.IgnoreExceptionTypes(GetType(StaleElementReferenceException))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _browser.Quit()
    End Sub

    Private Function Find(ByVal css As String) As IWebElement
        Return _wait.Until(Function(d) d.FindElements(By.CssSelector(css)).FirstOrDefault(Function(e) e.Displayed))
    End Function

    ''' <summary>What the browser logged as errors, but for the site's style sheets it lacks.</summary>
    Private Function ScriptErrors() As List(Of String)
        Return (From entry In _browser.Manage().Logs.GetLog(LogType.Browser)
                Where entry.Level = LogLevel.Severe AndAlso Not entry.Message.Contains("Failed to load resource")
                Select entry.Message).ToList()
    End Function

    ''' <summary>Waits for the partial postback under way to be answered.</summary>
    Private Sub Settle()
        _wait.Until(Function(d) CBool(CType(d, IJavaScriptExecutor).ExecuteScript("return !Sys.WebForms.PageRequestManager.getInstance().get_isInAsyncPostBack();")))
    End Sub

    ''' <summary>The text of the open message dialog, which is then closed with OK.</summary>
    Private Function Message() As String
        Dim text As String = Find(".divShowError").Text
        Find(".ui-dialog:has(.divShowError) .ui-dialog-buttonpane button").Click()
        _wait.Until(Function(d) d.FindElements(By.CssSelector(".divShowError")).Count = 0)
        Return text
    End Function

    Private Sub LoadPatient(ByVal patient As String, ByVal name As String)
        Dim box As IWebElement = Find("#txtPatientNo")
        box.Clear()
        box.SendKeys(patient & Keys.Enter)
        _wait.Until(Function(d) d.FindElement(By.Id("txtPatientName")).GetAttribute("value") = name)
    End Sub

    <Fact>
    Public Sub Page_WorksInTheBrowser()
        ' The screen opens in a window of its own, as the hospital system's menu opens it.
        _browser.ExecuteScript("window.open('" & SiteClient.Base & "/SignIn.ashx?user=U001');")
        _wait.Until(Function(d) d.WindowHandles.Count = 2)
        _browser.SwitchTo().Window(_browser.WindowHandles(1))
        Find("#txtPatientNo")
        Assert.Empty(ScriptErrors())
        Assert.Equal("true", _browser.ExecuteScript("return typeof ShowError === 'function' && typeof jQuery.fn.datetimepicker === 'function' && typeof jQuery.ui.dialog === 'function';").ToString().ToLower())

        ' Enter on the Patient ID loads the patient; the discharge date opens its picker.
        LoadPatient("P0018", "Meena Joseph")
        Dim dischargeTime As String = Find("#txtDate").GetAttribute("value")
        Find("#txtDate").Click()
        Find(".xdsoft_datetimepicker")

        ' Save shows the server's refusal in ShowError's dialog.
        Find("#txtPatientName").Click()
        Assert.Equal(dischargeTime, Find("#txtDate").GetAttribute("value"))
        Find("#btSave").Click()
        Assert.Equal("Please Enter status", Message())

        ' Choosing Expired posts back and shows the death date.
        Find("#DdlStatus option[value='E']").Click()
        Find("#txtDeathDate")

        ' A pending request shown from the tree is cancelled.
        LoadPatient("P0019", "Joseph Antony")
        _wait.Until(Function(d) d.FindElements(By.CssSelector("#tvwDischarge a")).FirstOrDefault(Function(a) a.Text.StartsWith("DR1011"))).Click()
        Find("#btCancelRequest").Click()
        _browser.SwitchTo().Alert().Accept()
        Settle()
        Assert.Equal("C", SiteClient.Scalar("select drc_cancel from drugreq where dr_slno = 'DR1011'"))

        ' Search finds a saved discharge; Delete asks a reason and deletes it.
        Find("#btSearch").Click()
        Find("#txtPatientSearch").SendKeys("P0020")
        Find(".ui-dialog:has(#PatientSearch) .ui-dialog-buttonpane button").Click()
        _wait.Until(Function(d) d.FindElement(By.Id("txtPatientName")).GetAttribute("value") = "Sara Mathew")
        Find("#btDelete").Click()
        Find("#txtPatientReason").SendKeys("Entered by mistake")
        Find(".ui-dialog:has(#txtPatientReason) .ui-dialog-buttonpane button").Click()
        Assert.Equal("Discharge deleted successfully", Message())
        Assert.Equal("Entered by mistake", SiteClient.Scalar("select apc_reason from applog where apc_docno = 'IP0020'"))

        Assert.Empty(ScriptErrors())

        ' Close closes the screen.
        Find("#btnClose").Click()
        _wait.Until(Function(d) d.WindowHandles.Count = 1)
    End Sub

End Class
