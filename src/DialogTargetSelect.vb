''' <summary>
''' Dialog that shows DownloadUri targets in lstTargets, all selected when it loads. A caller hands
''' in a collection through List and reads back either every entry through List or only the entries
''' the user left selected through SelectedList.
''' </summary>
Friend Class DialogTargetSelect

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Property List() As CollectionUris
        Get
            Dim urisTargets As New CollectionUris
            Dim i As Integer
            With lstTargets
                If .Items.Count > 0 Then
                    For i = 0 To .Items.Count - 1
                        ' Each item is cast to DownloadUri, so the list must hold only DownloadUri
                        ' objects.
                        urisTargets.Add(CType(.Items.Item(i), DownloadUri))
                    Next
                End If
            End With
            Return urisTargets
        End Get
        Set(ByVal Value As CollectionUris)

            ' An empty collection leaves the current items in place instead of clearing them.
            If Value.Count = 0 Then Return

            lstTargets.Items.Clear()

            Dim i As Integer
            For i = 0 To Value.Count - 1
                lstTargets.Items.Add(Value(i))
            Next

        End Set
    End Property

    Public ReadOnly Property SelectedList() As CollectionUris
        Get
            Dim urisTargets As New CollectionUris
            Dim i As Integer
            With lstTargets
                If .SelectedItems.Count > 0 Then
                    For i = 0 To .SelectedItems.Count - 1
                        urisTargets.Add(CType(.SelectedItems.Item(i), DownloadUri))
                    Next
                End If
            End With
            Return urisTargets
        End Get
    End Property

    Private Sub DialogTargetSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'select all
        Dim i As Integer
        With lstTargets
            For i = 0 To .Items.Count - 1
                .SetSelected(i, True)
            Next
        End With
    End Sub

End Class
