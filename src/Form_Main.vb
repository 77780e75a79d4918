' Drives a Chrome browser through Selenium to upload each media file from a chosen folder to a
' marketplace site, then name, price and sign a listing for it. Button1 starts BG1, which opens
' the browser through BukaBrowser; BG1's completion starts BGLogin to unlock the wallet extension.
' Button3 (LoadFile) fills lv1 with the files, and BtnMulai starts BGProses, which walks those
' rows while the shared mulai flag stays True. Every step shares driver1, and the click and input
' helpers retry until they succeed. Settings are saved by Button4 and read back at form load.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Firefox
Imports System.ComponentModel
Imports System.IO
Public Class Form_Main
    ''' <summary>
    ''' Both callers pass SWP_NOMOVE and SWP_NOSIZE, so the zero position and size arguments are
    ''' ignored and only the window's z-order changes.
    ''' </summary>
    Private Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
    ''' <summary>
    ''' These are the Win32 special handles: -1 puts the window above all non-topmost windows, and
    ''' -2 removes that status.
    ''' </summary>
    Private Shared ReadOnly HWND_TOPMOST As New IntPtr(-1)
    Private Shared ReadOnly HWND_NOTOPMOST As New IntPtr(-2)
    ''' <summary>
    ''' The flags are separate bits, so adding them equals combining them: 1 + 2 = 3.
    ''' </summary>
    Const SWP_NOSIZE = &H1
    Const SWP_NOMOVE = &H2
    ''' <summary>
    ''' Start flag for BGProses. The STOP button clears it, and so does the worker's completion
    ''' handler.
    ''' </summary>
    Dim mulai As Boolean = False
    Dim myProxy As OpenQA.Selenium.Proxy
    Private proxyweb As String
    ''' <summary>
    ''' Snumber is the running auto-number that BGProses increments and saves. Enumber is only
    ''' loaded and shown.
    ''' </summary>
    Dim Snumber, Enumber As Integer
    ''' <summary>
    ''' Upper bound in milliseconds for the Wait* polling loops. It is set to 10000 at load.
    ''' </summary>
    Private waitdelay As Integer
    Public Function MakeTopMost()
        SetWindowPos(Handle, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOMOVE + SWP_NOSIZE)
    End Function
    Public Function MakeNormal()
        SetWindowPos(Handle, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOMOVE + SWP_NOSIZE)
    End Function

    Private Sub Form_Main_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Turning this check off lets the BackgroundWorker handlers read and write controls such
        ' as txtns, lv1 and cbnumber directly from their worker threads.
        Control.CheckForIllegalCrossThreadCalls = False
        waitdelay = 10000
        MakeTopMost()
        ' Places the form at the bottom-right corner of the primary working area. For example, a
        ' 1920-wide area and a 400-wide form give Left = 1520.
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width() - Me.Width())
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height() - Me.Height())
        LoadSetting()
    End Sub

    ''' <summary>
    ''' Everything sits in a single Try, so the first failing read or conversion leaves all later
    ''' fields at their current values.
    ''' </summary>
    Sub LoadSetting()
        Try
            txtlink.Text = readini(FilePath, "setting", "linkcolletion", "")
            txtname.Text = readini(FilePath, "setting", "name", "")
            txtdesc.Text = readini(FilePath, "setting", "description", "")
            ' An empty or non-numeric value reads as 0.
            snumber = Val(readini(FilePath, "setting", "numberstart", ""))
            enumber = Val(readini(FilePath, "setting", "numberend", ""))
            txtns.Text = snumber
            txtne.Text = enumber
            txtharga.Text = readini(FilePath, "setting", "price", "")
            txtimportlokasi.Text = readini(FilePath, "setting", "folder", "")
            ' An empty or non-Boolean string can't convert to Boolean. The exception goes to the
            ' Catch, so the polygon box is not set either.
            cbnumber.Checked = readini(FilePath, "setting", "autonumber", "")
            checkbox1.Checked = readini(FilePath, "setting", "polygon", "")

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Reuses an existing driver1 when there is one. Either way, it waits for the home page marker
    ''' and then opens the saved collection link.
    ''' </summary>
    Sub BukaBrowser()
        Try
            proxyweb = "203.0.113.10:443"
            myProxy = New OpenQA.Selenium.Proxy
            myProxy.Kind = ProxyKind.Manual
            myProxy.IsAutoDetect = False
            myProxy.SslProxy = proxyweb
            ' Hides the console window of the chromedriver process.
            Dim chromeServiceBrowser As ChromeDriverService = ChromeDriverService.CreateDefaultService
            chromeServiceBrowser.HideCommandPromptWindow = True

            chromeOptions1.AddArguments("ignore-certifcate-errors")
            chromeOptions1.AddExcludedArgument("ignore-certifcate-errors")
            chromeOptions1.AddExcludedArgument("--headless")
            chromeOptions1.AddExcludedArgument("ignore-certifcate-errors")
            ' Keeps cookies and extension state in a profile folder relative to the working
            ' directory, so sessions carry over between runs.
            chromeOptions1.AddArgument("--user-data-dir=./chrome_profile")

            chromeOptions1.AddArgument("--disable-infobars")
            chromeOptions1.AddArgument("--disable-notifications")
            chromeOptions1.AddArgument("--disable-popup-blocking")
            chromeOptions1.AddArgument("--enable-automation")
            ' Only the first call creates the driver and loads the home page. Later calls reuse
            ' the live session and page.
            If driver1 Is Nothing Then
                driver1 = New ChromeDriver(chromeServiceBrowser, chromeOptions1)
                driver1.Navigate.GoToUrl("https://www.opensea.io")
            End If
            ' Each WaitXpart gives up after waitdelay. The page is then refreshed and the wait
            ' repeats, with no cap on the number of rounds.
            While Not WaitXpart("//*[@id='main']/div/div[1]/div[2]/div[1]/div/div/a")
                driver1.Navigate.Refresh()
            End While

            ' With an empty link, the browser stays on whatever page it is showing.
            If Not txtlink.Text = "" Then
                driver1.Navigate.GoToUrl(txtlink.Text)
            End If

        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Stops driver processes first and swallows any error, so the form closes either way.
    ''' </summary>
    Private Sub Form_Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            TutupProses()
            driver1.Quit()
            driver1.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Kills every process named chromedriver on the machine, then asks each chrome process to
    ''' close its main window. The two loops sit in separate Trys, so a failure in the first does
    ''' not skip the second.
    ''' </summary>
    Sub TutupProses()
        Try
            For Each p As Process In Process.GetProcessesByName("chromedriver")
                p.Kill()
            Next
        Catch ex As Exception

        End Try
        Try
            For Each p As Process In Process.GetProcessesByName("chrome")
                p.CloseMainWindow()
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BG1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BG1.DoWork
        BukaBrowser()
    End Sub

    ''' <summary>
    ''' Runs after BukaBrowser returns, which catches its own errors, so the login worker always
    ''' follows the browser start.
    ''' </summary>
    Private Sub BG1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BG1.RunWorkerCompleted
        Button2.Enabled = True
        BGLogin.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' For each row the worker waits for the create link, fills the upload form, and submits. It
    ''' then polls for the item's sell link, lists it at the set price, signs in the newest window,
    ''' and moves the file into a folder named after the name field.
    ''' </summary>
    Private Sub BGProses_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGProses.DoWork
        driver1.Navigate.GoToUrl(txtlink.Text)
        For n = 0 To lv1.Items.Count - 1
            Try
                ' The flag is checked only at the start of each row, so STOP takes effect after
                ' the current row finishes. Exit Sub ends the worker, and its completion handler
                ' resets the UI.
                If mulai = True Then
                    While Not WaitXpart("//*[@id='main']/div/div/div[1]/span/a")
                        driver1.Navigate.Refresh()
                    End While
                    Dim FileLocation As String
                    Dim NewName As String
                    ' Example: with Snumber 5 and the name "Cat", the counter becomes 6 and the
                    ' item is named "Cat#6". Without auto-numbering, a file named sunset gives
                    ' "Cat#sunset".
                    If cbnumber.Checked = True Then
                        Snumber += 1
                        txtns.Text = Snumber
                        NewName = txtname.Text & "#" & txtns.Text
                    Else
                        NewName = txtname.Text & "#" & lv1.Items(n).SubItems(1).Text
                    End If
                    ' Column 2 holds the full file path that LoadFile stored.
                    FileLocation = lv1.Items(n).SubItems(2).Text
                    Xpartklik("//*[@id='main']/div/div/div[1]/span/a")
                    ' The file's path is typed into the element with id media as text.
                    InputID("media", FileLocation)
                    InputID("name", NewName)
                    InputID("description", txtdesc.Text)
                    If Checkbox1.Checked Then
                        Xpartklik("//*[@id='__next']/div[1]/main/div/div/section/div/form/div[7]/div/div[2]")
                        InputID("chain", "Polygon")
                    End If
                    Xpartklik("//*[@id='main']/div/div/section/div[2]/form/div[9]/div[1]/span/button")
                    Thread.Sleep(TimeSpan.FromSeconds(5))
                    Xpartklik("/html/body/div[5]/div/div/div/div[2]/button")
                    ' Polls every 5 seconds, and each WaitXpart can add up to waitdelay more. It
                    ' refreshes between tries and leaves only once the sell link appears.
                    While True
                        Thread.Sleep(TimeSpan.FromSeconds(5))
                        If WaitXpart("//*[@id='main']/div/div/div[1]/div/span[2]/a") Then
                            Xpartklik("//*[@id='main']/div/div/div[1]/div/span[2]/a")
                            InputName("price", txtHarga.Text)
                            XCSSklik("button[type='submit']")
                            XCSSklik("button[class='Blockreact__Block-sc-1xf18x6-0 Buttonreact__StyledButton-sc-glfma3-0 bhqEJb fzwDgL']")
                            Thread.Sleep(TimeSpan.FromSeconds(5))
                            ' The newest window handle is taken as the signing popup. Switching
                            ' back to the first handle returns control to the main tab.
                            driver1.SwitchTo.Window(driver1.WindowHandles.Last)
                            XCSSklik("button[data-testid='request-signature__sign']")
                            driver1.SwitchTo.Window(driver1.WindowHandles.First)
                            Xpartklik("/html/body/div[4]/div/div/div/div[2]/button/i")
                            Thread.Sleep(TimeSpan.FromSeconds(5))
                            'RENAME FILE
                            lv1.Items(n).SubItems(1).Text = NewName
                            Dim newFilePath As String
                            Dim extension As String = Path.GetExtension(FileLocation)
                            ' Example: a startup path of C:\App, the name "Cat", NewName "Cat#6"
                            ' and ".png" give C:\App\Cat\Cat#6.png.
                            newFilePath = System.Windows.Forms.Application.StartupPath & "\" & txtname.Text & "\" & NewName & extension

                            Dim TargetDirectory As New DirectoryInfo(System.Windows.Forms.Application.StartupPath & "\" & txtname.Text)
                            If TargetDirectory.Exists Then
                                Rename(FileLocation, newFilePath)
                            Else
                                TargetDirectory.Create()
                                Rename(FileLocation, newFilePath)
                                File.Delete(FileLocation)
                            End If
                            Exit While
                        Else
                            driver1.Navigate().Refresh()
                        End If

                    End While
                    ' The counter is saved after every listed row, so a restart continues the
                    ' numbering from there.
                    writeini(FilePath, "setting", "numberstart", snumber)
                    ' Returning to the collection page puts the create link in reach for the next
                    ' row.
                    driver1.Navigate.GoToUrl(txtlink.Text)
                Else
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Loops until the element is found and the click succeeds, with no delay or limit. It returns
    ''' True only on success and never returns False.
    ''' </summary>
    Function IDklik(ID As String) As Boolean
        Dim repet = True
        While repet = True
            Try
                driver1.FindElement(By.Id(ID)).Click()
                repet = False
                IDklik = True
            Catch ex As Exception
            End Try
        End While
    End Function

    Function Xpartklik(xpart As String) As Boolean
        Dim repet = True
        While repet = True
            Try
                driver1.FindElement(By.XPath(xpart)).Click()
                repet = False
                Xpartklik = True
            Catch ex As Exception
            End Try
        End While
    End Function

    Function XCSSklik(selector As String) As Boolean
        Dim repet = True
        While repet = True
            Try
                driver1.FindElement(By.CssSelector(selector)).Click()
                repet = False
                XCSSklik = True
            Catch ex As Exception
                'ditekan semula
            End Try
        End While
    End Function

    ''' <summary>
    ''' SendKeys adds to whatever the field already holds, and a failed lookup is retried without
    ''' limit.
    ''' </summary>
    Function InputID(ID As String, val As String) As Boolean

        Dim repet = True
        While repet = True
            Try
                driver1.FindElement(By.Id(ID)).SendKeys(val)
                repet = False
                InputID = True
            Catch ex As Exception
                'ditekan semula
            End Try
        End While

    End Function
    Function InputName(name As String, val As String) As Boolean

        Dim repet = True
        While repet = True
            Try
                driver1.FindElement(By.Name(name)).SendKeys(val)
                repet = False
                InputName = True
            Catch ex As Exception
                'ditekan semula
            End Try
        End While

    End Function

    ''' <summary>
    ''' Busy-polls the page until waitdelay milliseconds pass. It returns True on the first
    ''' successful find and False on timeout, so with 10000 a missing element costs about 10
    ''' seconds.
    ''' </summary>
    Function WaitXpart(xpart As String) As Boolean
        Dim sw As New Stopwatch()
        sw.Start()
        While (sw.ElapsedMilliseconds < waitdelay)
            Try
                driver1.FindElement(By.XPath(xpart))
                sw.Stop()
                Return True
            Catch ex As Exception
            End Try
        End While
        Return False
    End Function

    ''' <summary>
    ''' On timeout the function ends without a Return, so it yields the Boolean default, False.
    ''' </summary>
    Function WaitID(ID As String) As Boolean
        Dim sw As New Stopwatch()
        sw.Start()
        While (sw.ElapsedMilliseconds < waitdelay)
            Try
                driver1.FindElement(By.Id(ID))
                sw.Stop()
                Return True
            Catch ex As Exception
            End Try
        End While
    End Function
    Function WaitName(name As String) As Boolean
        Dim sw As New Stopwatch()
        sw.Start()
        While (sw.ElapsedMilliseconds < waitdelay)
            Try
                driver1.FindElement(By.Name(name))
                sw.Stop()
                Return True
            Catch ex As Exception
            End Try
        End While
    End Function

    Dim Generator As New System.Random()
    ''' <summary>
    ''' Next excludes its upper bound, hence Max + 1. For example, Min 1 and Max 6 call Next(1, 7),
    ''' which gives 1 to 6. A new local Random is built on each call, hiding the Generator field.
    ''' </summary>
    Public Function GetRandom(ByVal Min As Integer, ByVal Max As Integer) As Integer
        Dim Generator As System.Random = New System.Random()

        GetRandom = Generator.Next(Min, Max + 1)

    End Function

    ''' <summary>
    ''' Uses the caller's generator, with the same inclusive range as GetRandom.
    ''' </summary>
    Public Function GetRandomNumber(ByVal myGenerator As System.Random, ByVal Min As Integer, ByVal Max As Integer) As Integer
        Return myGenerator.Next(Min, Max + 1)
    End Function


    Private Sub BtnMulai_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMulai.Click
        Try
            ' The button's caption holds the run state. The doubled ampersand displays as a single
            ' one.
            If BtnMulai.Text = "Auto Upload&&Sell" Then
                mulai = True
                BtnMulai.Text = "STOP"
                ' Reloads the file list so the rows match the chosen folder before the worker reads
                ' them.
                Button3.PerformClick()
                ' Starting the worker throws if it is already busy. The Catch below absorbs that.
                BGProses.RunWorkerAsync()
                BtnSell.Enabled = False
            ElseIf BtnMulai.Text = "STOP" Then
                mulai = False
                ' The button stays disabled until BGProses finishes its current row and its
                ' completion handler runs.
                BtnMulai.Enabled = False
                BtnMulai.Text = "Auto Upload&&Sell"

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Disabling the button blocks a second browser start, because BG1 can't run twice at once.
        Button1.Enabled = False
        BG1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Restores the idle state whether the rows ran out, STOP was pressed, or the worker failed.
    ''' </summary>
    Private Sub BGProses_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGProses.RunWorkerCompleted
        mulai = False
        BtnMulai.Enabled = True
        BtnSell.Enabled = True
        BtnMulai.Text = "Auto Upload&&Sell"
    End Sub


    ''' <summary>
    ''' Opens the login page and clicks through the menu to the wallet option. It waits 10 seconds
    ''' for the wallet window, enters the password there, unlocks, and returns to the first tab.
    ''' </summary>
    Private Sub BGLogin_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGLogin.DoWork
        driver1.Navigate.GoToUrl("https://opensea.io/login")
        Xpartklik("//*[@id='__next']/div/div[1]/nav/ul/li/button")
        Xpartklik("//*[@id='__next']/div/aside[1]/div/div/ul/li[5]/button")
        Xpartklik("//*[@id='__next']/div/aside[2]/div[2]/div/div[2]/ul/li[2]/button/div[1]/img")
        Thread.Sleep(TimeSpan.FromSeconds(10))
        driver1.SwitchTo.Window(driver1.WindowHandles.Last)
        InputID("password", "YOUR_WALLET_PASSWORD")
        Xpartklik("//*[@id='app-content']/div/div[2]/div/div/button")
        driver1.SwitchTo.Window(driver1.WindowHandles.First)
    End Sub

    Private Sub BGLogin_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGLogin.RunWorkerCompleted

    End Sub

    ''' <summary>
    ''' With no browser, BukaBrowser runs on the UI thread, and the form stays unresponsive through
    ''' its wait loops. Otherwise it opens a fixed collection page.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        button2.Enabled = False
        If driver1 Is Nothing Then
            BukaBrowser()
            button2.Enabled = True
        Else
            driver1.Navigate.GoToUrl("https://opensea.io/collection/sample-collection")
            button2.Enabled = True
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        LoadFile()
    End Sub
    ''' <summary>
    ''' Rebuilds lv1 from a recursive scan of the folder. Rows hold a number, the base name and the
    ''' full path, which BGProses reads as columns 1 and 2.
    ''' </summary>
    Sub LoadFile()
        Try
            Dim icount As Long = 1
            Dim eExt As String

            ' A relative folder is taken under the startup path.
            If txtImportLokasi.Text = "" Then
                txtImportLokasi.Focus()
                Exit Sub
            End If
            Dim Bpath As String = System.Windows.Forms.Application.StartupPath
            ' A rooted folder such as D:\art replaces the startup path, because Path.Combine drops
            ' the first part when the second is rooted.
            Bpath = Path.Combine(Bpath, txtImportLokasi.Text)

            LV1.Items.Clear()

            ' A missing folder makes GetFiles throw. The outer Catch then leaves the list cleared.
            For Each sFile In System.IO.Directory.GetFiles(Bpath, "*", System.IO.SearchOption.AllDirectories)
                Dim extention As String
                eExt = System.IO.Path.GetExtension(sFile)
                extention = UCase(eExt)

                ' Upper-casing makes the match case-insensitive. For example, "photo.png" gives
                ' ".PNG", which passes.
                If extention = ".MP3" Or extention = ".MP4" Or extention = ".MPG" Or extention = ".MKV" Or extention = ".FLV" Or extention = ".3GP" Or extention = ".AVI" Or extention = ".JPG" Or extention = ".JPEG" Or extention = ".PNG" Or extention = ".GIF" Or extention = ".MID" Or extention = ".MID" Then

                    Try
                        Dim NoExten As String = Path.GetFileNameWithoutExtension(sFile)
                        If NoExten = "BBThumbs" Then Continue For
                        Dim item As ListViewItem = LV1.Items.Add(icount & ".")
                        With item
                            .SubItems.Add(NoExten)
                            .SubItems.Add(sFile)
                            ' Rows 1, 3, 5 and so on are shaded to give alternating stripes.
                            If icount Mod 2 <> 0 Then
                                .BackColor = Color.AntiqueWhite
                            End If
                        End With
                        item = Nothing
                        icount = icount + 1
                        ' Lets the form repaint and handle input during a long scan.
                        Application.DoEvents()
                    Catch ex As Exception

                    End Try

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Saves the fields under the same keys LoadSetting reads. The checkbox states go in as their
    ''' Boolean text, which LoadSetting converts back.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            writeini(FilePath, "setting", "linkcolletion", txtLink.Text)
            writeini(FilePath, "setting", "name", txtname.Text)
            writeini(FilePath, "setting", "description", txtdesc.Text)
            writeini(FilePath, "setting", "numberstart", txtns.Text)
            writeini(FilePath, "setting", "numberend", txtne.Text)
            writeini(FilePath, "setting", "price", txtharga.Text)
            writeini(FilePath, "setting", "autonumber", cbnumber.Checked)
            writeini(FilePath, "setting", "polygon", checkbox1.Checked)
            writeini(FilePath, "setting", "folder", txtimportlokasi.Text)
        Catch ex As Exception

        End Try

    End Sub
End Class
