' Runs a single-window downloader that fetches URLs one at a time from a queue, shows each result
' as HTML text or as an image thumbnail, and saves items that carry a target file. Typed URLs, JPG
' links chosen from a composed list, and JPG links found in the shown HTML page all go into
' mcolRequestQUE. A timer polls the queue and starts the top item, then stops itself until the
' HttpConnection events for that transfer finish or fail and call DownLoadReset. Saved items
' append their steps to a log file in their target folder, and a cancel flag set by the buttons is
' consumed by the next transfer event.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Net
Imports System.Text
Imports System.IO

''' <summary>
''' The form owns the queue, the HTTP channel and the timer, and each handler only changes these
''' through DownLoadStart and DownLoadReset so that at most one request is active.
''' </summary>
Friend Class frmMain

#Region " Constants "
    Const FORM_CAPTION As String = "INET File Dump: "
    ''' <summary>
    ''' Bounds of the picture box; images larger than either side are scaled to fit inside both.
    ''' </summary>
    Const IMG_HEIGHT_MAX As Integer = 296
    Const IMG_WIDTH_MAX As Integer = 377
    ''' <summary>
    ''' Heights that cmdSize switches between; the small one hides the lower part of the form.
    ''' </summary>
    Const FORM_HEIGHT_SMALL As Integer = 205
    Const FORM_HEIGHT_LARGE As Integer = 508
    Const LOG_FILE_NAME As String = "InetFdmp.log"
    ''' <summary>
    ''' Passed as the append argument to StreamWriter so every log entry adds to the file instead of
    ''' replacing it.
    ''' </summary>
    Const APPEND As Boolean = True
#End Region

