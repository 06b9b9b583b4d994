Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Threading

''' <summary>
''' Sends a GET in the background and raises its events on the owner's thread, so handlers may
''' touch controls. A handler that sets Cancel closes the response, and no further event comes
''' for that request. The same holds for a request once a later one is sent.
''' </summary>
Friend Class HttpConnection

    ''' <summary>
    ''' Bytes read from the response stream between two DataReceiving events.
    ''' </summary>
    Private Const BUFFER_SIZE As Integer = 8192

    Public Event HeaderReceived(ByVal sender As Object, ByVal e As HttpConEventArgs)
    Public Event DataReceiving(ByVal sender As Object, ByVal e As HttpConEventArgs)
    Public Event DataReceived(ByVal sender As Object, ByVal e As HttpConEventArgs)
    Public Event ErrorEncountered(ByVal sender As Object, ByVal e As HttpConErrorEventArgs)

    Private mobjOwner As ISynchronizeInvoke
    ''' <summary>
    ''' The request sent last; only its events are raised. Read and written on the owner's thread.
    ''' </summary>
    Private mobjCurrent As Object

    Public Sub New(ByVal objOwner As ISynchronizeInvoke)
        mobjOwner = objOwner
    End Sub

    ''' <summary>
    ''' Returns at once; the request runs on a background thread of its own.
    ''' </summary>
    Public Sub SendRequestGET(ByVal httpReq As HttpWebRequest)
        mobjCurrent = httpReq
        Dim thrReceive As New Thread(AddressOf Receive)
        thrReceive.IsBackground = True
        thrReceive.Start(httpReq)
    End Sub

    Private Sub Receive(ByVal objRequest As Object)

        Dim resp As HttpWebResponse = Nothing
        Dim e As HttpConEventArgs
        Dim bytBuffer(BUFFER_SIZE - 1) As Byte
        Dim intRead As Integer

        Try
            resp = CType(CType(objRequest, HttpWebRequest).GetResponse(), HttpWebResponse)
            e = New HttpConEventArgs(resp, New MemoryStream)

            mobjOwner.Invoke(New Action(Sub() If objRequest Is mobjCurrent Then RaiseEvent HeaderReceived(Me, e) Else e.Cancel = True), Nothing)
            If e.Cancel Then
                resp.Close()
                Return
            End If

            Using respStream As Stream = resp.GetResponseStream()
                Do
                    intRead = respStream.Read(bytBuffer, 0, BUFFER_SIZE)
                    If intRead <= 0 Then Exit Do
                    e.ResponseStream.Write(bytBuffer, 0, intRead)

                    mobjOwner.Invoke(New Action(Sub() If objRequest Is mobjCurrent Then RaiseEvent DataReceiving(Me, e) Else e.Cancel = True), Nothing)
                    If e.Cancel Then
                        resp.Close()
                        Return
                    End If
                Loop
            End Using

            ' The handler owns the response and the stream from here, and closes both.
            mobjOwner.Invoke(New Action(Sub() If objRequest Is mobjCurrent Then RaiseEvent DataReceived(Me, e) Else resp.Close()), Nothing)

        Catch ex As Exception
            If resp IsNot Nothing Then resp.Close()
            Try
                mobjOwner.Invoke(New Action(Sub() If objRequest Is mobjCurrent Then RaiseEvent ErrorEncountered(Me, New HttpConErrorEventArgs)), Nothing)
            Catch
                ' The owner has closed, so the request ends quietly.
            End Try
        End Try

    End Sub

End Class

''' <summary>
''' ResponseStream holds every byte received so far.
''' </summary>
Friend Class HttpConEventArgs
    Inherits EventArgs

    Private mresResponse As HttpWebResponse
    Private mmsResponseStream As MemoryStream
    Private mblnCancel As Boolean = False

    Public Sub New(ByVal resResponse As HttpWebResponse, ByVal msResponseStream As MemoryStream)
        mresResponse = resResponse
        mmsResponseStream = msResponseStream
    End Sub

    Public ReadOnly Property Response() As HttpWebResponse
        Get
            Return mresResponse
        End Get
    End Property

    Public ReadOnly Property ResponseStream() As MemoryStream
        Get
            Return mmsResponseStream
        End Get
    End Property

    ''' <summary>
    ''' Set by a handler to drop the transfer.
    ''' </summary>
    Public Property Cancel() As Boolean
        Get
            Return mblnCancel
        End Get
        Set(ByVal Value As Boolean)
            mblnCancel = Value
        End Set
    End Property

End Class

''' <summary>
''' Raised once when a request or its read fails.
''' </summary>
Friend Class HttpConErrorEventArgs
    Inherits EventArgs
End Class
