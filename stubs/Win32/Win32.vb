' Stand-in for the Windows DLL functions (kernel32, user32, shell32) that Module1 declared: they
' can't be loaded under Mono, so the same calls do the same work here in managed code.
Module Win32

    '//==========================================================================
    '//  INIファイル
    '//--------------------------------------------------------------------------
    ' Sections and keys match in any case. A missing file, section or key gives the default.

    Public Function GetPrivateProfileInt(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal nDefault As Integer, ByVal lpFileName As String) As Integer
        Dim strValue As String = Profile_Read(lpApplicationName, lpKeyName, lpFileName)
        If strValue Is Nothing Then Return nDefault
        Return CInt(Int(Val(strValue)))
    End Function

    ''' <summary>
    ''' The value is written into lpReturnedString, followed by Chr(0), at most nSize - 1
    ''' characters of it, so pass a string already at least nSize characters long.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim strValue As String = Profile_Read(lpAppName, lpKeyName, lpFileName)
        If strValue Is Nothing Then strValue = lpDefault
        strValue = Left(strValue, nSize - 1)
        lpReturnedString = strValue & Chr(0) & Mid(lpReturnedString, Len(strValue) + 2)
        Return Len(strValue)
    End Function

    Public Function WritePrivateProfileString(ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Dim lines As New List(Of String)
        If File.Exists(lpFileName) Then lines.AddRange(File.ReadAllLines(lpFileName))

        Dim lngSection As Integer = lines.FindIndex(Function(line) Section_Is(line, lpAppName))
        If lngSection < 0 Then
            lines.Add("[" & lpAppName & "]")
            lngSection = lines.Count - 1
        End If

        ' The key is looked for up to the next section; a new key ends the section.
        Dim lngEnd As Integer = lngSection + 1
        Do While lngEnd < lines.Count AndAlso Not lines(lngEnd).TrimStart().StartsWith("[")
            If Key_Is(lines(lngEnd), lpKeyName) Then
                lines(lngEnd) = lpKeyName & "=" & lpString
                File.WriteAllLines(lpFileName, lines)
                Return 1
            End If
            lngEnd = lngEnd + 1
        Loop
        lines.Insert(lngEnd, lpKeyName & "=" & lpString)
        File.WriteAllLines(lpFileName, lines)
        Return 1
    End Function

    ''' <summary>
    ''' The value of the key in the section, or Nothing where the file, section or key is missing.
    ''' </summary>
    Private Function Profile_Read(ByVal strSection As String, ByVal strKey As String, ByVal strFileName As String) As String
        If Not File.Exists(strFileName) Then Return Nothing
        Dim bolInSection As Boolean = False
        For Each strLine As String In File.ReadAllLines(strFileName)
            If strLine.TrimStart().StartsWith("[") Then
                bolInSection = Section_Is(strLine, strSection)
            ElseIf bolInSection AndAlso Key_Is(strLine, strKey) Then
                Return Mid(strLine, InStr(strLine, "=") + 1).Trim()
            End If
        Next
        Return Nothing
    End Function

    Private Function Section_Is(ByVal strLine As String, ByVal strSection As String) As Boolean
        Return String.Equals(strLine.Trim(), "[" & strSection & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function Key_Is(ByVal strLine As String, ByVal strKey As String) As Boolean
        Return InStr(strLine, "=") > 0 AndAlso String.Equals(Left(strLine, InStr(strLine, "=") - 1).Trim(), strKey, StringComparison.OrdinalIgnoreCase)
    End Function

    '//==========================================================================
    '//  プロセス
    '//--------------------------------------------------------------------------

    Public Sub Sleep(ByVal dwMilliseconds As Integer)
        Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' Opens lpFile with its associated program, in lpDirectory. Over 32 on success, as on Windows.
    ''' Mono's own shell execute tries to run a document as a program ("Access denied"), so the
    ''' file goes to the desktop's opener, xdg-open, as a shell execute would hand it on.
    ''' </summary>
    Public Function ShellExecute(ByVal hwnd As Integer, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As Integer
        Process.Start(New ProcessStartInfo("xdg-open", """" & lpFile & """") With {.UseShellExecute = False, .WorkingDirectory = lpDirectory})
        Return 33
    End Function

    '//==========================================================================
    '//  ウィンドウ: each call acts on the control of the handle passed
    '//--------------------------------------------------------------------------

    ''' <summary>
    ''' The caller must set Length to the structure size before the call; 44 bytes here (three
    ''' Integers, two 8-byte points, one 16-byte RECT). rcNormalPosition gets the window's normal
    ''' (restored) bounds.
    ''' </summary>
    Public Function GetWindowPlacement(ByVal hwnd As Integer, ByRef lpwndpl As WINDOWPLACEMENT) As Integer
        Dim frmWindow As Form = Control.FromHandle(New IntPtr(hwnd))
        Dim rcBounds As Rectangle = If(frmWindow.WindowState = FormWindowState.Normal, frmWindow.Bounds, frmWindow.RestoreBounds)
        lpwndpl.rcNormalPosition.Left_Renamed = rcBounds.Left
        lpwndpl.rcNormalPosition.Top = rcBounds.Top
        lpwndpl.rcNormalPosition.Right_Renamed = rcBounds.Right
        lpwndpl.rcNormalPosition.Bottom = rcBounds.Bottom
        Return 1
    End Function

    Public Function GetClientRect(ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
        Dim ctlWindow As Control = Control.FromHandle(New IntPtr(hwnd))
        lpRect.Right_Renamed = ctlWindow.ClientSize.Width
        lpRect.Bottom = ctlWindow.ClientSize.Height
        Return 1
    End Function

    ''' <summary>
    ''' lParam is ByRef, so the callee may write it. Answers CB_GETITEMHEIGHT: a combo box's item
    ''' height.
    ''' </summary>
    Public Function SendMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As Integer) As Integer
        If wMsg = CB_GETITEMHEIGHT Then Return CType(Control.FromHandle(New IntPtr(hwnd)), ComboBox).ItemHeight
        Return 0
    End Function

    ''' <summary>
    ''' A combo box's height here includes its drop-down list, as on Windows.
    ''' </summary>
    Public Function SetWindowPos(ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
        Dim ctlWindow As Control = Control.FromHandle(New IntPtr(hwnd))
        If (wFlags And SWP_NOMOVE) = 0 Then ctlWindow.Location = New Point(X, Y)
        ctlWindow.Width = cx
        If TypeOf ctlWindow Is ComboBox Then
            CType(ctlWindow, ComboBox).DropDownHeight = cy - ctlWindow.Height
        Else
            ctlWindow.Height = cy
        End If
        Return 1
    End Function

End Module