#Region " Module Variables "
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below receive the header, progress, completion
    ''' and error events of each transfer.
    ''' </summary>
    Private WithEvents mhttpChannel As HttpConnection
    ''' <summary>
    ''' Download queue; the item at index 0 is the one in flight, and TopURL, TopURLFileName and
    ''' SaveFile all read that item.
    ''' </summary>
    Private mcolRequestQUE As CollectionUris
    ''' <summary>
    ''' Bytes of the last completed response, set by ShowContent and written out again by the
    ''' context-menu save.
    ''' </summary>
    Private mbytShowingContent As Byte()
    ''' <summary>
    ''' Folder chosen last, offered as the start folder of the next folder dialog.
    ''' </summary>
    Private mstrCurrentPath As String = Nothing
    ''' <summary>
    ''' Set by cmdGO and cmdCancel, cleared by the first HeaderReceived or DataReceiving event that
    ''' sees it, and by DownLoadStart.
    ''' </summary>
    Private mblnCancelRequested As Boolean = False
#End Region

#Region " Main "
    ''' <summary>
    ''' Windows Forms, drag and drop and shell folder dialogs need a single-threaded apartment.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region " Form Events "
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The channel is created before any handler can queue a request, since DownLoadStart sends
        ' through it.
        mhttpChannel = New HttpConnection(Me)

        'Initialize Interface
        With cmdGO
            ' GO stays off until the URL text changes, and auto JPG stays off until an HTML page
            ' has been shown.
            .Enabled = False
        End With
        With cmdDLJpgAut
            .Enabled = False
        End With
        With cmdDLJpgMan
            .Enabled = True
        End With
        With picDownLoaded
            .SizeMode = PictureBoxSizeMode.Normal
            .Height = IMG_HEIGHT_MAX
            .Width = IMG_WIDTH_MAX
        End With

        With cmdSize
            .Text = "Small(&S)"
        End With
        With Me
            .Height = FORM_HEIGHT_LARGE
            .Text = FORM_CAPTION
        End With
        With lblFileDisplay
            .Text = Nothing
        End With

        With lblStatus
            .Text = Nothing
        End With

        'Initialize que collection
        mcolRequestQUE = New CollectionUris

        'Initialize module
        DownLoadReset()

    End Sub

    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ' A termination entry is written only when items are still queued and the top one has a
        ' save folder; an empty queue, as after auto shutdown, logs nothing.
        If ((Not mcolRequestQUE.Count <= 0) AndAlso (Not mcolRequestQUE.SaveFile Is Nothing)) Then
            Dim log As StreamWriter = New StreamWriter(IO.Path.Combine(mcolRequestQUE.SaveFile.DirectoryName, LOG_FILE_NAME), APPEND, System.Text.Encoding.Default)
            log.WriteLine(TimeNow() & " [Program Terminated]")
            log.Close()
        End If

    End Sub

#End Region

#Region " Control Events - Main "

    Private Sub cmdGO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGO.Click
        Dim nthLoc As Integer
        Dim resp As DialogResult

        ' The URL is added to the drop-down history only if no item already has exactly this text.
        nthLoc = cboURL.FindStringExact(cboURL.Text)

        If nthLoc < 0 Then
            cboURL.Items.Add(cboURL.Text)
        End If

        ' Saying Yes empties the whole queue before the new URL is added, drops the transfer in
        ' flight as Cancel does and restarts the timer, which that transfer had stopped.
        If Not mcolRequestQUE.Count = 0 Then

            resp = MessageBox.Show("URLs still in que.  Do you want cancel them?", _
                                    "Download in progress", _
                                    MessageBoxButtons.YesNo, _
                                    MessageBoxIcon.Question)
            If resp = DialogResult.No Then
                Return
            Else
                mblnCancelRequested = True
                mcolRequestQUE.Clear()
                DownLoadReset()
            End If
        End If

        Try
            ' A typed URL gets no SaveFile, so it is only fetched and shown, not saved or logged;
            ' the next timer tick starts it if the queue was empty.
            mcolRequestQUE.Add(New DownloadUri(cboURL.Text))
        Catch
            MessageBox.Show("URL cannot be recognized", _
                            "Input Error", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        ' Return if no item in que
        If mcolRequestQUE.Count = 0 Then
            Return
        End If

        mblnCancelRequested = True

        ' The timer is stopped before the queue is cleared so no tick starts a new item between
        ' these steps.
        tmrDownload.Stop()
        Me.Text = "Canceled: " & mcolRequestQUE.TopURLFileName

        ' The cancel entry must be logged before Clear, since SaveFile reads the top item that
        ' Clear removes.
        If mcolRequestQUE.SaveFile IsNot Nothing Then
            Dim log As StreamWriter = New StreamWriter(IO.Path.Combine(mcolRequestQUE.SaveFile.DirectoryName, LOG_FILE_NAME), APPEND, System.Text.Encoding.Default)
            log.WriteLine(TimeNow() & " [Cancel]")
            log.Close()
        End If

        mcolRequestQUE.Clear()

        ' Restarting the timer lets the next tick show the empty count and, when auto shutdown is
        ' checked, close the form.
        DownLoadReset()

    End Sub

    Private Sub cmdDLJpgMan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDLJpgMan.Click

        Dim wUrl As DownloadUri
        Dim dlgComposeUrl As DialogComposeUrl = New DialogComposeUrl
        Dim dfs As DialogFolderSelect
        Dim dlgTargetSelect As DialogTargetSelect = New DialogTargetSelect

        'get prefix
        dlgComposeUrl.Prefix = cboURL.Text

        'Compose
        Do
            ' Cancelling the compose dialog leaves without queueing anything.
            If dlgComposeUrl.ShowDialog = DialogResult.Cancel Then
                dlgComposeUrl.Dispose()
                dlgTargetSelect.Dispose()
                cboURL.Focus()
                Return
            End If

            ' The loop reopens the compose dialog until the target dialog is accepted with at
            ' least one URL selected.
            dlgTargetSelect.List = dlgComposeUrl.ComposedList
        Loop Until dlgTargetSelect.ShowDialog = DialogResult.OK AndAlso dlgTargetSelect.SelectedList.Count > 0


        'Select Folder
        dfs = New DialogFolderSelect(Me)
        With dfs
            .Style = DialogFolderSelect.BffStyles.RestrictToFileSystem Or _
                    DialogFolderSelect.BffStyles.NewDialogStyle
            .TopFolder = DialogFolderSelect.FolderID.Desktop

            If Not mstrCurrentPath Is Nothing Then
                .SetStartFolder(mstrCurrentPath)
            End If

        End With

        If dfs.ShowDialog = DialogResult.Cancel Then
            dlgComposeUrl.Dispose()
            dlgTargetSelect.Dispose()
            dfs.Dispose()
            cboURL.Focus()
            Return
        End If

        'Add to que
        For Each wUrl In dlgTargetSelect.SelectedList
            With wUrl
                ' Each file is named after the last URL segment, e.g. segments "/", "pics/",
                ' "a.jpg" give "a.jpg" in the chosen folder.
                .SaveFile = New FileInfo(IO.Path.Combine(dfs.Path, .Segments(.Segments.Length - 1)))
            End With
            mcolRequestQUE.Add(wUrl)
        Next

        'save last path
        mstrCurrentPath = dfs.Path

        'dispose forms
        dlgComposeUrl.Dispose()
        dlgTargetSelect.Dispose()
        dfs.Dispose()
        cboURL.Focus()


    End Sub

    Private Sub cmdDLJpgAut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDLJpgAut.Click

        Dim wSelect As DownloadUri
        ' The button is enabled only after ShowContent shows an HTML page, and HeaderReceived has
        ' then written the response URI into cboURL; any later edit disables it, so this is the
        ' page's own address.
        Dim wUrl As Uri = New Uri(cboURL.Text)
        Dim colUrl As CollectionUris = New CollectionUris
        Dim dlgFolderSelect As DialogFolderSelect
        Dim dlgTargetSelect As DialogTargetSelect
        Dim mt As Match

        'Extract Href from HTML content
        Dim rx As New Text.RegularExpressions. _
                                        Regex("<\s*a\s*.*?\s*href\s*=\s*" & _
                                        "(?:""(?<1>[^""]+?\.jpg)""" & _
                                        "|""(?<1>[^""]+\.jpeg)""" & _
                                        "|(?<1>\S+\.jpg)|" & _
                                        "(?<1>\S+\.jpeg))\s*.*?>", _
                                        RegexOptions.Singleline _
                                        Or RegexOptions.IgnoreCase)

        ' Each match is an anchor whose href ends in .jpg or .jpeg, quoted or not; for <a
        ' href="pics/x.jpg"> group 1 is "pics/x.jpg", combined with the page URL below.
        mt = rx.Match(rtxHTML.Text)

        While mt.Success
            colUrl.Add(New DownloadUri(wUrl, mt.Groups(1).Value))
            mt = mt.NextMatch
        End While

        dlgTargetSelect = New DialogTargetSelect
        dlgTargetSelect.List = colUrl

        If dlgTargetSelect.ShowDialog = DialogResult.Cancel OrElse _
                dlgTargetSelect.SelectedList.Count <= 0 Then
            dlgTargetSelect.Dispose()
            cboURL.Focus()
            Return
        End If

        'Select Folder
        dlgFolderSelect = New DialogFolderSelect(Me)
        With dlgFolderSelect
            .Style = DialogFolderSelect.BffStyles.RestrictToFileSystem Or _
                    DialogFolderSelect.BffStyles.NewDialogStyle
            .TopFolder = DialogFolderSelect.FolderID.Desktop

            If Not mstrCurrentPath Is Nothing Then
                .SetStartFolder(mstrCurrentPath)
            End If

        End With

        If dlgFolderSelect.ShowDialog = DialogResult.Cancel Then
            dlgTargetSelect.Dispose()
            dlgFolderSelect.Dispose()
            cboURL.Focus()
            Return
        End If

        'Add to que
        For Each wSelect In dlgTargetSelect.SelectedList
            With wSelect
                ' The page URL is kept so DownLoadStart sends it as the Referer header of each
                ' image request.
                .Referer = wUrl
                .SaveFile = New FileInfo(IO.Path.Combine(dlgFolderSelect.Path, .Segments(.Segments.Length - 1)))
            End With
            mcolRequestQUE.Add(wSelect)
        Next

        'save last path
        mstrCurrentPath = dlgFolderSelect.Path
        dlgTargetSelect.Dispose()
        dlgFolderSelect.Dispose()
        cboURL.Focus()

    End Sub

    Private Sub cmdSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSize.Click
        ' The button caption is the state: it names the size the next click switches to, and Load
        ' starts large with "Small(&S)".
        Select Case cmdSize.Text
            Case "Small(&S)"
                cmdSize.Text = "Large(&S)"
                Me.Height = FORM_HEIGHT_SMALL
            Case "Large(&S)"
                cmdSize.Text = "Small(&S)"
                Me.Height = FORM_HEIGHT_LARGE
        End Select
    End Sub
#End Region

#Region " Control Events - URL "

    ''' <summary>
    ''' Programmatic changes count too, so DownLoadStart and HeaderReceived also disable auto JPG
    ''' until ShowContent enables it again.
    ''' </summary>
    Private Sub cboURL_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboURL.TextChanged
        cmdDLJpgAut.Enabled = False
        cmdGO.Enabled = True
    End Sub
    Private Sub cboURL_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboURL.Enter
        ' Selecting the whole text on entry lets a typed or pasted URL replace it at once.
        cboURL.SelectionStart = 0
        cboURL.SelectionLength = cboURL.Text.Length
    End Sub

    Private Sub cboURL_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles cboURL.DragOver

        ' Drops are refused unless the data is a browser URL or exactly one file ending in .url.
        e.Effect = DragDropEffects.None

        If e.Data.GetDataPresent("UniformResourceLocator") Then
            e.Effect = DragDropEffects.Link
        ElseIf e.Data.GetDataPresent("FileDrop") Then

            Dim dropFiles As String()
            Dim wStr As String

            dropFiles = CType(e.Data.GetData("FileDrop"), String())
            If dropFiles.Length > 1 Then
                Return
            End If
            wStr = dropFiles(0)
            If Not wStr.ToLower.EndsWith(".url") Then
                Return
            End If
            e.Effect = DragDropEffects.Link

        End If
    End Sub

    Private Sub cboURL_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles cboURL.DragDrop
        If e.Data.GetDataPresent("UniformResourceLocator") Then
            ' A browser URL drag carries the address in its plain "Text" format.
            cboURL.Text = CType(e.Data.GetData("Text"), String)
        ElseIf e.Data.GetDataPresent("FileDrop") Then

            Dim dropFiles As String()
            Dim wStr As String
            Dim inUrlfile As System.IO.StreamReader

            dropFiles = CType(e.Data.GetData("FileDrop"), String())
            ' Only the first file is read; DragOver has already refused drops of more than one
            ' file or of non-.url files.
            inUrlfile = New System.IO.StreamReader(dropFiles(0), System.Text.Encoding.Default)
            Do
                wStr = inUrlfile.ReadLine
                If wStr Is Nothing Then
                    Exit Do
                End If
                If wStr.StartsWith("BASEURL=") Then
                    ' The text after "BASEURL=" (8 characters) becomes the URL; if no such line
                    ' exists the combo text is left unchanged.
                    cboURL.Text = wStr.Remove(0, 8)
                    Exit Do
                End If
            Loop
            inUrlfile.Close()
        End If
    End Sub


#End Region

#Region " Control Events - ContextMenu "
    Private Sub cmnuSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuSave.Click

        Dim saveDlg As SaveFileDialog = New SaveFileDialog
        With saveDlg
            ' The default name is the file name of the last completed download, which DataReceived
            ' puts in lblFileDisplay.
            .FileName = lblFileDisplay.Text
            .OverwritePrompt = True
            .CheckPathExists = True
            .ValidateNames = True
            Try

                If .ShowDialog = DialogResult.OK Then

                    ' Writes the bytes of the last shown response; any failure in the dialog or
                    ' the write is shown in the message box.
                    SaveContent(New IO.FileInfo(.FileName), mbytShowingContent)

                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, _
                                "Save Error", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
            End Try
        End With
        saveDlg.Dispose()

    End Sub
#End Region

#Region " Control Events Timer - Download "
    Private Sub tmrDownload_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDownload.Tick

        ' The label is updated only when the count changes, and a beep marks the queue becoming
        ' empty.
        If lblQueCount.Text <> mcolRequestQUE.Count.ToString Then
            lblQueCount.Text = mcolRequestQUE.Count.ToString
            If mcolRequestQUE.Count = 0 Then
                Beep()
            End If
        End If

        ' With nothing queued the timer keeps polling, or closes the form when auto shutdown is
        ' checked.
        If mcolRequestQUE.Count = 0 Then
            If chkAutoShutDown.Checked Then
                Me.Close()
            End If
            Return
        End If

        ' DownLoadStart stops the timer, so no further tick starts a request until this transfer
        ' ends.
        DownLoadStart()

    End Sub
#End Region

#Region " Event Diverts - HttpConnection "
    Private Sub mhttpChannel_HeaderReceived(ByVal sender As Object, ByVal e As HttpConEventArgs) Handles mhttpChannel.HeaderReceived

        ' The cancel flag is consumed once and e.Cancel tells the channel to drop the transfer in
        ' progress.
        If mblnCancelRequested Then
            e.Cancel = True
            mblnCancelRequested = False
            Return
        End If

        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
        Dim i As Integer

        ' Each header is listed as "Name: value" on its own line.
        For i = 0 To e.Response.Headers.Count - 1
            sb.Append(e.Response.Headers.Keys(i) & ": ")
            sb.Append(e.Response.Headers(i) & vbCrLf)
        Next

        txtHeader.Text = sb.ToString
        ' The response URI replaces the shown URL, so a redirected request shows the final
        ' address.
        cboURL.Text = e.Response.ResponseUri.AbsoluteUri
    End Sub
    Private Sub mhttpChannel_DataReceiving(ByVal sender As Object, ByVal e As HttpConEventArgs) Handles mhttpChannel.DataReceiving

        If mblnCancelRequested Then
            e.Cancel = True
            mblnCancelRequested = False
            Return
        End If
        If e.Response.ContentLength > 0 Then
            ' Percentage of bytes received so far, e.g. 30000 of 120000 gives 25 and a caption
            ' starting "25% ".
            pbaDownload.Value = CType((e.ResponseStream.Length / e.Response.ContentLength) * 100, Integer)
            Me.Text = pbaDownload.Value.ToString("##0\% ") & mcolRequestQUE.TopURLFileName
        Else
            ' An unknown length (ContentLength not above zero) leaves the bar at 0.
            pbaDownload.Value = 0
        End If
    End Sub

    Private Sub mhttpChannel_DataReceived(ByVal sender As Object, ByVal e As HttpConEventArgs) Handles mhttpChannel.DataReceived

        ' ShowContent copies the stream into mbytShowingContent before both are closed here.
        ShowContent(e.Response, e.ResponseStream, mbytShowingContent)

        e.ResponseStream.Close()
        e.Response.Close()

        ' Only items given a SaveFile, that is JPG picks, are written to disk and logged.
        If mcolRequestQUE.SaveFile IsNot Nothing Then
            SaveContent(mcolRequestQUE.SaveFile, mbytShowingContent)
            Dim log As StreamWriter = New StreamWriter(IO.Path.Combine(mcolRequestQUE.SaveFile.DirectoryName, LOG_FILE_NAME), APPEND, System.Text.Encoding.Default)
            log.WriteLine(TimeNow() & " [Complete] " & mcolRequestQUE.TopURL)
            log.Close()
        End If

        ' The file name is read before RemoveTop, since it comes from the item about to be
        ' removed.
        lblFileDisplay.Text = mcolRequestQUE.TopURLFileName
        mcolRequestQUE.RemoveTop()

        DownLoadReset()

    End Sub

    Private Sub mhttpChannel_ErrorEncountered(ByVal sender As Object, ByVal e As HttpConErrorEventArgs) Handles mhttpChannel.ErrorEncountered

        If mcolRequestQUE.SaveFile IsNot Nothing Then
            Dim log As StreamWriter = New StreamWriter(IO.Path.Combine(mcolRequestQUE.SaveFile.DirectoryName, LOG_FILE_NAME), APPEND, System.Text.Encoding.Default)
            log.WriteLine(TimeNow() & " [Error] " & mcolRequestQUE.TopURL)
            log.Close()
        End If

        ' A failed item is dropped without retry and the timer resumes with the next one.
        mcolRequestQUE.RemoveTop()
        DownLoadReset()

    End Sub

#End Region

#Region " DownLoad "
    Private Sub DownLoadStart()

        Dim httpReq As HttpWebRequest

        ' Stopping first keeps later ticks from starting a second request while this one runs.
        tmrDownload.Stop()
        cboURL.Text = mcolRequestQUE.TopURL
        txtHeader.Text = Nothing

        If mcolRequestQUE.SaveFile IsNot Nothing Then
            ' The log is opened before the exists check and closed on both paths.
            Dim log As StreamWriter = New StreamWriter(IO.Path.Combine(mcolRequestQUE.SaveFile.DirectoryName, LOG_FILE_NAME), APPEND, System.Text.Encoding.Default)
            ' If file already exists then skip
            If (mcolRequestQUE.SaveFile.Exists) Then
                log.WriteLine(TimeNow() & " [File Exists] " & mcolRequestQUE.TopURL)
                mcolRequestQUE.RemoveTop()
                log.Close()
                DownLoadReset()
                Return
            End If
            log.WriteLine(TimeNow() & " [Download] " & mcolRequestQUE.TopURL)
            log.Close()
        End If

        Me.Text = "0% " & mcolRequestQUE.TopURLFileName

        ' The request always goes to the top item, the same one the log entries and captions name.
        httpReq = CType(WebRequest.Create(mcolRequestQUE(0)), HttpWebRequest)
        With httpReq
            ' Credentials are sent only when a user name is entered; the password may be empty.
            If txtUserName.Text <> "" Then
                .Credentials = New NetworkCredential(txtUserName.Text, txtPassWord.Text)
            End If
            If Not (mcolRequestQUE(0).Referer Is Nothing) Then
                .Referer = mcolRequestQUE(0).Referer.AbsoluteUri
            End If

        End With

        ' A cancel that found no transfer in flight is not left for this one. An earlier transfer
        ' still running raises no more events once this request is sent.
        mblnCancelRequested = False
        mhttpChannel.SendRequestGET(httpReq)

    End Sub

    Private Sub DownLoadReset()

        ' Clears the bar and restarts the timer; every end of a transfer, and each skip or cancel,
        ' comes back here so the queue keeps moving.
        pbaDownload.Value = 0
        tmrDownload.Start()

    End Sub

    Private Sub SaveContent(ByVal infSaveFile As FileInfo, ByVal bytContent As Byte())

        ' FileMode.Create replaces any existing file of that name, and Finally closes the writer
        ' even if the write fails.
        Dim bnw As BinaryWriter = New BinaryWriter(infSaveFile.Open(FileMode.Create))
        Try
            bnw.Write(bytContent)
        Finally
            bnw.Close()
        End Try

    End Sub


#End Region

#Region " Show Contents "

    ''' <summary>
    ''' bytContent is ByRef so the caller's field receives the response bytes whatever branch is
    ''' taken; types other than HTML, GIF and JPEG only update those bytes.
    ''' </summary>
    Private Sub ShowContent(ByVal resp As System.Net.HttpWebResponse, ByVal respStream As System.IO.MemoryStream, ByRef bytContent As Byte())

        Dim mt As System.Text.RegularExpressions.Match

        ' Rewound to its first byte. The picture is read from a stream of its own over these bytes,
        ' since the caller closes respStream while the image still needs its stream.
        respStream.Position = 0

        'move to array
        bytContent = respStream.ToArray

        'HTML item?
        If (resp.ContentType.ToLower.StartsWith("text/html")) Then

            With rtxHTML
                ' HTML and images share the same area, so each branch shows its control and hides
                ' the other.
                .Visible = True
            End With

            With picDownLoaded
                .Visible = False
            End With

            Dim strHTML As String
            Dim strCharSet As String
            'find charset from contenttype
            Dim rxContenttypeHeader As New Text.RegularExpressions. _
                    Regex("(?<=charset=""?)[^"";\s]+", _
                    RegexOptions.IgnoreCase Or _
                    RegexOptions.Multiline)

            ' The name after "charset=" in the Content-Type, without quotes or the parameters after it.
            mt = rxContenttypeHeader.Match(resp.ContentType)

            If mt.Success Then
                ' For a Content-Type of text/html; charset="utf-8" the match is utf-8.
                strCharSet = mt.Groups(0).Value
            Else
                'find charset from meta tags

                'Scan HTML content
                strHTML = System.Text.Encoding.ASCII.GetString(bytContent)

                'Extract CharSet from Meta content version
                Dim rxMetaContentVersion As New Text.RegularExpressions. _
                                                Regex("<\s*meta\s*.*\s*content\s*=\s*" & _
                                                """.*\s*charset\s*=\s*(?<1>[^"";\s]+)[^""]*"".*>", _
                                                RegexOptions.IgnoreCase Or _
                                                RegexOptions.Multiline)

                ' Matches a one-line meta tag, as . does not cross newlines; content="text/html;
                ' charset=iso-8859-1" gives iso-8859-1 in group 1.
                mt = rxMetaContentVersion.Match(strHTML)
                If mt.Success Then
                    strCharSet = mt.Groups(1).Value
                Else
                    strCharSet = Nothing
                End If
            End If

            If strCharSet Is Nothing Then
                ' With no charset from the header or a meta tag, the system default encoding
                ' decodes the page.
                strHTML = System.Text.Encoding.Default.GetString(bytContent)
            Else
                ' GetEncoding throws if the charset name is not recognised; the default is used then.
                Try
                    strHTML = System.Text.Encoding.GetEncoding(strCharSet).GetString(bytContent)
                Catch ex As ArgumentException
                    strHTML = System.Text.Encoding.Default.GetString(bytContent)
                End Try
            End If

            'Replace newline character to matching pair just to be handled by textbox
            strHTML = System.Text.RegularExpressions. _
                                        Regex.Replace(strHTML, _
                                        "(?<f>[^\r\n])(?:\n)", _
                                        "${f}" & vbCrLf)
            'Put the result into TextBox
            rtxHTML.Text = strHTML

            'Activate automatic image download
            cmdDLJpgAut.Enabled = True

        ElseIf ((resp.ContentType.ToLower.StartsWith("image/gif")) Or _
                (resp.ContentType.ToLower.StartsWith("image/jpeg"))) Then

            Dim intH, intW As Integer

            rtxHTML.Visible = False

            'Thumb Image
            With picDownLoaded
                ' The box is kept hidden while its mode and size change and is shown once at the
                ' end.
                .Visible = False
                ' AutoSize sizes the box once shown; the check reads the image's own natural size.
                .SizeMode = PictureBoxSizeMode.AutoSize
                ' Images within both bounds keep AutoSize and show at natural size.
                .Image = System.Drawing.Image.FromStream(New MemoryStream(bytContent))

                If .Image.Width > IMG_WIDTH_MAX Or _
                        .Image.Height > IMG_HEIGHT_MAX Then


                    ' Larger images are stretched into a box of the same aspect ratio that fits
                    ' inside the bounds.
                    .SizeMode = PictureBoxSizeMode.StretchImage
                    intH = .Image.Height
                    intW = .Image.Width


                    'Resize
                    If (intW / intH) > (IMG_WIDTH_MAX / IMG_HEIGHT_MAX) Then
                        .Width = IMG_WIDTH_MAX
                        .Height = CType(IMG_WIDTH_MAX * intH / intW, Integer)
                    Else
                        .Height = IMG_HEIGHT_MAX
                        .Width = CType(IMG_HEIGHT_MAX * intW / intH, Integer)
                    End If

                End If


                .Visible = True
            End With


        End If

    End Sub

#End Region

#Region " Support Functions "

    ''' <summary>
    ''' Escaped slashes and colons stay literal whatever the culture's separators; hh is a 12-hour
    ''' clock with no AM/PM marker.
    ''' </summary>
    Private Function TimeNow() As String

        Return Date.Now.ToString("yyyy\/MM\/dd hh\:mm\:ss")

    End Function

#End Region

End Class
