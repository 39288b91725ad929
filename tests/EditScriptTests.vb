Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Support.UI
Imports Xunit

'Drives the page in Debian's Chromium, on the site that site.sh started at $SITE
Public Class EditScriptTests
    Implements IDisposable

    ''' <summary>
    ''' The site's base address comes from the SITE environment variable.
    ''' </summary>
    Private Shared ReadOnly Site As String = Environment.GetEnvironmentVariable("SITE")
    ''' <summary>
    ''' The page address ends with "?ScriptName=", so each test appends a script name to it.
    ''' </summary>
    Private Shared ReadOnly Page As String = Site & "/admin/PowerShellScripts/Validation/editscript.aspx?ScriptName="
    ''' <summary>
    ''' This climbs four levels from the test output directory to the folder that the page reads
    ''' scripts from.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(AppContext.BaseDirectory, "../../../../src/App_Data/PowerShellScripts/Validation")
    Private ReadOnly Driver As ChromeDriver
    Private ReadOnly Wait As WebDriverWait

    Public Sub New()
        ' Headless Chromium is used, with its browser and driver binaries at fixed /usr/bin paths.
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking")
        Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
        ' Every Wait.Until below gives up after 30 seconds.
        Wait = New WebDriverWait(Driver, TimeSpan.FromSeconds(30))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Quitting ends the browser along with all of its windows, so no test inherits another
        ' test's windows.
        Driver.Quit()
    End Sub

    'Stores the script and opens it in the page, as a pop-up that another page of the site opens where asked
    Private Function Open(ByVal name As String, ByVal text As String, Optional ByVal popup As Boolean = False) As String
        ' The script file is written before navigating, so the page finds it on its first load.
        Dim script = Path.Combine(Folder, name & ".ps1")
        File.WriteAllText(script, text)
        If popup Then
            ' The test first loads a URL on the site so that window.open runs from a page of the
            ' same site; afterwards the opened window is the second handle.
            Driver.Navigate().GoToUrl(Site & "/App_Themes/stylesheet-8000.css")
            Driver.ExecuteScript("window.open(arguments[0])", Page & name)
            Driver.SwitchTo().Window(Driver.WindowHandles(1))
        Else
            Driver.Navigate().GoToUrl(Page & name)
        End If
        ' This waits until the page has finished loading, so the editor exists before it is read
        ' or changed.
        Wait.Until(Function(d) CBool(Driver.ExecuteScript("return document.readyState == 'complete'")))
        Return script
    End Function

    Private Function EditorText() As String
        Return CStr(Driver.ExecuteScript("return editor.getValue()"))
    End Function

    Private Sub Choose(ByVal value As String)
        ' Clicking the option whose value matches selects it; an empty value selects the heading.
        Driver.FindElement(By.CssSelector($"#ScriptVariables option[value='{value}']")).Click()
    End Sub

    Private Sub WaitUntilClosed()
        ' Once a single handle is left, the pop-up has closed itself.
        Wait.Until(Function(d) d.WindowHandles.Count = 1)
    End Sub

    <Fact>
    Public Sub OpensTheNamedScriptInTheEditor()
        ' The quotes, brackets and angle brackets check that the text reaches the editor
        ' unchanged.
        Dim text = "Write-Output ""[HostName]""" & vbLf & "# <done>"
        Open("OpenTest", text)
        Assert.Equal(text, EditorText())
        'A name that leaves the scripts' folder is taken within it
        Driver.Navigate().GoToUrl(Page & "../OpenTest")
        ' The same text is expected here because the page drops the "../" and opens OpenTest
        ' again.
        Assert.Equal(text, EditorText())
    End Sub

    <Fact>
    Public Sub ChoosingAVariableInsertsItAtTheCursorAndTheHeadingInsertsNothing()
        Open("InsertTest", " -eq 1")
        Choose("[UserName]")
        Choose("[HostName]")
        Choose("")
        ' Each insertion lands at the cursor, which starts at 0 and moves past the inserted text;
        ' the empty heading adds nothing.
        Assert.Equal("[UserName][HostName] -eq 1", EditorText())
        ' The options with the BaseColor class are separators and are rendered disabled.
        Assert.All(Driver.FindElements(By.CssSelector("#ScriptVariables option.BaseColor")), Sub(separator) Assert.False(separator.Enabled))
    End Sub

    <Fact>
    Public Sub CancelClosesTheWindowAndStoresNothing()
        Dim script = Open("CancelTest", "Write-Output True", popup:=True)
        Driver.ExecuteScript("editor.setValue('Write-Output False')")
        Driver.FindElement(By.Id("CancelButton")).Click()
        WaitUntilClosed()
        ' The file must still hold the original text.
        Assert.Equal("Write-Output True", File.ReadAllText(script))
    End Sub

    <Fact>
    Public Sub CtrlSStoresTheEditorsTextAndClosesTheWindow()
        Dim script = Open("SaveTest", "Write-Output True", popup:=True)
        ' The editor is given focus so that Ctrl+S reaches it; the CRLF line ending must survive
        ' into the file.
        Driver.ExecuteScript("editor.setValue(arguments[0]); editor.focus()", "$Ok = '[UserName]'" & vbCrLf & "Write-Output $Ok")
        Call New Actions(Driver).KeyDown(Keys.Control).SendKeys("s").KeyUp(Keys.Control).Perform()
        WaitUntilClosed()
        Assert.Equal("$Ok = '[UserName]'" & vbCrLf & "Write-Output $Ok", File.ReadAllText(script))
    End Sub

    <Fact>
    Public Sub SaveLinkInAWindowThatStaysOpenShowsTheSavedText()
        Dim script = Open("StayOpenTest", "Write-Output True")
        ' The full postback loads a new document without the beforeSave flag, so the wait only
        ' ends once the reloaded page is complete.
        Driver.ExecuteScript("editor.setValue('Write-Output False'); window.beforeSave = true")
        Driver.FindElement(By.Id("SaveButton")).Click()
        Wait.Until(Function(d) CBool(Driver.ExecuteScript("return !window.beforeSave && document.readyState == 'complete'")))
        Assert.Equal("Write-Output False", File.ReadAllText(script))
        ' The editor shows the saved text because the save handler sets it after writing the file.
        Assert.Equal("Write-Output False", EditorText())
    End Sub
End Class
