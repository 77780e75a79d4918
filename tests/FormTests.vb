' The window and its browser are one per process: no two tests run at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Start, Save Setting and Load Asset, through Form_Main and the settings file beside the program.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' This is Application.StartupPath, the same folder that FilePath in Module_Global is built
    ''' from, so the settings file and the media folders made here sit side by side with what
    ''' Form_Main reads.
    ''' </summary>
    Public Shared ReadOnly Here As String = Windows.Forms.Application.StartupPath

    ''' <summary>
    ''' Writes the settings file with these lines under [setting] and opens a new Form_Main on it.
    ''' </summary>
    Public Shared Function OpenForm(ParamArray settings As String()) As Form_Main
        ' Rewrites the whole file, so nothing from an earlier test is read; every setting goes
        ' under one [setting] header, the section readini looks in.
        File.WriteAllLines(FilePath, {"[setting]"}.Concat(settings))
        Dim form As New Form_Main()
        form.Show()
        ' One pass of the message queue lets the newly shown window settle before the caller reads
        ' or clicks it.
        Windows.Forms.Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Pumps the form's messages until the condition holds, failing after the given seconds.
    ''' </summary>
    Public Shared Sub WaitFor(condition As Func(Of Boolean), seconds As Integer, what As String)
        ' Checks the condition about every 100 ms, so 60 seconds allows roughly 600 checks; the
        ' assertion fails on the first check after the deadline while the condition still does not
        ' hold.
        Dim until = Now.AddSeconds(seconds)
        While Not condition()
            Assert.True(Now < until, "timed out waiting for " & what)
            ' Runs on the thread that owns the form, so its handlers, and anything posted back to
            ' that thread, only progress while messages are pumped here.
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(100)
        End While
    End Sub

    Shared Function Fields(form As Form_Main) As String()
        ' The order matches the expected arrays below: link, name, description, start number, end
        ' number, price, folder, then the two check boxes as True or False.
        Return {form.TxtLink.Text, form.TxtName.Text, form.TxtDesc.Text, form.TxtNS.Text, form.TxtNE.Text, form.TxtHarga.Text,
                form.TxtImportLokasi.Text, form.CBNumber.Checked.ToString(), form.CheckBox1.Checked.ToString()}
    End Function

    <Fact>
    Public Sub StartFillsEveryFieldFromTheSettingsFile()
        ' Keys are the exact names the form reads, with linkcolletion spelled as it stands.
        Dim form = OpenForm("linkcolletion=https://opensea.io/collection/start", "name=Start", "description=About",
                            "numberstart=3", "numberend=9", "price=0.5", "folder=media", "autonumber=True", "polygon=True")
        Assert.Equal({"https://opensea.io/collection/start", "Start", "About", "3", "9", "0.5", "media", "True", "True"}, Fields(form))
        form.Hide()

        ' An empty numberstart reads as 0, and the settings after it are still read.
        form = OpenForm("linkcolletion=https://opensea.io/collection/start", "name=Start", "description=About",
                        "numberstart=", "numberend=9", "price=0.5", "folder=media", "autonumber=True", "polygon=True")
        Assert.Equal({"https://opensea.io/collection/start", "Start", "About", "0", "9", "0.5", "media", "True", "True"}, Fields(form))
        form.Hide()
    End Sub

    <Fact>
    Public Sub SaveSettingWritesWhatWasTypedAndTheNextStartShowsIt()
        ' other is a key the form never writes, so finding it afterwards shows that writeini keeps
        ' unrelated lines.
        Dim form = OpenForm("numberstart=0", "numberend=0", "other=kept")
        form.TxtLink.Text = "https://opensea.io/collection/saved"
        form.TxtName.Text = "Saved"
        form.TxtDesc.Text = "Typed"
        form.TxtNS.Text = "4"
        form.TxtNE.Text = "8"
        form.TxtHarga.Text = "0.2"
        form.CBNumber.Checked = True
        form.CheckBox1.Checked = True
        form.TxtImportLokasi.Text = "media"
        form.Button4.PerformClick()
        form.Hide()
        ' numberstart and numberend are replaced where they stood; every other key was missing, so
        ' each one is inserted after the last non-empty line of [setting], which puts them after
        ' other=kept in the expected order.
        Assert.Equal({"[setting]", "numberstart=4", "numberend=8", "other=kept", "linkcolletion=https://opensea.io/collection/saved",
                      "name=Saved", "description=Typed", "price=0.2", "autonumber=True", "polygon=True", "folder=media"},
                     File.ReadAllLines(FilePath))

        ' A fresh window built without OpenForm, so it reads the file exactly as Button4 left it.
        form = New Form_Main()
        form.Show()
        Assert.Equal({"https://opensea.io/collection/saved", "Saved", "Typed", "4", "8", "0.2", "media", "True", "True"}, Fields(form))
        form.Hide()
    End Sub

    <Fact>
    Public Sub SettingsAreReadAndWrittenOnlyInTheirSection()
        ' The same keys in [other] and [more] must be ignored: reading stops matching at the next
        ' header, so the price box stays empty. Writing replaces name=Old in place and inserts
        ' each new key after numberend=2, the last non-empty line of [setting], so the blank line
        ' and [more] stay after them.
        File.WriteAllLines(FilePath, {"[other]", "name=Other", "price=9", "", "[setting]", "name=Old", "numberstart=1", "numberend=2", "", "[more]", "price=8"})
        Dim form As New Form_Main()
        form.Show()
        Assert.Equal({"Old", ""}, {form.TxtName.Text, form.TxtHarga.Text})
        form.TxtName.Text = "New"
        form.Button4.PerformClick()
        form.Hide()
        Assert.Equal({"[other]", "name=Other", "price=9", "", "[setting]", "name=New", "numberstart=1", "numberend=2", "linkcolletion=",
                      "description=", "price=", "autonumber=False", "polygon=False", "folder=", "", "[more]", "price=8"},
                     File.ReadAllLines(FilePath))
    End Sub

    <Fact>
    Public Sub LoadAssetListsTheMediaFilesBesideTheProgram()
        Dim media = Path.Combine(Here, "media")
        If Directory.Exists(media) Then Directory.Delete(media, True)
        Directory.CreateDirectory(Path.Combine(media, "sub"))
        ' Covers the filter the test expects: upper-case extensions and a subfolder are listed,
        ' while notes.txt and BBThumbs.jpg are not, so three rows remain.
        For Each name In {"a.png", "B.JPG", "notes.txt", "BBThumbs.jpg", Path.Combine("sub", "c.Mp4")}
            File.WriteAllText(Path.Combine(media, name), name)
        Next

        Dim form = OpenForm("numberstart=0", "numberend=0", "folder=media")
        form.Button3.PerformClick()
        Dim rows = form.LV1.Items.Cast(Of ListViewItem)().ToList()
        Assert.Equal({"1.", "2.", "3."}, rows.Select(Function(r) r.Text))
        ' Names are sorted before comparing, since the order in which files are found is not
        ' fixed; the name column is the file name without its extension.
        Assert.Equal({"B", "a", "c"}, rows.Select(Function(r) r.SubItems(1).Text).OrderBy(Function(n) n, StringComparer.Ordinal))
        For Each row In rows
            Assert.StartsWith(media & Path.DirectorySeparatorChar, row.SubItems(2).Text)
            Assert.True(File.Exists(row.SubItems(2).Text), row.SubItems(2).Text)
            Assert.Equal(row.SubItems(1).Text, Path.GetFileNameWithoutExtension(row.SubItems(2).Text))
            ' Rows at even indexes (the first, third and so on) are AntiqueWhite; the others keep
            ' the list's own back colour.
            Assert.Equal(If(row.Index Mod 2 = 0, Color.AntiqueWhite, form.LV1.BackColor), row.BackColor)
        Next

        ' The folder box names the folder that is listed.
        Dim chosen = Path.Combine(Here, "chosen")
        Directory.CreateDirectory(chosen)
        File.WriteAllText(Path.Combine(chosen, "d.gif"), "d")
        form.TxtImportLokasi.Text = "chosen"
        form.Button3.PerformClick()
        ' Only d.gif is expected, so a new load replaces the earlier rows rather than adding to
        ' them.
        Assert.Equal({Path.Combine(chosen, "d.gif")}, form.LV1.Items.Cast(Of ListViewItem)().Select(Function(r) r.SubItems(2).Text))

        ' With an empty folder box nothing is listed.
        form.TxtImportLokasi.Text = ""
        ' Cleared first so that an empty list afterwards shows that Button3 added nothing.
        form.LV1.Items.Clear()
        form.Button3.PerformClick()
        Assert.Empty(form.LV1.Items)
        form.Hide()
    End Sub
End Class
