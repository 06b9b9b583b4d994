''' <summary>
''' Uri that also carries the page it was linked from and the file it should be saved to; both stay
''' Nothing until set.
''' </summary>
Friend Class DownloadUri
    Inherits Uri

    Private minfSaveFile As IO.FileInfo = Nothing
    Private muriReferer As Uri = Nothing

    Public Sub New(ByVal strURL As String)
        MyBase.New(strURL)
    End Sub

    ''' <summary>
    ''' Resolves relativeUri against baseUri, as Uri does.
    ''' </summary>
    Public Sub New(ByVal baseUri As Uri, ByVal relativeUri As String)
        MyBase.New(baseUri, relativeUri)
    End Sub

    Public Property Referer() As Uri
        Get
            Return muriReferer
        End Get
        Set(ByVal Value As Uri)
            muriReferer = Value
        End Set
    End Property

    Public Property SaveFile() As System.IO.FileInfo
        Get
            Return minfSaveFile
        End Get
        Set(ByVal Value As System.IO.FileInfo)
            minfSaveFile = Value
        End Set
    End Property
End Class
