' Builds a numbered series of download addresses from a prefix, a number format and a suffix, over
' an inclusive range the user types. cmdOk_Click checks the inputs and fills a new CollectionUris
' that callers read through ComposedList. Load copies the fields into the text boxes, so values
' accepted earlier come back when the same instance is shown again.
Option Strict On
Option Explicit On 
Friend Partial Class DialogComposeUrl
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

	''' <summary>
	''' These are the defaults shown on the first Load, and cmdOk_Click overwrites them.
	''' </summary>
	Private mintNumberStart As Integer = 1
	Private mintNumberEnd As Integer = 100
	Private mstrFormat As String = "###"
	Private mstrPrefix As String = "http://sample/"
	Private mstrSufix As String = ".jpg"
	Private colComposedUrls As CollectionUris

	Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
		Dim i As Integer
		Try
			mintNumberStart = CInt(txtNumberStart.Text)
		Catch
			MessageBox.Show("Invalid Start Number", "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			' The dialog stays open after an error: only a fully built list sets DialogResult to OK.
			Me.DialogResult = Windows.Forms.DialogResult.None
			Exit Sub
		End Try

		Try
			mintNumberEnd = CInt(txtNumberEnd.Text)
		Catch
			MessageBox.Show("Invalid End Number", "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Me.DialogResult = Windows.Forms.DialogResult.None
			Exit Sub
		End Try

		' Equal start and end numbers are allowed and yield a single address.
		If mintNumberStart > mintNumberEnd Then
			MessageBox.Show("Start Number is greater than End Number", "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Me.DialogResult = Windows.Forms.DialogResult.None
			Exit Sub
		End If

		colComposedUrls = New CollectionUris()

		' With prefix p/, format 000 and suffix .jpg, i = 7 becomes p/007.jpg. The # placeholder
		' does not pad, so format ### gives p/7.jpg.
		For i = mintNumberStart To mintNumberEnd
			Try
				colComposedUrls.Add(New DownloadUri(txtPrefix.Text + Format(i, txtFormat.Text) + txtSufix.Text))
			Catch
				MessageBox.Show("Format Check Failure", "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Me.DialogResult = Windows.Forms.DialogResult.None
				Exit Sub
			End Try
		Next i
		' The text settings are stored only after every address was built, so a rejected format
		' never becomes the next default.
		mstrPrefix = txtPrefix.Text
		mstrSufix = txtSufix.Text
		mstrFormat = txtFormat.Text
		Me.DialogResult = Windows.Forms.DialogResult.OK
	End Sub
	Private Sub DialogComposeUrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		txtPrefix.Text = mstrPrefix
		txtNumberStart.Text = mintNumberStart.ToString()
		txtNumberEnd.Text = mintNumberEnd.ToString()
		txtFormat.Text = mstrFormat
		txtSufix.Text = mstrSufix
	End Sub
	Public ReadOnly Property ComposedList() As CollectionUris
		Get
			Return colComposedUrls
		End Get
	End Property
	''' <summary>
	''' Selecting all the text on focus lets a typed value replace the old one.
	''' </summary>
	Private Sub TextBox_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormat.Enter, txtNumberEnd.Enter, txtNumberStart.Enter
		With CType(sender, System.Windows.Forms.TextBox)
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	''' <summary>
	''' Only 0, # and Backspace are accepted, which limits formats to digit placeholders.
	''' </summary>
	Private Sub txtFormat_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFormat.KeyPress
		Select Case e.KeyChar
			Case ControlChars.Back
			Case "0"c
			Case "#"c
			Case Else
				e.Handled = True
		End Select
	End Sub

	''' <summary>
	''' Only digits and Backspace are accepted, so a minus sign cannot be typed. CInt can still fail
	''' on an empty box or a value beyond Integer range, and the Catch blocks report that.
	''' </summary>
	Private Sub txtNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumberEnd.KeyPress, txtNumberStart.KeyPress
		Select Case e.KeyChar
			Case ControlChars.Back
			Case "0"c To "9"c
			Case Else
				e.Handled = True
		End Select
	End Sub

	''' <summary>
	''' Set this before showing the dialog, because Load copies it into txtPrefix.
	''' </summary>
	Public WriteOnly Property Prefix() As String
		Set(ByVal Value As String)
			mstrPrefix = Value
		End Set
	End Property

End Class
