Imports System.Text

''' <summary>
''' Each test builds a fresh Driver, so every test gets its own window, local server, temporary
''' folder and answers for the fake yad.
''' </summary>
Public Class DownloadTests

    ''' <summary>
    ''' The test images are made once and shared, and each saved file is compared byte for byte with
    ''' this array.
    ''' </summary>
    Private Shared ReadOnly Jpeg As Byte() = Driver.ImageBytes(8, 8, Drawing.Imaging.ImageFormat.Jpeg)

    <Fact>
    Public Sub AutoSavesEveryJpegLinkOfThePageWithRefererAndLog()
        Using d As New Driver
            ' There are five links: a quoted relative link, an unquoted one ending in a space, an
            ' absolute URL into /img/, and a .gif and a .png that must not be saved.
            d.Pages("/gallery/index.html") = New KeyValuePair(Of String, Byte())("text/html", Encoding.ASCII.GetBytes(
                "<a href=""one.jpg"">x</a>" & vbLf & "<a href=two.jpeg >x</a>" & vbLf &
                "<a href=""" & d.BaseUrl & "img/three.jpg"">x</a>" & vbLf &
                "<a href=""four.gif"">x</a>" & vbLf & "<a href=""five.png"">x</a>" & vbLf))
            ' Relative links resolve against /gallery/, so one.jpg is served as /gallery/one.jpg;
            ' the .gif and .png paths would get a 404.
            For Each image As String In {"/gallery/one.jpg", "/gallery/two.jpeg", "/img/three.jpg"}
                d.Pages(image) = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            Next
            d.Go(d.BaseUrl & "gallery/index.html")
            ' The fake yad prints this folder, so the folder chooser returns d.Folder.
            d.YadAnswer(d.Folder)
            ' The answer is armed before the click, because PerformClick blocks in the dialog's
            ' modal loop and only the timer can close it.
            d.Answer(Function(dlg) DialogResult.OK)
            d.Find(Of Button)("cmdDLJpgAut").PerformClick()
            d.Pump(Function() d.Queued = 0)

            ' The ordinal sort puts "InetFdmp.log" first, since upper-case letters sort before
            ' lower-case. The exact list shows that the .gif and .png were skipped.
            Assert.Equal({"InetFdmp.log", "one.jpg", "three.jpg", "two.jpeg"}, Directory.GetFiles(d.Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
            Assert.Equal(Jpeg, File.ReadAllBytes(Path.Combine(d.Folder, "two.jpeg")))
            For Each image As String In {"gallery/one.jpg", "gallery/two.jpeg", "img/three.jpg"}
                Assert.Contains("[Download] " & d.BaseUrl & image, d.Log())
                Assert.Contains("[Complete] " & d.BaseUrl & image, d.Log())
                ' Referers is keyed by path with a leading slash, and each image request carried
                ' the gallery page as its Referer.
                Assert.Equal(d.BaseUrl & "gallery/index.html", d.Referers("/" & image))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ManualSavesTheComposedRangeIntoTheChosenFolder()
        Using d As New Driver
            For Each name As String In {"001.jpg", "002.jpg", "003.jpg"}
                d.Pages("/m/" & name) = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            Next
            ' From 1 to 3 with format 000 and sufix .jpg gives 001.jpg, 002.jpg and 003.jpg under
            ' m/.
            d.Manual(d.BaseUrl & "m/", 1, 3, d.Folder)
            d.Pump(Function() d.Queued = 0)

            For Each name As String In {"001.jpg", "002.jpg", "003.jpg"}
                Assert.Equal(Jpeg, File.ReadAllBytes(Path.Combine(d.Folder, name)))
                Assert.Contains("[Complete] " & d.BaseUrl & "m/" & name, d.Log())
                ' Referers holds Nothing when a request carried no Referer header, as manual
                ' downloads do here.
                Assert.Null(d.Referers("/m/" & name))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ManualFromGreaterThanToKeepsComposeOpen()
        Using d As New Driver
            Dim compose As Form = Nothing, keptOpen As Boolean
            ' This answer types From 5 and To 1 and returns None, so it leaves the dialog open.
            ' The second answer, Reply(OK), takes the message box and records its text.
            d.Answer(Function(dlg)
                         Driver.Compose(dlg, 5, 1)
                         compose = dlg
                         Return DialogResult.None
                     End Function, d.Reply(DialogResult.OK))
            ' Ticks in Compose URL's own modal loop once the message box is answered, so it sees
            ' the dialog only if ShowDialog has not returned.
            Dim check As New Timer With {.Interval = 300}
            AddHandler check.Tick, Sub()
                                       If compose Is Nothing Then Return
                                       check.Stop()
                                       ' This is true only if Compose URL is still shown and its
                                       ' start number was not reset.
                                       keptOpen = compose.Visible AndAlso compose.Controls.Find("txtNumberStart", True)(0).Text = "5"
                                       ' Cancel ends the dialog's modal loop, so the PerformClick
                                       ' below can return.
                                       compose.DialogResult = DialogResult.Cancel
                                   End Sub
            check.Start()
            d.Find(Of Button)("cmdDLJpgMan").PerformClick()
            check.Dispose()
            Assert.Equal({"Start Number is greater than End Number"}, d.Messages)
            Assert.True(keptOpen)
            Assert.Equal(0, d.Queued)
        End Using
    End Sub

    <Fact>
    Public Sub ExistingFileIsSkippedAndFailingRequestLoggedWhileTheRestArrives()
        Using d As New Driver
            ' The file is written before the download, so an overwrite would replace "old".
            File.WriteAllText(Path.Combine(d.Folder, "001.jpg"), "old")
            d.Pages("/m/001.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            ' /m/002.jpg is left out of Pages, so the server answers 404 for it.
            d.Pages("/m/003.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Manual(d.BaseUrl & "m/", 1, 3, d.Folder)
            d.Pump(Function() d.Queued = 0)

            Assert.Contains("[File Exists] " & d.BaseUrl & "m/001.jpg", d.Log())
            ' No request is made at all for the file that already exists.
            Assert.False(d.Referers.ContainsKey("/m/001.jpg"))
            Assert.Equal("old", File.ReadAllText(Path.Combine(d.Folder, "001.jpg")))
            Assert.Contains("[Error] " & d.BaseUrl & "m/002.jpg", d.Log())
            Assert.Equal(Jpeg, File.ReadAllBytes(Path.Combine(d.Folder, "003.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub FolderPickedLastStartsTheNextBrowseAndCancelThereQueuesNothing()
        Using d As New Driver
            d.Pages("/m/001.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Manual(d.BaseUrl & "m/", 1, 1, d.Folder)
            d.Pump(Function() d.Queued = 0)
            ' With Nothing, the fake yad prints nothing, which counts as Cancel.
            d.Manual(d.BaseUrl & "m/", 1, 1, Nothing)

            Assert.Equal(0, d.Queued)
            ' YadCalls holds one line per yad call. The first browse starts in HOME, and the
            ' second in the folder picked before.
            Assert.Contains("--filename=" & Environment.GetEnvironmentVariable("HOME") & "/", d.YadCalls(0))
            Assert.Contains("--filename=" & d.Folder & "/", d.YadCalls(1))
        End Using
    End Sub

    <Fact>
    Public Sub CancelStopsTheQueueAndDropsTheTransferInFlight()
        Using d As New Driver
            d.Pages("/slow/001.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Pages("/slow/002.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Manual(d.BaseUrl & "slow/", 1, 2, d.Folder)
            ' The server holds /slow/ answers for 1500 ms, so the title stays at 0% while Cancel
            ' is clicked.
            d.Pump(Function() d.Form.Text = "0% 001.jpg")
            d.Find(Of Button)("cmdCancel").PerformClick()

            Assert.Equal(0, d.Queued)
            Assert.Equal("Canceled: 001.jpg", d.Form.Text)
            Assert.Contains("[Cancel]", d.Log())
            d.Pump(Function() d.Referers.ContainsKey("/slow/001.jpg"))
            ' Waiting 2.5 s, longer than the 1500 ms delay, gives a late response time to be
            ' written if it were not dropped.
            d.Pump(Function() False, 2.5)
            Assert.False(File.Exists(Path.Combine(d.Folder, "001.jpg")))
            Assert.Equal("", d.Find(Of TextBox)("txtHeader").Text)
            Assert.Null(d.Find(Of PictureBox)("picDownLoaded").Image)
            Assert.False(d.Referers.ContainsKey("/slow/002.jpg"))
        End Using
    End Sub

    <Fact>
    Public Sub GoWithItemsQueuedAsksAndYesEmptiesTheQueue()
        Using d As New Driver
            d.Pages("/slow/001.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Pages("/page.html") = New KeyValuePair(Of String, Byte())("text/html", Encoding.ASCII.GetBytes("page"))
            d.Manual(d.BaseUrl & "slow/", 1, 3, d.Folder)
            d.Pump(Function() d.Form.Text = "0% 001.jpg")
            ' Yes answers the question about emptying the queue that the click on GO raises.
            d.Answer(d.Reply(DialogResult.Yes))
            d.Find(Of ComboBox)("cboURL").Text = d.BaseUrl & "page.html"
            d.Find(Of Button)("cmdGO").PerformClick()

            Assert.Equal({"URLs still in que.  Do you want cancel them?"}, d.Messages)
            Assert.Equal(1, d.Queued)
            ' The transfer that was in flight is dropped, and the new URL is still fetched and shown.
            d.Pump(Function() d.Referers.ContainsKey("/slow/001.jpg"))
            ' This waits past the 1500 ms slow answer, so the dropped transfer has had time to
            ' arrive before the checks.
            d.Pump(Function() False, 2)
            Assert.Equal("page", d.Find(Of TextBox)("rtxHTML").Text)
            Assert.True(d.Find(Of TextBox)("rtxHTML").Visible)
            Assert.Equal(0, d.Queued)
            Assert.False(File.Exists(Path.Combine(d.Folder, "001.jpg")))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingWithItemsQueuedLogsProgramTerminated()
        Using d As New Driver
            d.Pages("/slow/001.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Jpeg)
            d.Manual(d.BaseUrl & "slow/", 1, 1, d.Folder)
            d.Pump(Function() d.Form.Text = "0% 001.jpg")
            ' The form closes while 001.jpg is still pending on the server.
            d.Form.Close()

            Assert.Contains("[Program Terminated]", d.Log())
            ' The slow response arrives after the window has closed and before Dispose removes the
            ' folder.
            d.Pump(Function() False, 2)
        End Using
    End Sub

End Class
