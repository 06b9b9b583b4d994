Imports System.Net
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Shows frmMain as Sub Main does, serves pages from 127.0.0.1, answers the dialogs a path opens
''' and stands in for yad, the folder chooser behind stubs/.
''' </summary>
Friend Class Driver
    Implements IDisposable

    Public ReadOnly Form As New frmMain
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Public ReadOnly BaseUrl As String
    ''' <summary>Path to content type and body; other paths answer 404. Under /slow/ the answer waits.</summary>
    Public ReadOnly Pages As New Dictionary(Of String, KeyValuePair(Of String, Byte()))
    ''' <summary>Path of each request served to the Referer it carried.</summary>
    Public ReadOnly Referers As New Concurrent.ConcurrentDictionary(Of String, String)
    Private ReadOnly mListener As New HttpListener
    Private Shared ReadOnly YadScript As String = Path.Combine(Path.GetTempPath(), "fake-yad-bin", "yad")

    Public Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        BaseUrl = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        mListener.Prefixes.Add(BaseUrl)
        mListener.Start()
        Dim server As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        server.Start()
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory(Path.GetDirectoryName(YadScript))
        File.WriteAllText(YadScript, "#!/bin/sh" & vbLf & "echo ""$@"" >> ""$0.args""" & vbLf & "[ -s ""$0.answer"" ] && cat ""$0.answer""" & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & YadScript).WaitForExit()
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(Path.GetDirectoryName(YadScript) & ":") Then
            Environment.SetEnvironmentVariable("PATH", Path.GetDirectoryName(YadScript) & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        YadAnswer(Nothing)
        File.Delete(YadScript & ".args")
        Form.Show()
    End Sub

    Private Sub Serve()
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = mListener.GetContext()
            Catch
                Return
            End Try
            Dim worker As New Threading.Thread(Sub() Respond(ctx)) With {.IsBackground = True}
            worker.Start()
        Loop
    End Sub

    ''' <summary>Answers one request on a thread of its own, so a slow one holds up no other.</summary>
    Private Sub Respond(ByVal ctx As HttpListenerContext)
        Dim page As KeyValuePair(Of String, Byte()) = Nothing
        Referers(ctx.Request.Url.AbsolutePath) = ctx.Request.Headers("Referer")
        If ctx.Request.Url.AbsolutePath.StartsWith("/slow/") Then Threading.Thread.Sleep(1500)
        If Pages.TryGetValue(ctx.Request.Url.AbsolutePath, page) Then
            ctx.Response.ContentType = page.Key
            ctx.Response.ContentLength64 = page.Value.Length
            ctx.Response.OutputStream.Write(page.Value, 0, page.Value.Length)
        Else
            ctx.Response.StatusCode = 404
        End If
        Try
            ctx.Response.Close()
        Catch
        End Try
    End Sub

    ''' <summary>The folder the fake yad prints, or Nothing for Cancel.</summary>
    Public Sub YadAnswer(ByVal chosen As String)
        File.WriteAllText(YadScript & ".answer", If(chosen Is Nothing, "", chosen & vbLf))
    End Sub

    Public ReadOnly Property YadCalls() As String()
        Get
            Return File.ReadAllLines(YadScript & ".args")
        End Get
    End Property

    ''' <summary>
    ''' Clicks Manual with the URL box set to the prefix, composes From..To with format 000 and
    ''' sufix .jpg, takes every target and lets the fake yad pick the folder (Nothing: Cancel).
    ''' </summary>
    Public Sub Manual(ByVal prefix As String, ByVal numberFrom As Integer, ByVal numberTo As Integer, ByVal chosen As String)
        YadAnswer(chosen)
        Find(Of ComboBox)("cboURL").Text = prefix
        Answer(Function(dlg) Compose(dlg, numberFrom, numberTo), Function(dlg) DialogResult.OK)
        Find(Of Button)("cmdDLJpgMan").PerformClick()
    End Sub

    ''' <summary>Fills Compose URL, clicks its OK and returns what the dialog then holds.</summary>
    Public Shared Function Compose(ByVal dlg As Form, ByVal numberFrom As Integer, ByVal numberTo As Integer) As DialogResult
        dlg.Controls.Find("txtNumberStart", True)(0).Text = numberFrom.ToString()
        dlg.Controls.Find("txtNumberEnd", True)(0).Text = numberTo.ToString()
        dlg.Controls.Find("txtFormat", True)(0).Text = "000"
        dlg.Controls.Find("txtSufix", True)(0).Text = ".jpg"
        CType(dlg.Controls.Find("cmdOk", True)(0), Button).PerformClick()
        Return dlg.DialogResult
    End Function

    Public Shared Function ImageBytes(ByVal width As Integer, ByVal height As Integer, ByVal format As Drawing.Imaging.ImageFormat) As Byte()
        Using bmp As New Drawing.Bitmap(width, height), ms As New MemoryStream
            bmp.Save(ms, format)
            Return ms.ToArray()
        End Using
    End Function

    Public Function Find(Of T As Control)(ByVal name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Public ReadOnly Property Queued() As Integer
        Get
            Dim queue As Object = GetType(frmMain).GetField("mcolRequestQUE", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
            Return CType(queue, CollectionUris).Count
        End Get
    End Property

    Public Function Log() As String
        Return File.ReadAllText(Path.Combine(Folder, "InetFdmp.log"))
    End Function

    ''' <summary>Pumps the form's messages until the condition holds, ten seconds at most.</summary>
    Public Sub Pump(ByVal done As Func(Of Boolean), Optional ByVal seconds As Double = 10)
        Dim stopAt As Date = Date.Now.AddSeconds(seconds)
        Do Until done() OrElse Date.Now > stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>Types the URL, clicks GO and pumps until the queue is empty.</summary>
    Public Sub Go(ByVal url As String)
        Find(Of ComboBox)("cboURL").Text = url
        Find(Of Button)("cmdGO").PerformClick()
        Pump(Function() Queued = 0)
    End Sub

    ''' <summary>
    ''' Answers each window the next click opens, in order, with the result its answer returns.
    ''' Every answer has its own timer, since Mono does not tick a timer again while its tick
    ''' handler waits in a nested modal loop (a message box opened by a click in an answer).
    ''' </summary>
    Public Sub Answer(ByVal ParamArray answers As Func(Of Form, DialogResult)())
        Dim answered As New List(Of Form)
        For index As Integer = 0 To answers.Length - 1
            Dim turn As Integer = index
            Dim timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick,
                Sub()
                    If answered.Count <> turn Then Return
                    For Each open As Form In Application.OpenForms
                        If open IsNot Form AndAlso open.Visible AndAlso Not answered.Contains(open) Then
                            answered.Add(open)
                            timer.Stop()
                            open.DialogResult = answers(turn)(open)
                            Return
                        End If
                    Next
                End Sub
            timer.Start()
        Next
    End Sub

    ''' <summary>The texts of the message boxes answered by Reply, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    ''' <summary>
    ''' An answer for a message box: keeps its text (Mono's MessageBoxForm holds it in
    ''' msgbox_text) and gives it the result.
    ''' </summary>
    Public Function Reply(ByVal result As DialogResult) As Func(Of Form, DialogResult)
        Return Function(box)
                   Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                   Return result
               End Function
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not Form.IsDisposed Then Form.Dispose()
        mListener.Close()
        Directory.Delete(Folder, True)
    End Sub
End Class
