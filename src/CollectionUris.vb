' Holds an ordered list of DownloadUri items used as a queue whose head is index 0. RemoveTop
' drops the head, the other properties read from it, and each gives Nothing when the list is
' empty.
Option Strict On
Option Explicit On 

Friend Class CollectionUris
	Inherits System.Collections.CollectionBase

	Public Sub Add(ByVal amember As DownloadUri)
		List.Add(amember)
	End Sub
	Public Sub RemoveTop()
		If Count > 0 Then
			List.RemoveAt(0)
		End If
	End Sub
	Default Public ReadOnly Property Item(ByVal i As Integer) As DownloadUri
		Get
			' An out-of-range index returns Nothing instead of throwing, so the head accessors
			' below only need their Count check.
			If (i > Count - 1) Or (i < 0) Then
				Return Nothing
			Else
				Return CType(List(i), DownloadUri)
			End If
		End Get
	End Property

	Public ReadOnly Property SaveFile() As System.IO.FileInfo
		Get
			If Count = 0 Then
				Return Nothing
			Else
				Return Item(0).SaveFile
			End If
		End Get
	End Property
	Public ReadOnly Property Referer() As Uri
		Get
			If Count = 0 Then
				Return Nothing
			Else
				Return Item(0).Referer
			End If
		End Get
	End Property
	Public ReadOnly Property TopURL() As String
		Get
			If Count > 0 Then
				Return Item(0).AbsoluteUri
			End If
			Return Nothing
		End Get
	End Property
	Public ReadOnly Property TopURLFileName() As String
		Get
			If Count > 0 Then
				Dim segments As String() = Item(0).Segments
				' This is the last path segment of the head, so a path ending in /007.jpg gives
				' 007.jpg.
				Return segments(segments.Length - 1)
			End If
			Return Nothing
		End Get
	End Property

End Class
