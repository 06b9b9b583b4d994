Imports System.Drawing
Imports System.Text

''' <summary>
''' Each test checks how the main window looks and acts, driving it through Driver against pages
''' served on 127.0.0.1.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub StartOpensLargeWindowWithIconAndOnlyManualEnabled()
        Using d As New Driver
            ' The title has nothing after the colon because no URL has been loaded yet.
            Assert.Equal("INET File Dump: ", d.Form.Text)
            Assert.Equal(16, d.Form.Icon.Width)
            Assert.False(d.Find(Of Button)("cmdGO").Enabled)
            Assert.False(d.Find(Of Button)("cmdDLJpgAut").Enabled)
            Assert.True(d.Find(Of Button)("cmdDLJpgMan").Enabled)
            ' 508 is the large height; cmdSize switches between it and 205.
            Assert.Equal(508, d.Form.Height)
        End Using
    End Sub

    <Fact>
    Public Sub GoShowsHeadersAndHtmlTextAndEnablesAuto()
        Using d As New Driver
            ' The charset comes only from the header. The é in the body survives only if the body
            ' is decoded as UTF-8.
            d.Pages("/page.html") = New KeyValuePair(Of String, Byte())("text/html; charset=utf-8", Encoding.UTF8.GetBytes("<html>caf" & ChrW(233) & "</html>"))
            d.Go(d.BaseUrl & "page.html")
            ' Going to the same URL twice still leaves a single item in the URL list.
            d.Go(d.BaseUrl & "page.html")
            Assert.Contains("Content-Type: text/html; charset=utf-8", d.Find(Of TextBox)("txtHeader").Text)
            Assert.Equal("<html>caf" & ChrW(233) & "</html>", d.Find(Of TextBox)("rtxHTML").Text)
            Assert.True(d.Find(Of Button)("cmdDLJpgAut").Enabled)
            Assert.Equal({d.BaseUrl & "page.html"}, d.Find(Of ComboBox)("cboURL").Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub GoScalesALargeJpegDownKeepingItsAspect()
        Using d As New Driver
            d.Pages("/big.jpg") = New KeyValuePair(Of String, Byte())("image/jpeg", Driver.ImageBytes(800, 400, Imaging.ImageFormat.Jpeg))
            d.Go(d.BaseUrl & "big.jpg")
            Dim pic As PictureBox = d.Find(Of PictureBox)("picDownLoaded")
            ' The picture is shown only once loading has finished, so the test waits until it is
            ' visible.
            d.Pump(Function() pic.Visible)
            ' The 800 by 400 image keeps its 2:1 shape: a width of 377 gives 188.5, shown as 188.
            Assert.Equal(New Size(377, 188), pic.Size)
            Assert.False(d.Find(Of TextBox)("rtxHTML").Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CharsetComesFromTheMetaTagWhenContentTypeHasNone()
        Using d As New Driver
            Dim html As String = "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1"">caf" & ChrW(233)
            ' The header has no charset, so only the meta tag can name Latin-1.
            d.Pages("/latin.html") = New KeyValuePair(Of String, Byte())("text/html", Encoding.GetEncoding("iso-8859-1").GetBytes(html))
            d.Go(d.BaseUrl & "latin.html")
            Assert.Equal(html, d.Find(Of TextBox)("rtxHTML").Text)
        End Using
    End Sub

    <Fact>
    Public Sub CharsetNameIsReadWithoutQuotesOrTrailingParametersAndAnUnknownOneFallsBack()
        Using d As New Driver
            Dim latin As Encoding = Encoding.GetEncoding("iso-8859-1")
            d.Pages("/quoted.html") = New KeyValuePair(Of String, Byte())("text/html; charset=""iso-8859-1""", latin.GetBytes("caf" & ChrW(233)))
            d.Pages("/params.html") = New KeyValuePair(Of String, Byte())("text/html; charset=iso-8859-1; format=flowed", latin.GetBytes("caf" & ChrW(233)))
            Dim meta As String = "<meta http-equiv=""Content-Type"" content=""text/html; charset=iso-8859-1; x=y"">caf" & ChrW(233)
            d.Pages("/meta.html") = New KeyValuePair(Of String, Byte())("text/html", latin.GetBytes(meta))
            ' x-no-such is not a known encoding. The body is plain ASCII, so it reads the same
            ' under whatever fallback is used.
            d.Pages("/unknown.html") = New KeyValuePair(Of String, Byte())("text/html; charset=x-no-such", Encoding.ASCII.GetBytes("plain"))
            d.Go(d.BaseUrl & "quoted.html")
            Assert.Equal("caf" & ChrW(233), d.Find(Of TextBox)("rtxHTML").Text)
            d.Go(d.BaseUrl & "params.html")
            Assert.Equal("caf" & ChrW(233), d.Find(Of TextBox)("rtxHTML").Text)
            d.Go(d.BaseUrl & "meta.html")
            Assert.Equal(meta, d.Find(Of TextBox)("rtxHTML").Text)
            d.Go(d.BaseUrl & "unknown.html")
            Assert.Equal("plain", d.Find(Of TextBox)("rtxHTML").Text)
        End Using
    End Sub

    <Fact>
    Public Sub UnparsableUrlIsReportedAndNothingIsQueued()
        Using d As New Driver
            d.Answer(d.Reply(DialogResult.OK))
            ' Go's pump ends at once here, because nothing is ever queued.
            d.Go("not a url")
            Assert.Equal({"URL cannot be recognized"}, d.Messages)
            Assert.Equal(0, d.Queued)
        End Using
    End Sub

    <Fact>
    Public Sub FailingRequestIsDroppedAndTheNextGoStillWorks()
        Using d As New Driver
            d.Pages("/ok.html") = New KeyValuePair(Of String, Byte())("text/html", Encoding.ASCII.GetBytes("fine"))
            ' The server answers 404 for this path, so no header text is shown.
            d.Go(d.BaseUrl & "missing.html")
            Assert.Equal("", d.Find(Of TextBox)("txtHeader").Text)
            d.Go(d.BaseUrl & "ok.html")
            Assert.Equal("fine", d.Find(Of TextBox)("rtxHTML").Text)
        End Using
    End Sub

    <Fact>
    Public Sub DroppingAUrlFileSetsTheUrlBoxFromItsBaseUrlLine()
        Using d As New Driver
            Dim urlFile As String = Path.Combine(d.Folder, "link.url")
            ' The .url file is in INI form, and only its BASEURL line gives the URL.
            File.WriteAllText(urlFile, "[DEFAULT]" & vbCrLf & "BASEURL=http://example.test/a.html" & vbCrLf)
            Dim data As New DataObject("FileDrop", New String() {urlFile})
            Dim e As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Dim cbo As ComboBox = d.Find(Of ComboBox)("cboURL")
            ' OnDragOver and OnDragDrop are protected, so they are called through reflection with
            ' the same event arguments.
            GetType(Control).GetMethod("OnDragOver", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbo, {e})
            Assert.Equal(DragDropEffects.Link, e.Effect)
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cbo, {e})
            Assert.Equal("http://example.test/a.html", cbo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheBytesLastShown()
        Using d As New Driver
            Dim gif As Byte() = Driver.ImageBytes(20, 10, Imaging.ImageFormat.Gif)
            d.Pages("/small.gif") = New KeyValuePair(Of String, Byte())("image/gif", gif)
            d.Go(d.BaseUrl & "small.gif")
            Dim target As String = Path.Combine(d.Folder, "saved.gif")
            d.Answer(Function(dlg)
                         Dim controls As Control() = dlg.Controls.Cast(Of Control)().ToArray()
                         ' The save dialog's name box starts as "small.gif" and is replaced with
                         ' the full target path before Save is clicked.
                         controls.First(Function(c) c.Text = "small.gif").Text = target
                         CType(controls.First(Function(c) c.Text = "Save"), Button).PerformClick()
                         Return DialogResult.OK
                     End Function)
            d.Form.cmnuSave.PerformClick()
            Assert.Equal(gif, File.ReadAllBytes(target))
        End Using
    End Sub

    <Fact>
    Public Sub SizeButtonTogglesTheWindowHeightAndItsText()
        Using d As New Driver
            Dim size As Button = d.Find(Of Button)("cmdSize")
            size.PerformClick()
            Assert.Equal(205, d.Form.Height)
            ' The button text names the size that the next click will switch to.
            Assert.Equal("Large(&S)", size.Text)
            size.PerformClick()
            Assert.Equal(508, d.Form.Height)
            Assert.Equal("Small(&S)", size.Text)
        End Using
    End Sub

    <Fact>
    Public Sub AutoShutDownClosesTheWindowOnceTheQueueIsEmpty()
        Using d As New Driver
            d.Find(Of CheckBox)("chkAutoShutDown").Checked = True
            ' With nothing queued, checking auto shutdown closes the window within the 3 s pump.
            d.Pump(Function() d.Form.IsDisposed, 3)
            Assert.True(d.Form.IsDisposed)
        End Using
    End Sub

End Class
