''' <summary>
''' Open Chrome, Auto Upload&amp;Sell, Donation and closing, through Form_Main against the stand-in of
''' stubs/, whose printed lines are in the file that STANDIN_LOG names.
''' </summary>
Public Class BrowserTests
    Implements IDisposable

    Shared ReadOnly Events As String = Environment.GetEnvironmentVariable("STANDIN_LOG")
    Dim form As Form_Main

    Shared Function Printed(text As String) As Integer
        Return File.ReadAllLines(Events).Count(Function(l) l.Contains(text))
    End Function

    ''' <summary>
    ''' Opens a Form_Main on these settings and clicks Open Chrome, then waits until it is done and the
    ''' wallet login has unlocked the stand-in's wallet once more.
    ''' </summary>
    Sub OpenChrome(ParamArray settings As String())
        Dim unlocked = Printed("wallet unlocked")
        form = FormTests.OpenForm(settings)
        form.Button2.Enabled = False
        form.Button1.PerformClick()
        FormTests.WaitFor(Function() Printed("wallet unlocked") > unlocked AndAlso Not form.BGLogin.IsBusy, 120, "Open Chrome and the wallet login")
    End Sub

    ''' <summary>
    ''' Closes the window, which ends the chromedriver; the browser outlives its driver on this host, so
    ''' it is ended too, and the next test starts a new one.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        form?.Close()
        For Each browser In Process.GetProcessesByName("chromium")
            browser.Kill()
        Next
        driver1 = Nothing
    End Sub

    <Fact>
    Public Sub OpenChromeOpensTheHomeThenTheLinkAndUnlocksTheWallet()
        Dim before = File.ReadAllLines(Events).Length
        OpenChrome("linkcolletion=https://opensea.io/collection/opened", "numberstart=0")
        Dim seen = File.ReadAllLines(Events).Skip(before).ToList()
        Assert.InRange(seen.IndexOf("GET https://www.opensea.io/"), 0, seen.IndexOf("GET https://opensea.io/collection/opened") - 1)
        Assert.True(form.Button2.Enabled)
        ' A page of one origin cannot read a page of another.
        Assert.Equal("refused", driver1.ExecuteAsyncScript(
            "fetch('https://www.opensea.io/').then(r => r.text()).then(() => arguments[0]('read'), () => arguments[0]('refused'))"))
    End Sub

    <Fact>
    Public Sub AutoUploadSellCreatesAndListsEachFileThenMovesIt()
        Dim name = "Gallery" & Now.Ticks
        Dim media = Path.Combine(FormTests.Here, "media")
        If Directory.Exists(media) Then Directory.Delete(media, True)
        Directory.CreateDirectory(media)
        File.WriteAllText(Path.Combine(media, "one.png"), "12345")
        File.WriteAllText(Path.Combine(media, "two.gif"), "1234567")
        OpenChrome("linkcolletion=https://opensea.io/collection/" & name, "name=" & name, "description=Made here", "numberstart=5",
                   "numberend=9", "price=0.25", "folder=media", "autonumber=True", "polygon=True")
        form.BtnMulai.PerformClick()
        FormTests.WaitFor(Function() form.BtnMulai.Text = "Auto Upload&&Sell", 240, "the end of Auto Upload&Sell")

        For Each number In {6, 7}
            Dim created = File.ReadAllLines(Events).Single(Function(l) l.Contains($"name={name}#{number};"))
            Assert.Contains($"in {name}: name={name}#{number}; description=Made here; chain=Polygon; file=", created)
            Dim sent = created.Substring(created.IndexOf("file=") + 5).Split(";"c)(0)
            Dim moved = Path.Combine(FormTests.Here, name, $"{name}#{number}{Path.GetExtension(sent)}")
            Assert.EndsWith($"; size={New FileInfo(moved).Length}", created)
            Assert.Equal(1, Printed($"({name}#{number}) at 0.25"))
        Next
        Assert.Empty(Directory.GetFiles(media))
        Assert.Equal("7", readini(FilePath, "setting", "numberstart", ""))

        ' With an empty Link Collection nothing is created, and the button comes back.
        File.WriteAllText(Path.Combine(media, "three.png"), "123")
        form.TxtLink.Text = ""
        form.BtnMulai.PerformClick()
        FormTests.WaitFor(Function() form.BtnMulai.Text = "Auto Upload&&Sell", 60, "the button to come back")
        Assert.Equal(0, Printed($"name={name}#8;"))
        Assert.True(File.Exists(Path.Combine(media, "three.png")))
    End Sub

    <Fact>
    Public Sub DonationGoesToTheSampleCollection()
        OpenChrome("linkcolletion=https://opensea.io/collection/other", "numberstart=0")
        form.Button2.PerformClick()
        Assert.Equal("https://opensea.io/collection/sample-collection", driver1.Url)
        Assert.True(form.Button2.Enabled)
    End Sub

    <Fact>
    Public Sub ClosingEndsTheChromedriver()
        OpenChrome("linkcolletion=https://opensea.io/collection/other", "numberstart=0")
        Dim drivers = Process.GetProcessesByName("chromedriver")
        Assert.NotEmpty(drivers)
        form.Close()
        Assert.All(drivers, Sub(p) Assert.True(p.WaitForExit(10000)))
    End Sub
End Class
