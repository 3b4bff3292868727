Option Explicit On
Option Strict Off
Module modFileSystemUtils
    'Requires:
    'Module modGlobals
    'Module modUtils
    'Module modStatus

#Region "File System Support"
    Public Const MaxPathLength As Integer = 260

    ''' <summary>
    ''' These values are cast to Environment.SpecialFolder by GetSpecialFolder, whose members use
    ''' the same numbers. CSIDL_DOCUMENTS and CSIDL_PERSONAL share &amp;H5, so both give the same
    ''' folder.
    ''' </summary>
    Public Const CSIDL_SYSTEM As Integer = &H25 'System folder (NT - System32, 3.51 - System, 9X - VCache+System)
    Public Const CSIDL_SYSTEMX86 As Integer = &H29 '32bit system folder on 64bit x86 platforms
    Public Const CSIDL_DOCUMENTS As Integer = &H5 'File system directory that serves as a common repository for documents
    Public Const CSIDL_COMMON_ALTSTARTUP As Integer = &H1E 'File system directory that corresponds to the nonlocalized Startup program group for all users. Valid only for Windows NT systems.
    Public Const CSIDL_ALTSTARTUP As Integer = &H1D  'File system directory that corresponds to the user's nonlocalized Startup program group.
    Public Const CSIDL_APPDATA As Integer = &H1A  'Version 4.71. File system directory that serves as a common repository for application-specific data. A typical path is C:\Documents and Settings\username\Application Data.
    Public Const CSIDL_CONTROLS As Integer = &H3 'Version 4.71. Virtual folder containing icons for the Control Panel applications.
    Public Const CSIDL_COOKIES As Integer = &H21 'Version 4.71. Virtual folder containing the user's Internet cookies.
    Public Const CSIDL_DESKTOP As Integer = &H0 'Version 4.71. Windows Desktop - the virtual directory at the root of the namespace.
    Public Const CSIDL_COMMON_DESKTOPDIRECTORY As Integer = &H19  'File system directory that contains files and folders that appear on the desktop for all users. A typical path is C:\Documents and Settings\All Users\Desktop. Valid only for Windows NT systems.
    ''' <summary>
    ''' isFolder and isFile also use this value, &amp;H10, as a file attribute mask. It matches the
    ''' Directory attribute bit.
    ''' </summary>
    Public Const CSIDL_DESKTOPDIRECTORY As Integer = &H10 'Win2K file system directory used to physically store file objects on the desktop (not to be confused with the desktop folder itself). A typical path is C:\Documents and Settings\username\Desktop.
    Public Const CSIDL_COMMON_FAVORITES As Integer = &H1F  'Version 5.0. File system directory that serves as a common repository for the user's favorite items. Valid only for Windows NT systems.
    Public Const CSIDL_FAVORITES As Integer = &H6 'Version 4.71. File system directory that serves as a common repository for the user's favorite items.
    Public Const CSIDL_FONTS As Integer = &H14 'Version 5.0. System font folder.
    Public Const CSIDL_HISTORY As Integer = &H22 'Version 4.71. Virtual folder containing the user's browsing history.
    Public Const CSIDL_INTERNET_CACHE As Integer = &H20 'Version 4.71. File system directory that serves as a common repository for temporary Windows Internet files. A typical path is C:\Documents and Settings\username\Local Settings\Temporary Internet Files.
    Public Const CSIDL_INTERNET As Integer = &H1 'Version 4.71. Virtual folder representing the Internet.
    Public Const CSIDL_DRIVES As Integer = &H11 'Version 4.71. My Computer - the virtual folder containing everything on the local computer: storage devices, printers, and Control Panel. If the folder contains any subfolders, they also have the CSIDL_DRIVES attribute set.
    Public Const CSIDL_PERSONAL As Integer = &H5 'Version 4.71. Virtual folder containing the user's My Documents desktop item. A typical path is C:\My Documents.
    Public Const CSIDL_NETWORK As Integer = &H12 'Version 4.71. My Network Places - the virtual folder representing the top level of the network hierarchy.
    Public Const CSIDL_NETHOOD As Integer = &H13 'Version 4.71. Network "home" folder. A typical path is C:\Documents and Settings\username\My Documents\nethood.
    Public Const CSIDL_PRINTERS As Integer = &H4 'Version 4.71. Virtual folder containing installed printers.
    Public Const CSIDL_PRINTHOOD As Integer = &H1B 'Version 5.0. File system directory that contains the link objects that may exist in the Printers virtual folder. A typical path is C:\Documents and Settings\username\PrintHood.
    Public Const CSIDL_COMMON_PROGRAMS As Integer = &H17 'File system directory that contains the directories for the common program groups that appear on the Start menu for all users. A typical path is C:\Documents and Settings\All Users\Start Menu\Programs. Valid only for Windows NT systems.
    Public Const CSIDL_PROGRAMS As Integer = &H2 'Version 4.71. File system directory that contains the user's program groups (which are themselves file system directories). A typical path is C:\Documents and Settings\username\Start Menu\Programs.
    Public Const CSIDL_RECENT As Integer = &H8 'Version 4.71. File system directory that contains shortcuts to the user's most recently used documents. A typical path is C:\Documents and Settings\username\My Recent Documents.
    Public Const CSIDL_BITBUCKET As Integer = &HA  'Version 4.71. File system directory containing Recycle Bin file objects. A typical path is C:\RECYCLED.
    Public Const CSIDL_SENDTO As Integer = &H9  'Version 4.71. File system directory containing Send To menu items. A typical path is C:\Documents and Settings\username\SendTo.
    Public Const CSIDL_COMMON_STARTMENU As Integer = &H16 'File system directory containing Start menu items that relate to all users. A typical path is C:\Documents and Settings\All Users\Start Menu. Valid only for Windows NT systems.
    Public Const CSIDL_STARTMENU As Integer = &HB  'Version 4.71. File system directory containing Start menu items. A typical path is C:\Documents and Settings\username\Start Menu.
    Public Const CSIDL_COMMON_STARTUP As Integer = &H18 'File system directory that corresponds to the Startup program group of the Start menu for all users. A typical path is C:\Documents and Settings\All Users\Start Menu\Programs\Startup. Valid only for Windows NT systems.
    Public Const CSIDL_STARTUP As Integer = &H7  'Version 4.71. File system directory that corresponds to the user's Startup program group. The system starts these programs whenever any user logs on to Windows NT or starts Windows 95. A typical path is C:\Documents and Settings\username\Start Menu\Programs\StartUp.
    Public Const CSIDL_TEMPLATES As Integer = &H15

    Private Declare Function ShellExecuteEx Lib "shell32.dll" (ByRef s As SHELLEXECUTEINFO) As Long
    Private Const SW_SHOW = 5
    Private Const SEE_MASK_INVOKEIDLIST = &HC
    Public Structure SHELLEXECUTEINFO
        Dim cbSize As Int32
        Dim fMask As Int32
        Dim hwnd As IntPtr
        Dim lpVerb As String
        Dim lpFile As String
        Dim lpParameters As String
        Dim lpDirectory As String
        Dim nShow As Int32
        Dim hInstApp As IntPtr
        Dim lpIDList As IntPtr
        Dim lpClass As String
        Dim hkeyClass As IntPtr
        Dim dwHotKey As Int32
        Dim hIcon As IntPtr
        Dim hProcess As IntPtr
    End Structure
    ''' <summary>
    ''' An undefined value makes GetFolderPath throw. That, and any other failure, returns an empty
    ''' string instead of raising.
    ''' </summary>
    Public Function GetSpecialFolder(ByVal pidl As Int32) As String
        Dim T As String = ""
        Try
            T = System.Environment.GetFolderPath(pidl)
        Catch ex As Exception
        End Try
        Return T
    End Function
    ''' <summary>
    ''' Returns the text after the last "\" or "/", so "C:\data\a.txt" gives "a.txt". A path ending
    ''' in "\", "/" or ":" comes back unchanged, and so does a path with no slash at all.
    ''' </summary>
    Public Function FileNameOf(ByVal path As String) As String
        Dim S As String
        Dim i As Integer
        Dim I2 As Integer
        I2 = Len(path)
        If I2 = 0 Then
            FileNameOf = path
            Exit Function
        Else
            S = Mid$(path, I2, 1)
        End If
        If Len(path) = 0 Or S = "\" Or S = ":" Or S = "/" Then FileNameOf = path : Exit Function
        For i = I2 To 1 Step -1
            S = Mid$(path, i, 1)
            If S = "\" Or S = "/" Then FileNameOf = Mid$(path, i + 1) : Exit Function
        Next
        FileNameOf = path
    End Function
    Public Function BaseFileNameOf(ByVal path As String) As String
        Dim filename As String = FileNameOf(path)
        ' InStrRev finds the last dot, so "a.tar.gz" gives "a.tar". Requiring i > 1 keeps a name
        ' that only starts with a dot, such as ".cfg", whole.
        Dim i As Integer = InStrRev(filename, ".")
        If i > 1 Then
            BaseFileNameOf = Mid$(filename, 1, i - 1)
        Else
            BaseFileNameOf = filename
        End If
    End Function
    ''' <summary>
    ''' The result keeps the dot: "a.txt" gives ".txt". With no dot the result is "".
    ''' </summary>
    Public Function FileExtensionOf(ByVal path As String) As String
        Dim S As String
        Dim i As Integer
        Dim I2 As Integer = Len(path)
        i = I2
        Dim FE As String = ""
        Do While i > 0
            S = Mid$(path, i, 1)
            If S = "." Then
                FE = Mid$(path, i) : Exit Do
            End If
            i = i - 1
        Loop
        FileExtensionOf = FE
    End Function
    ''' <summary>
    ''' Keeps everything up to and including the last "\" or "/", so "C:\data\a.txt" gives
    ''' "C:\data\". With no separator the result is "".
    ''' </summary>
    Public Function PathOf(ByVal path As String) As String
        Dim i As Integer
        Dim I2 As Integer = Len(path)
        i = I2
        Dim P As String = ""
        Do While i > 0
            Dim S As String = Mid$(path, i, 1)

            If S = "\" Or S = "/" Then
                P = Mid$(path, 1, i)
                Exit Do
            ElseIf i < I2 Then
                If S = ":" Then
                    If Mid$(path, i + 1, 1) = "\" Or Mid$(path, i + 1, 1) = "/" Then P = Mid$(path, 1, i) : Exit Do
                End If
            End If

            i = i - 1
        Loop
        PathOf = P
    End Function
    Public Function UserFolder() As String
        UserFolder = PathAppend(System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal), THISAPPFULL, "", "")
    End Function
    Public Function System3264Folder() As String
        System3264Folder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
    End Function
    Public Function WindowsFolder() As String
        WindowsFolder = System.Environment.GetEnvironmentVariable("SystemRoot")
    End Function
    ''' <summary>
    ''' Joins with exactly one delimiter when either side already has one. For example, "C:\a\" +
    ''' "\b" and "C:\a" + "b" both give "C:\a\b". Only a single character is trimmed, so doubled
    ''' delimiters stay.
    ''' </summary>
    Public Function PathAppend(ByVal p1 As String, ByVal p2 As String, Optional ByVal del As String = "", Optional ByVal useSlash As String = "") As String
        Dim Delimiter As String
        If del = "" Then
            Delimiter = "\"
        Else
            Delimiter = del
        End If

        If (Right$(p1, 1) = Delimiter) Then
            If Left$(p2, 1) = Delimiter Then
                PathAppend = p1 + Mid$(p2, 2)
            Else
                PathAppend = p1 + p2
            End If
        ElseIf Left$(p2, 1) = Delimiter Then
            PathAppend = p1 + p2
        Else
            PathAppend = p1 + Delimiter + p2
        End If

        ' Runs after joining, so every "/" and "\" in the whole result becomes useSlash, including
        ' those from p1.
        If useSlash <> "" Then
            PathAppend = Replace(PathAppend, "/", useSlash)
            PathAppend = Replace(PathAppend, "\", useSlash)
        End If

    End Function
    ''' <summary>
    ''' With a Section, the text sits between "&lt;Section&gt;" and "&lt;/Section&gt;" lines. This
    ''' is the layout LoadTextFile and GetSectionFromText expect, with the content starting on the
    ''' line after the opening tag.
    ''' </summary>
    Public Sub SaveTextFile(ByVal sFile As String, ByVal txt As String, Optional ByVal bAppend As Boolean = False, Optional ByVal Section As String = "", Optional ByVal bQuiet As Boolean = False, Optional ByVal bFilterBlanks As Boolean = False)
        Try

            Dim wStream As New System.IO.StreamWriter(sFile, bAppend)
            If Section <> "" Then
                wStream.WriteLine("<" & Section & ">")
                wStream.WriteLine(txt)
                wStream.WriteLine("</" & Section & ">")
            ElseIf bAppend Then
                wStream.WriteLine(txt)
            Else
                wStream.Write(txt)
            End If
            wStream.Close()

        Catch ex As Exception
            ' Errors are reported to the user unless bQuiet is set. Either way the caller gets no
            ' signal of failure.
            If Not bQuiet Then MsgBoxDebugPrint(aaMsg(981, "Error writing ", False) & sFile & vbLf & ex.Message, MsgBoxStyle.Critical, Nothing)
        End Try
    End Sub
    Public Function GetSectionFromText(ByRef txt As String, ByVal Section As String) As String
        'Get a section from the current buffer
        Dim begTag As String

        GetSectionFromText = ""

        begTag = "<" & Section & ">"
        ' The tag match is case-insensitive because CompareMethod.Text is used.
        Dim i As Integer = InStr(1, txt, begTag, CompareMethod.Text)

        If i > 0 Then
            ' Skips the rest of the tag line plus its two-character CRLF, so anything after the
            ' opening tag on that same line is not returned.
            i = InStr(i, txt, vbCrLf, CompareMethod.Text) + 2
            Dim e As Integer = InStr(i, txt, "</" & Section & ">", CompareMethod.Text)
            If e > 0 Then GetSectionFromText = Mid$(txt, i, e - i)
        End If
    End Function
    Public Function LoadTextFile(ByVal sFile As String, Optional ByVal Section As String = "", Optional ByVal bRemoveCRLF As Boolean = False) As String
        LoadTextFile = ""
        Dim begTag As String
        Dim i, E As Integer
        Dim txt As String = ""
        Try
            Dim rStream As New System.IO.StreamReader(sFile)

            ' Every line is re-terminated with CRLF. A file using bare LF line endings, or missing
            ' a final newline, still comes back with CRLF after each line, which the section
            ' search relies on.
            Do While rStream.EndOfStream = False
                txt &= rStream.ReadLine & vbCrLf
            Loop
            rStream.Close()
        Catch ex As Exception
            ' Any open or read failure returns "" with no message.
            Exit Function
        End Try

        If Section <> "" Then
            begTag = "<" & Section & ">"
            i = InStr(1, txt, begTag, CompareMethod.Text)

            If i > 0 Then
                i = InStr(i, txt, vbCrLf, CompareMethod.Text) + 2
                E = InStr(1, txt, "</" & Section & ">", CompareMethod.Text)
                If E > 0 Then
                    txt = Mid$(txt, i, E - i)
                Else
                    txt = ""
                End If
            Else
                txt = ""
            End If

            ' Only applies when a Section was asked for. Whole-file loads keep their line breaks.
            If bRemoveCRLF Then txt = Replace(txt, vbCrLf, "")
        End If
        LoadTextFile = txt
    End Function
    Public Function isFolder(ByVal FileName As String) As Boolean
        Dim Attr As Integer
        ' A missing or unreadable path makes GetAttr throw, so both isFolder and isFile return
        ' False for it.
        isFolder = False
        Try
            Attr = GetAttr(FileName)
            isFolder = CBool(Attr And CSIDL_DESKTOPDIRECTORY)
        Catch ex As Exception
        End Try
    End Function
    Public Function CreateFolder(ByVal Folder As String) As Boolean
        ' Any error from MkDir leaves the result False.
        CreateFolder = False
        On Error GoTo hell
        MkDir(Folder)
        On Error GoTo 0
        Return True
