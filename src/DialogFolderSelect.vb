' Wraps the shell's folder browser. Callers choose a root folder, style flags, a title and
' optionally a start folder, then call ShowDialog. ShowDialog builds a BROWSEINFO, runs the modal
' SHBrowseForFolder and stores the chosen path and display name for Path and DisplayName. While
' the dialog is open, BrowseFolderCallback moves the selection to the start folder at
' initialization and echoes each newly selected path into the status text. The start folder is
' held either as a path string or as a shell ID list, never both, and that ID list belongs to the
' instance until it is replaced or Dispose frees it. Every public member except the constructor
' and Dispose throws ObjectDisposedException once the instance is disposed.
Option Strict

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Text

Friend Class DialogFolderSelect : Implements IDisposable

    ''' <summary>
    ''' Bit flags passed unchanged as BROWSEINFO.ulFlags, so they combine with Or; NewUserInterface
    ''' is &amp;H40 Or &amp;H10 = &amp;H50.
    ''' </summary>
    Public Enum BffStyles
        RestrictToFileSystem = &H1
        RestrictToDomain = &H2
        ShowStatusText = &H4
        RestrictToSubFolders = &H8
        ShowTextBox = &H10
        ValidateSelection = &H20
        NewDialogStyle = &H40
        NewUserInterface = NewDialogStyle Or ShowTextBox
        BrowseURLs = &H80
        ShowUsageHint = &H100
        NoNewFolderButton = &H200
        NoShortcutTranslate = &H400
        BrowseForComputer = &H1000
        BrowseForPrinter = &H2000
        BrowseForEverything = &H4000
        BrowseShareableResources = &H8000
    End Enum

    ''' <summary>
    ''' Shell special-folder numbers passed unchanged to SHGetSpecialFolderLocation; gaps in the
    ''' sequence are values this enum does not name.
    ''' </summary>
    Public Enum FolderID
        Desktop = 0
        Internet = 1
        Programs = 2
        Controls = 3
        Printers = 4
        MyDocuments = 5
        Favorites = 6
        Startup = 7
        Recent = 8
        Sendto = 9
        BitBucket = 10
        StartMenu = 11
        DesktopDirectory = 16
        MyComputer = 17
        NetworkNeighborhood = 18
        Nethood = 19
        Fonts = 20
        Templates = 21
        CommonStartMenu = 22
        CommonPrograms = 23
        CommonStartup = 24
        CommonDesktopDirectory = 25
        AppData = 26
        Printhood = 27
        AltStartup = 29
        CommonAltStartup = 30
        CommonFavorites = 31
        InternetCache = 32
        Cookies = 33
        History = 34
        MyPictures = 39
        NetAndDialUpConnections = 49
    End Enum

    ''' <summary>
    ''' Sequential layout means the field order must match the native structure SHBrowseForFolder
    ''' reads; the title is marshalled as an ANSI string and the callback delegate as a function
    ''' pointer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=8)> _
    Private Structure BROWSEINFO
        Dim hwndOwner As IntPtr
        Dim pidlTopFolder As IntPtr
        Dim pszDisplayName As IntPtr
        <MarshalAs(UnmanagedType.LPStr)> Dim lpszTitle As String
        Dim ulFlags As Int32
        <MarshalAs(UnmanagedType.FunctionPtr)> Dim lpfn As CallbackProc
        Dim lParam As IntPtr
        Dim iImage As Integer
    End Structure

    Private Delegate Function CallbackProc(ByVal hwnd As IntPtr, _
                                           ByVal uMsg As Int32, _
                                           ByVal lParam As IntPtr, _
                                           ByVal lpData As IntPtr) As Int32

    ''' <summary>
    ''' The shell's task allocator, declared as an IUnknown-based COM import, so the methods must
    ''' stay in this order to match their vtable slots. Only Free is used, to release ID lists the
    ''' shell allocated.
    ''' </summary>
    <ComImportAttribute(), _
        Guid("00000002-0000-0000-C000-000000000046"), _
        InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
        Private Interface IMalloc
        <PreserveSig()> Function Alloc(ByVal cb As Int32) As IntPtr
        <PreserveSig()> Function Realloc(ByVal pv As IntPtr, ByVal cb As Int32) As IntPtr
        <PreserveSig()> Sub Free(ByVal pv As IntPtr)
        <PreserveSig()> Function GetSize(ByVal pv As IntPtr) As Int32
        <PreserveSig()> Function DidAlloc(ByVal pv As IntPtr) As Int32
        <PreserveSig()> Sub HeapMinimize()
    End Interface

    ''' <summary>
    ''' Size of the display-name buffer and of every path StringBuilder passed to
    ''' SHGetPathFromIDList.
    ''' </summary>
    Private Const MAX_PATH As Integer = 260

    Private Const BFFM_INITIALIZED As Int32 = 1
    Private Const BFFM_SELCHANGED As Int32 = 2
    Private Const BFFM_VALIDATEFAILEDA As Int32 = 3
    Private Const BFFM_VALIDATEFAILEDW As Int32 = 4

    Private Const WM_USER As Int32 = &H400
    ''' <summary>
    ''' ANSI message variants, matching SendMessageA and the ANSI strings built in the callback.
    ''' </summary>
    Private Const BFFM_SETSTATUSTEXTA As Int32 = (WM_USER + 100)
    Private Const BFFM_ENABLEOK As Int32 = (WM_USER + 101)
    Private Const BFFM_SETSELECTIONA As Int32 = (WM_USER + 102)
    Private Const BFFM_SETSELECTIONW As Int32 = (WM_USER + 103)
    Private Const BFFM_SETSTATUSTEXTW As Int32 = (WM_USER + 104)

    Private Const ME_NAME As String = "DialogFolderSelect"

    Private Declare Function OleInitialize Lib "ole32" Alias "OleInitialize" _
        (ByVal pvReserved As IntPtr) As Integer
    Private Declare Function SHGetMalloc Lib "shell32" _
        Alias "SHGetMalloc" (<Out()> ByRef ppMalloc As IMalloc) As Int32
    Private Declare Function SHBrowseForFolder Lib "shell32" _
        Alias "SHBrowseForFolder" (ByRef lpbi As BROWSEINFO) As IntPtr
    Private Declare Function SHGetPathFromIDList Lib "shell32" _
        Alias "SHGetPathFromIDListA" (ByVal pidl As IntPtr, _
                                      ByVal pszPath As StringBuilder) As Int32
    Private Declare Function SHGetSpecialFolderLocation Lib "shell32" _
        (ByVal hWnd As IntPtr, ByVal nFolder As Int32, ByRef ppidl As IntPtr) As Int32
    Private Declare Function SendMessage Lib "user32" _
        Alias "SendMessageA" (ByVal hWnd As IntPtr, _
                              ByVal Msg As Int32, _
                              ByVal wParam As Int32, _
                              ByVal lParam As IntPtr) As Int32

    Private Disposed As Boolean = False

    ''' <summary>
    ''' Start folder as a path; set only by the string overload of SetStartFolder and checked before
    ''' the ID list in the callback.
    ''' </summary>
    Private mstrStartFolder As String = Nothing
    ''' <summary>
    ''' Start folder as a shell ID list owned by this instance; it is freed when replaced and in
    ''' Dispose.
    ''' </summary>
    Private mpidlStartFolder As IntPtr = IntPtr.Zero
    Private mstrDescription As String = Nothing
    ''' <summary>
    ''' Root of the browse tree, resolved to an ID list again on each ShowDialog call, so a change
    ''' takes effect at the next call.
    ''' </summary>
    Private msfTopFolder As FolderID = FolderID.Desktop
    Private mbfsStyle As BffStyles = BffStyles.RestrictToFileSystem

    ''' <summary>
    ''' Results of the last ShowDialog: Nothing before the first call, empty strings after a cancel.
    ''' </summary>
    Private mstrReturnPath As String = Nothing
    Private mstrReturnDisplayName As String = Nothing

    ''' <summary>
    ''' Its handle owns the dialog and is passed to SHGetSpecialFolderLocation, so it must not be
    ''' Nothing when SetStartFolder(FolderID) or ShowDialog runs.
    ''' </summary>
    Private mfrmOwner As Form

    Public Sub New(ByVal frmOwner As Form)
        mfrmOwner = frmOwner
    End Sub

    Public Sub SetStartFolder(ByVal Value As String)
        If Disposed Then Throw New ObjectDisposedException(ME_NAME)
        ' Drops any ID list set by the FolderID overload so that only the string start folder is
        ' in effect.
        If mpidlStartFolder.Equals(IntPtr.Zero) = False Then
            Marshal.FreeCoTaskMem(mpidlStartFolder)
            mpidlStartFolder = IntPtr.Zero
        End If
        mstrStartFolder = Value
    End Sub

    Public Sub SetStartFolder(ByVal Value As FolderID)
        Dim iJunk As Integer
        If Disposed Then Throw New ObjectDisposedException(ME_NAME)
        ' Clearing the string is needed because the callback prefers a string start folder over
        ' the ID list.
        mstrStartFolder = Nothing
        If mpidlStartFolder.Equals(IntPtr.Zero) = False Then
            Marshal.FreeCoTaskMem(mpidlStartFolder)
            mpidlStartFolder = IntPtr.Zero
        End If
        iJunk = SHGetSpecialFolderLocation(mfrmOwner.Handle, _
                                           CInt(Value), _
                                           mpidlStartFolder)
        ' A non-zero HRESULT becomes an exception that propagates to the caller.
        If iJunk <> 0 Then Marshal.ThrowExceptionForHR(iJunk)
    End Sub

    Public Property TopFolder() As FolderID
        Get
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            Return msfTopFolder
        End Get
        Set(ByVal Value As FolderID)
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            msfTopFolder = Value
        End Set
    End Property

    Public Property Style() As BffStyles
        Get
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            Return mbfsStyle
        End Get
        Set(ByVal Value As BffStyles)
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            mbfsStyle = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            Return mstrDescription
        End Get
        Set(ByVal Value As String)
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            mstrDescription = Value
        End Set
    End Property

    Public Function ShowDialog() As DialogResult

        Dim bi As BROWSEINFO
        Dim pidlReturn As IntPtr
        Dim pidlTopFolder As IntPtr
        Dim pszPath As IntPtr
        Dim ipMalloc As IMalloc
        Dim iJunk As Integer

        If Disposed Then Throw New ObjectDisposedException(ME_NAME)

        iJunk = SHGetSpecialFolderLocation(mfrmOwner.Handle, _
                                           CInt(msfTopFolder), _
                                           pidlTopFolder)
        If iJunk <> 0 Then Marshal.ThrowExceptionForHR(iJunk)

        bi.hwndOwner = mfrmOwner.Handle
        bi.pidlTopFolder = pidlTopFolder
        ' Allocated after the checks above, which throw.
        pszPath = Marshal.AllocHGlobal(MAX_PATH)
        bi.pszDisplayName = pszPath
        bi.lpszTitle = mstrDescription
        bi.ulFlags = CInt(mbfsStyle)
        ' The dialog invokes this during SHBrowseForFolder to apply the start folder and update
        ' the status text.
        bi.lpfn = New CallbackProc(AddressOf BrowseFolderCallback)

        ' New-style dialogs need OLE initialized on the calling thread. With the default style,
        ' &H1 And &H40 = 0, so this is skipped; with NewUserInterface, &H50 And &H40 = &H40, so
        ' OLE is initialized.
        If (bi.ulFlags And BffStyles.NewDialogStyle) > 0 Then _
            OleInitialize(IntPtr.Zero)

        ' Blocks until the user closes the dialog; a zero ID list means it was cancelled.
        pidlReturn = SHBrowseForFolder(bi)

        If pidlReturn.Equals(IntPtr.Zero) Then
            mstrReturnDisplayName = ""
            mstrReturnPath = ""
            ShowDialog = DialogResult.Cancel
        Else
            Dim sbReturn As New StringBuilder(MAX_PATH)

            ' Converts the returned ID list to a path in the StringBuilder; the result code is not
            ' checked.
            iJunk = SHGetPathFromIDList(pidlReturn, sbReturn)

            mstrReturnPath = sbReturn.ToString
            ' The shell's name for the chosen item, read back as ANSI from the buffer
            ' SHBrowseForFolder filled.
            mstrReturnDisplayName = Marshal.PtrToStringAnsi(bi.pszDisplayName)

            ShowDialog = DialogResult.OK
        End If

        ' The buffer and both ID lists are released on either outcome; the ID lists come from the
        ' shell, so they go back through its IMalloc.
        Marshal.FreeHGlobal(pszPath)
        SHGetMalloc(ipMalloc)
        ipMalloc.Free(pidlReturn)
        ipMalloc.Free(pidlTopFolder)
    End Function

    Private Function BrowseFolderCallback(ByVal hWnd As IntPtr, _
                                          ByVal uMsg As Int32, _
                                          ByVal lParam As IntPtr, _
                                          ByVal lpData As IntPtr) As Int32
        Dim iReturn As Int32
        Select Case uMsg
            ' Moves the selection to the start folder. A wParam of -1 tells the dialog that lParam
            ' is a path string, and 0 that it is an ID list.
            Case BFFM_INITIALIZED
                If mstrStartFolder Is Nothing = False Then
                    Dim pszPath As IntPtr
                    pszPath = Marshal.StringToHGlobalAnsi(mstrStartFolder)
                    iReturn = SendMessage(hWnd, _
                                          BFFM_SETSELECTIONA, _
                                          -1, _
                                          pszPath)
                    ' The string copy is freed right after SendMessage returns, since the message
                    ' has been handled by then.
                    Marshal.FreeHGlobal(pszPath)
                ElseIf mpidlStartFolder.Equals(IntPtr.Zero) = False Then
                    iReturn = SendMessage(hWnd, _
                                          BFFM_SETSELECTIONA, _
                                          0, _
                                          mpidlStartFolder)
                End If
            ' lParam holds the newly selected ID list; its path is sent to the dialog as the
            ' status text.
            Case BFFM_SELCHANGED
                Dim sbPath As New StringBuilder(MAX_PATH)
                Dim pszPath As IntPtr
                iReturn = SHGetPathFromIDList(lParam, sbPath)
                pszPath = Marshal.StringToHGlobalAnsi(sbPath.ToString)
                iReturn = SendMessage(hWnd, _
                                      BFFM_SETSTATUSTEXTA, _
                                      0, _
                                      pszPath)
                Marshal.FreeHGlobal(pszPath)
        End Select
    End Function

    Public ReadOnly Property Path() As String
        Get
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            Return mstrReturnPath
        End Get
    End Property

    Public ReadOnly Property DisplayName() As String
        Get
            If Disposed Then Throw New ObjectDisposedException(ME_NAME)
            Return mstrReturnDisplayName
        End Get
    End Property

    ''' <summary>
    ''' GC.SuppressFinalize keeps the finalizer path from calling Dispose a second time.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        Dim ipMalloc As IMalloc
        If Disposed = False Then
            If disposing Then
                ' Only the managed owner reference is dropped here, because it is a managed
                ' object.
                mfrmOwner = Nothing
            End If
            ' The shell's ID list is freed whether or not Dispose was called directly.
            If mpidlStartFolder.Equals(IntPtr.Zero) = False Then
                SHGetMalloc(ipMalloc)
                ipMalloc.Free(mpidlStartFolder)
                mpidlStartFolder = IntPtr.Zero
            End If
        End If
        ' Set even on repeated calls, so a second Dispose does nothing further.
        Disposed = True
    End Sub
End Class