hell:
    End Function
    Public Function SelectFolder(ByVal initFolder As String, Optional ByVal cap As String = "") As String
        SelectFolder = ""
        Dim F As String = IIf(cap = "", aaMsg(3303, "Select Folder", False), cap)
        Dim FB As New FolderBrowserDialog
        With FB
            .SelectedPath = initFolder
            .Description = F
            ' Cancelling the dialog returns "".
            If (.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                SelectFolder = .SelectedPath
            End If
        End With
    End Function
    Public Function isFile(ByVal FileName As String) As Boolean
        Dim Attr As Integer
        isFile = False
        Try
            Attr = GetAttr(FileName)
            isFile = ((Attr And CSIDL_DESKTOPDIRECTORY) = 0)
        Catch ex As Exception
        End Try
    End Function
    Public Sub EraseFile(ByVal File As String)
        On Error GoTo jwErr
        ' Errors are ignored, so erasing a file that does not exist is a no-op.
        Kill(File)
        Exit Sub
jwErr:
        'File already is cleared
    End Sub
    Public Function isValidFileName(ByVal x As String) As Boolean
        isValidFileName = False
        Dim L As Integer = Len(x)
        Dim i As Integer
        ' Only space, digits, ASCII letters, "(", ")", "=", "+", "_" and characters 128 to 254
        ' pass. Dots, hyphens and path separators fail, so pass a bare name without extension. An
        ' empty string passes because the loop never runs.
        For i = 1 To L
            Dim C As String = Mid$(x, i, 1)
            Select Case C
                Case " ",
                    "0" To "9",
                    "A" To "Z",
                    "a" To "z",
                    "(",
                    ")",
                    "=",
                    "+",
                    "_"
                Case Chr(128) To Chr(254)
                Case Else
                    Exit Function
            End Select
        Next
        isValidFileName = True
    End Function

    Public Sub DisplayFileProperties(ByVal sFullFileAndPathName As String)
        Dim SEI As SHELLEXECUTEINFO
        SEI = New SHELLEXECUTEINFO
        With SEI
            ' cbSize must hold the structure size before the call, or ShellExecuteEx rejects the
            ' structure.
            .cbSize = System.Runtime.InteropServices.Marshal.SizeOf(SEI)
            .lpFile = sFullFileAndPathName
            .nShow = SW_SHOW
            ' SEE_MASK_INVOKEIDLIST together with the "properties" verb opens the shell Properties
            ' dialog for the file.
            .fMask = SEE_MASK_INVOKEIDLIST
            .lpVerb = "properties"
        End With
        ShellExecuteEx(SEI)
    End Sub
    Public Function ExpandEnvironmentString(ByVal txt As String) As String
        Dim L As Integer = 1000
        Dim S As String = Space(L)
        L = x3264.ExpandEnvironmentStrings(txt, S, L)
        ' Both tokens map to the same System folder.
        S = Replace(S, "%system64%", System3264Folder)
        S = Replace(S, "%system32%", System3264Folder)
        Return S
    End Function

    Public Sub jwFileCopy(ByVal srcPath As String, ByVal dstPath As String)
        ' Copy errors are swallowed, and the caller gets no result.
        On Error GoTo hell
        FileCopy(srcPath, dstPath)
        Exit Sub
hell:
    End Sub
    Public Sub MaskFileCopy(ByVal src As String, ByVal dst As String)
        Dim rtn As String
        On Error Resume Next
        ' Dir returns bare names only, so the folder part of the mask is put back on the source.
        ' By default it lists normal files only, skipping folders and hidden or system files.
        rtn = Dir(src)
        ' With Resume Next, one failed copy does not stop the rest.
        Do While rtn <> ""
            FileCopy(PathAppend(PathOf(src), rtn), PathAppend(dst, FileNameOf(rtn)))
            rtn = Dir()
        Loop
    End Sub
    Public Sub MaskFileDelete(ByVal src As String)
        Dim rtn As String
        On Error Resume Next
        rtn = Dir(src)
        Do While rtn <> ""
            EraseFile(PathAppend(PathOf(src), rtn))
            rtn = Dir()
        Loop
    End Sub
#End Region 'File System Support

#Region "Folder Level Support"
    ''' <summary>
    ''' With bLeading, only the run at the start is counted: ("\\srv\x", "\", True) gives 2, and
    ''' without it the result is 3.
    ''' </summary>
    Public Function CountChars(ByVal txt As String, ByVal ch As String, Optional ByVal bLeading As Boolean = False) As Integer
        Dim l As Integer = Len(txt)
        Dim i As Integer
        Dim NoC As Integer = 0
        For i = 1 To l
            If Mid$(txt, i, 1) = ch Then
                NoC = NoC + 1
            ElseIf bLeading Then
                Exit For
            End If
        Next i
        CountChars = NoC
    End Function

    Public Function FolderLevel(ByVal fldr As String) As Integer
        ' A UNC path drops one of its two leading backslashes before counting. For example,
        ' "\\srv\share\a" gives 3 - 1 = 2, and "C:\a\b" gives 2 - 1 = 1.
        If fldr.StartsWith("\\") Then
            FolderLevel = CountChars(Mid$(fldr, 2), "\") - 1
        Else
            FolderLevel = CountChars(fldr, "\") - 1
        End If
        ' A path with no backslash would give -1, so it is clamped to 0. A trailing backslash
        ' counts, so "C:\a\" gives 1.
        If FolderLevel < 0 Then FolderLevel = 0
    End Function
#End Region 'Folder Level Support
End Module
