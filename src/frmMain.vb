' Finds horses from one or two user lists (A and B) that appear in a web-published deregistration
' list, and shows the matches as text lines. On load the form restores its settings from an ini
' file next to the executable; the search button then reads each checked list file, drives the
' embedded WebBrowser through a sitemap page, an index of dated deregistration entries and each
' entry's detail page, and parses the horse table rows into g_typEntryArray. The parsed horses are
' matched by name against g_typDraftArray, the results are formatted and shown, and the arrays are
' cleared. Search state lives in globals: ProgressChanged sets g_lngLoadCompleted, the Quit button
' sets g_bolStop, and every long loop polls both through Timer_Wait. Closing the form writes the
' settings back.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports MSHTML

Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Full path of the ini file, set in frmMain_Load before IniData_Get reads it and used again by
    ''' IniData_Set when the form closes.
    ''' </summary>
    Private m_strIniPath As String

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any failure during startup goes to Error_Output, which also re-enables the buttons.
        ' Settings not read before the failure keep their designer values.
        On Error GoTo Frm_Load_ERROR

        '初期化
        With g_typMalloc
            ' These flags record which dynamic arrays hold data, so Array_Erase frees only what a
            ' search filled. Index 0 is list A and index 1 is list B.
            .Initialize()
            .bolOwner(0) = False
            .bolOwner(1) = False
            .bolResult(0) = False
            .bolResult(1) = False
            .bolEntry = False
            .bolHorse = False
        End With

        '■コンボボックスセット
        With cmbWeek
            Dim i As Integer
            ' Item text i sits at index i - 1, so SelectedIndex + 1 is always the number shown.
            ' EntryTop_Parse uses it as the number of dated entries to keep when optChoice(1) is
            ' checked.
            For i = 1 To 30
                .Items.Add(CStr(i))
            Next i
        End With

        '■コンボボックス横幅調整
        sCBDropDownListItem(cmbWeek, 10)

        'Active Path取得
        Dim strActivePath As String
        strActivePath = My.Application.Info.DirectoryPath
        ' DirectoryPath usually has no trailing separator, so one is added before the file name is
        ' appended. For example, C:\App becomes C:\App\Erase.ini.
        If VB.Right(strActivePath, 1) <> "\" Then strActivePath = strActivePath & "\"

        m_strIniPath = strActivePath & "Erase.ini"

        '■Ini設定値取得
        IniData_Get()

        'フォーム初期セット
        g_strActionHeader = "javascript:"
        ' With g_bolPick False, cmdQuit closes the form instead of stopping a search.
        ' g_strActionHeader is prefixed to every doAction call, so Navigate runs the page's own
        ' script function through a javascript: URI.
        g_bolPick = False
        g_bolStop = False

        Exit Sub

Frm_Load_ERROR:
        ' The handler reports the error and does not resume, so the remaining startup steps after
        ' the failing one are skipped.
        Error_Output("フォームロードエラーです。", "初期起動処理")
    End Sub

    'コンボボックスのリスト数に応じた横幅調整
    Private Sub sCBDropDownListItem(ByRef CBControl As ComboBox, ByRef Item As Integer)
        Dim hwnd As Integer
        Dim lngItemHeight As Integer
        Dim retval As Integer
        Dim cbr As Integer
        Dim cItem As Integer
        Dim rc As RECT

        ' The handle is read here, so the combo box must already have its window. That holds on
        ' the Load event.
        hwnd = CBControl.Handle.ToInt32

        cItem = CBControl.Items.Count

        ' Caps the visible rows at Item. The combo has 30 entries and is called with 10, so only
        ' 10 rows are sized for and the rest scroll.
        If cItem > Item Then cItem = Item

        retval = GetClientRect(hwnd, rc)
        ' CB_GETITEMHEIGHT returns the pixel height of one list row. It is multiplied by the
        ' capped row count below.
        lngItemHeight = SendMessage(hwnd, CB_GETITEMHEIGHT, 0, 0)
        ' Height is item height × visible items + client height + 2. For example, 12 × 10 + 16 + 2
        ' = 138 px. SWP_NOMOVE keeps the position, and x/y are ignored.
        cbr = SetWindowPos(hwnd, 0, 0, 0, rc.Right_Renamed, lngItemHeight * cItem + rc.Bottom + 2, SWP_NOMOVE)

    End Sub

    '●エラーメッセージ表示機能（ストア）（ｺﾝﾎﾟｼﾞｯﾄ型関数）
    Private Sub Error_Output(ByRef strMessage As String, ByRef strFunctionName As String)
        ' Shared failure path for the whole search. It resets the cursor, shows the message in the
        ' label and in a message box, and calls Button_Set(1). That clears g_bolPick, so callers
        ' only need to return False or exit after calling it.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        lblState.Text = "検索中止"
        lblResult.Text = strMessage
        MsgBox(strMessage, MsgBoxStyle.Critical, "Erase Pick Up - " & strFunctionName & " - 検索中止")
        Button_Set(1)
    End Sub

    '■Ini設定値取得
    Private Sub IniData_Get()
        Dim lpApplicationName As String
        Dim lpKeyName As String
        Dim lpDefault As String
        Dim lResult As Integer
        ' A 256-character buffer receives the value. The API writes the text followed by a null,
        ' and the cut below keeps only what comes before the first Chr(0).
        Dim strBuff As New Compatibility.VB6.FixedLengthString(256)
        Dim strReturnedString As String

        lpApplicationName = "Erase"
        lpKeyName = "PoListA"
        lpDefault = ""
        lResult = GetPrivateProfileString(lpApplicationName, lpKeyName, lpDefault, strBuff.Value, 256, m_strIniPath)
        ' InStr finds the terminating null, and Left keeps everything before it. A stored value of
        ' C:\a.txt followed by the null gives C:\a.txt.
        strReturnedString = VB.Left(strBuff.Value, InStr(strBuff.Value, Chr(0)) - 1)
        txtPoList(0).Text = strReturnedString

        lpApplicationName = "Erase"
        lpKeyName = "PoListB"
        lpDefault = ""
        lResult = GetPrivateProfileString(lpApplicationName, lpKeyName, lpDefault, strBuff.Value, 256, m_strIniPath)
        strReturnedString = VB.Left(strBuff.Value, InStr(strBuff.Value, Chr(0)) - 1)
        txtPoList(1).Text = strReturnedString

        ' A missing key gives 0, which is CheckState.Unchecked. The stored numbers are the enum
        ' values written by IniData_Set: 0, 1 or 2.
        CbxPoList(0).CheckState = CType(GetPrivateProfileInt("Erase", "CheckBoxA", 0, m_strIniPath), CheckState)
        CbxPoList(1).CheckState = CType(GetPrivateProfileInt("Erase", "CheckBoxB", 0, m_strIniPath), CheckState)

        lResult = GetPrivateProfileInt("Erase", "OptionButton", 0, m_strIniPath)
        ' The stored number is used directly as the option-button index. IniData_Set writes only 0
        ' or 1.
        optChoice(lResult).Checked = True
        ' The stored value is a list index. The default 0 selects the item "1".
        cmbWeek.SelectedIndex = GetPrivateProfileInt("Erase", "DropDown", 0, m_strIniPath)
        ' These three switches are only read from the ini here and written back on close.
        ' g_lngSort = 1 picks date-order matching, g_lngSpace = 1 turns on column padding, and
        ' g_lngOwnerSpace = 0 right-aligns owner names.
        g_lngSort = GetPrivateProfileInt("Erase", "Sort", 0, m_strIniPath)
        g_lngSpace = GetPrivateProfileInt("Erase", "Space", 0, m_strIniPath)
        g_lngOwnerSpace = GetPrivateProfileInt("Erase", "OwnerSpace", 0, m_strIniPath)

        With Me
            ' Positions are stored in twips and converted to pixels. When a key is missing, the
            ' defaults give a 10905 by 8790 twip window at 0,0. Windows ini key lookup ignores
            ' case, so "left" here reads the "Left" key written on close.
            .Left = VB6.TwipsToPixelsX(GetPrivateProfileInt("Form", "left", 0, m_strIniPath))
            .Width = VB6.TwipsToPixelsX(GetPrivateProfileInt("Form", "Width", 10905, m_strIniPath))
            .Top = VB6.TwipsToPixelsY(GetPrivateProfileInt("Form", "Top", 0, m_strIniPath))
            .Height = VB6.TwipsToPixelsY(GetPrivateProfileInt("Form", "Height", 8790, m_strIniPath))
            ' The integer is taken as a FormWindowState: 0 Normal, 1 Minimized, 2 Maximized.
            .WindowState = GetPrivateProfileInt("Form", "WindowState", 0, m_strIniPath)
        End With

    End Sub

    '●フォームリサイズ対策（ｺﾝﾎﾟｼﾞｯﾄ型関数）
    Private Sub frmMain_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Each layout step that raises an error is skipped and the next one still runs, so one bad
        ' size cannot stop the rest of the layout.
        On Error Resume Next

        Dim i As Integer

        With Me
            ' A minimized form has no usable client area, so no control is moved.
            If .WindowState = FormWindowState.Minimized Then Exit Sub

            ' Enforces a minimum size of 7200 by 3200 twips. At 15 twips per pixel that is 480 by
            ' about 213 pixels. Setting Width or Height here raises Resize again with the
            ' corrected size.
            If VB6.PixelsToTwipsX(.Width) < 7200 Then .Width = VB6.TwipsToPixelsX(7200)
            If VB6.PixelsToTwipsY(.Height) < 3200 Then .Height = VB6.TwipsToPixelsY(3200)
        End With

        For i = 0 To 1
            ' Right-aligns the open button with a 120 twip margin and places the browse button
            ' directly to its left. For example, a 10800 twip client and a 1200 twip button give
            ' Exe.Left = 9480, and a 600 twip browse button then sits at 8880.
            cmdPoListExe(i).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(cmdPoListExe(i).Width) - 120)
            cmdPoListRef(i).Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdPoListExe(i).Left) - VB6.PixelsToTwipsX(cmdPoListRef(i).Width))

            ' The path box stretches up to the browse button. It is widened by what is left after
            ' subtracting 2745 twips, so with the browse button at 8880 the width is 6135.
            txtPoList(i).Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdPoListRef(i).Left) - 2745)
        Next i

        With txtPickList
            ' The result box fills the client area down to 800 twips above the bottom and to 120
            ' twips from the right, leaving room for the bottom button row.
            .Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Top) - 800)
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(.Left) - 120)
        End With

        With cmdQuit
            ' The bottom row is laid out right to left: Quit at the corner with a 120 twip margin,
            ' then Copy and PickUp, each 225 twips to the left of the previous one. The order
            ' matters because each Left is computed from the button placed before it.
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - 120)
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(.Width) - 120)
        End With

        With cmdCopy
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - 120)
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdQuit.Left) - VB6.PixelsToTwipsX(.Width) - 225)
        End With

        With cmdPickUp
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - 120)
            .Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(cmdCopy.Left) - VB6.PixelsToTwipsX(.Width) - 225)
        End With

        With lblResult
            ' The result label keeps 4560 twips free on its right. Its Top sits 160 twips above
            ' the bottom, and lblState below sits 210 twips above the bottom.
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - 160)
            .Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(.Left) - 4560)
        End With

        With lblState
            .Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(.Height) - 210)
        End With

    End Sub

    '▲PO馬一覧テキスト場所　参照ボタンクリック
    Private Sub cmdPoListRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPoListRef.Click
        ' Control-array index 0 or 1 picks list A or B. The same index selects the matching
        ' txtPoList box.
        Dim Index As Short = cmdPoListRef.GetIndex(eventSender)

        On Error GoTo PoListRef_ERROR

        Dim strBackup As String

        strBackup = txtPoList(Index).Text

        ' The file name is cleared first, so a cancelled dialog leaves it empty and the line below
        ' restores the previous path.
        dlgPoListOpen.FileName = ""
        dlgPoListOpen.ShowDialog()

        txtPoList(Index).Text = dlgPoListOpen.FileName

        If txtPoList(Index).Text = "" Then txtPoList(Index).Text = strBackup

        Exit Sub

' Errors from the dialog are ignored, and the text box keeps whatever it held at that moment.
PoListRef_ERROR:
    End Sub

    '▲PO馬一覧テキスト場所　D&Dイベント
    Private Sub txtPoList_DragDrop(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs) Handles txtPoList.DragDrop
        Dim index As Short = txtPoList.GetIndex(eventSender)

        On Error GoTo PoListD_ERROR

        ' The first dropped file; a drop without files ends in the handler and changes nothing.
        txtPoList(index).Text = eventArgs.Data.GetData(DataFormats.FileDrop)(0)
        Exit Sub

PoListD_ERROR:
    End Sub

    Private Sub txtPoList_DragEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DragEventArgs) Handles txtPoList.DragEnter
        ' Only file drops get the Copy effect. Other data keeps the None effect, so DragDrop does
        ' not fire for it.
        If eventArgs.Data.GetDataPresent(DataFormats.FileDrop) Then eventArgs.Effect = DragDropEffects.Copy
    End Sub

    '▲PO馬一覧テキスト場所　表示ボタンクリック
    Private Sub cmdPoListExe_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPoListExe.Click
        Dim Index As Short = cmdPoListExe.GetIndex(eventSender)

        On Error GoTo PoListExe_ERROR

        Dim lngInf As Integer
        Dim strPath As String

        strPath = txtPoList(Index).Text
        ' Path_Check returns 1 when the file exists, 2 when the path is empty and 3 when nothing
        ' is found.
        lngInf = Path_Check(strPath)
        If lngInf = 2 Then
            Error_Output("PO馬一覧テキストが指定されていません。", "テキスト表示処理")
            Exit Sub
        ElseIf lngInf = 3 Then
            Error_Output("PO馬一覧テキストが見つかりません。" & vbCrLf & "[" & strPath & "]", "テキスト表示処理")
            Exit Sub
        End If

        ' The shell "open" verb launches whatever program is associated with the file's type, with
        ' the executable's folder as the working directory. Its result is not checked, and a
        ' failed launch raises no .NET error, so the handler sees only exceptions.
        lngInf = ShellExecute(Me.Handle.ToInt32, "open", txtPoList(Index).Text, Nothing, My.Application.Info.DirectoryPath, SW_SHOWNORMAL)
        Exit Sub

PoListExe_ERROR:
        Error_Output("テキストエディタ起動エラーです。", "テキスト表示処理")
    End Sub

    'PO馬一覧テキスト存在チェック
    Private Function Path_Check(ByVal strPath As String) As Integer
        ' Dir returns an empty string when no file matches the path.
        If strPath = "" Then
            Return 2
        ElseIf Dir(strPath) = "" Then
            Return 3
        Else
            Return 1
        End If
    End Function

    '検索ボタンクリック
    Private Sub cmdPickUp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPickUp.Click

        'ボタン操作無効化
        Button_Set(0)

        ' Runs the whole search as a chain. Each stage reports its own failure through
        ' Error_Output and returns False, and the GoTo skips the rest. The order is required:
        ' SiteMap_Load alone walks sitemap, index and every entry page, filling g_typEntryArray;
        ' Entry_Check needs both the lists and that array; Array_Erase runs last so the next
        ' search starts empty.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'PO馬一覧テキスト読み込み処理
        If Not HorseList_Get() Then GoTo PickUp_END

        'サイトマップ読み込み処理
        If Not SiteMap_Load() Then GoTo PickUp_END

        '■抹消チェック
        If Not Entry_Check() Then GoTo PickUp_END

        '■抹消チェック結果テキスト作成
        If Not Entry_Output() Then GoTo PickUp_END

        '変数を初期化
        If Not Array_Erase() Then GoTo PickUp_END

        ' Focus goes to the results only when every stage succeeded.
        txtPickList.Focus()

PickUp_END:
        ' Success and failure both reach this point, so the cursor and the controls are always
        ' restored before the handler returns.
        Me.Cursor = System.Windows.Forms.Cursors.Default

        'ボタン操作有効化
        Button_Set(1)

        Exit Sub

    End Sub

    'ボタン制御
    Private Sub Button_Set(ByVal lngNum As Integer)
        ' 0 locks the form for a search and 1 unlocks it; any other value changes nothing. The
        ' loop covers the per-list control pairs, and the shared controls are simply set on both
        ' passes.
        Dim i As Integer

        For i = 0 To 1
            If lngNum = 0 Then

                cmdPickUp.Enabled = False
                cmdCopy.Enabled = False

                CbxPoList(i).Enabled = False
                txtPoList(i).Enabled = False
                cmdPoListRef(i).Enabled = False
                cmdPoListExe(i).Enabled = False

                cmdQuit.Text = "中止"

                ' Sets the search-running state: Quit now stops the search, and any stop request
                ' left over from the last run is cleared.
                g_bolPick = True
                g_bolStop = False

                optChoice(i).Enabled = False
                cmbWeek.Enabled = False

            ElseIf lngNum = 1 Then

                cmdPickUp.Enabled = True
                cmdCopy.Enabled = True

                CbxPoList(i).Enabled = True
                txtPoList(i).Enabled = True
                cmdPoListRef(i).Enabled = True
                cmdPoListExe(i).Enabled = True

                cmdQuit.Text = "終了"

                ' g_bolStop is left as it is here. It is reset only when the next search starts
                ' through Button_Set(0).
                g_bolPick = False

                optChoice(i).Enabled = True
                cmbWeek.Enabled = True

            End If

        Next i
    End Sub

    'PO馬一覧テキスト読み込み処理
    Private Function HorseList_Get() As Boolean
        ' Reads every checked list into g_typDraftArray(i).typOwnerArray and returns True only
        ' when each checked list yields at least one row. An unchecked list is not read and keeps
        ' its earlier array.
        HorseList_Get = False

        lblState.Text = "検索開始"
        lblResult.Text = "PO馬一覧テキスト読み込み中・・・"

        Dim i As Integer
        Dim j As Integer
        Dim d As Integer
        Dim strBackup As String
        Dim strHorseName As String
        Dim strOwnerName As String

        ' One file number is reused for both lists, which works because each file is closed before
        ' the next one opens.
        Dim lngFileNumber As Integer = FreeFile()

        ' Slot i is paired with checkbox i and text box i, so the slots of g_typDraftArray line up
        ' with the two lists on the form.
        For i = 0 To UBound(g_typDraftArray)
            If CbxPoList(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                g_typDraftArray(i).bolChecked = True
            Else
                g_typDraftArray(i).bolChecked = False
            End If
            g_typDraftArray(i).strListPath = txtPoList(i).Text
            ' The widest owner name is measured again for each run. Space_Pad uses it to align the
            ' owner column.
            g_typDraftArray(i).lngOwnerNameMax = 0

            If g_typDraftArray(i).bolChecked Then
                d = Path_Check(g_typDraftArray(i).strListPath)
                If d = 2 Then
                    Error_Output("PO馬一覧テキストが指定されていません。", "PO馬一覧テキスト読み込み処理")
                    Exit Function
                ElseIf d = 3 Then
                    Error_Output("PO馬一覧テキストが見つかりません。" & vbCrLf & "[" & g_typDraftArray(i).strListPath & "]", "PO馬一覧テキスト読み込み処理")
                    Exit Function
                End If

                FileOpen(lngFileNumber, g_typDraftArray(i).strListPath, OpenMode.Input)
                j = 0

                Do While EOF(lngFileNumber) = False
                    strBackup = ""
                    strBackup = LineInput(lngFileNumber)

                    ' Only lines containing a comma are kept. Blank lines and lines without a
                    ' comma are skipped without a message.
                    If strBackup Like "*,*" Then
                        ' Splits at the first comma only. For example, Foo,Bar,Baz gives the horse
                        ' name Foo and the owner name Bar,Baz.
                        d = InStr(strBackup, ",")
                        strHorseName = VB.Left(strBackup, d - 1)
                        strOwnerName = VB.Right(strBackup, Len(strBackup) - d)

                        ' The array grows by one element per accepted line. j counts the accepted
                        ' lines and is therefore also the next free index.
                        ReDim Preserve g_typDraftArray(i).typOwnerArray(j)
                        g_typMalloc.bolOwner(i) = True
                        g_typDraftArray(i).typOwnerArray(j).strHorseName = strHorseName
                        g_typDraftArray(i).typOwnerArray(j).strOwnerName = strOwnerName

                        ' Width is counted in bytes under g_SJIS rather than in characters, so
                        ' names whose characters take two bytes count double. This matches the
                        ' byte-based padding in Space_Pad.
                        d = g_SJIS.GetByteCount(strOwnerName)
                        If g_typDraftArray(i).lngOwnerNameMax < d Then
                            g_typDraftArray(i).lngOwnerNameMax = d
                        End If

                        j = j + 1

                        ' Yields to the UI every 10 accepted rows. The stop flag is not checked
                        ' during file reading.
                        If j Mod 10 = 0 Then
                            Timer_Wait()
                        End If
                    End If
                Loop
                FileClose(lngFileNumber)

                ' A checked list with no comma line is an error for the whole search.
                If j = 0 Then
                    Error_Output("PO馬一覧テキストを「*,*」の書式で書いてください。" & vbCrLf & "[" & g_typDraftArray(i).strListPath & "]", "PO馬一覧テキスト読み込み処理")
                    Exit Function
                End If

            End If
        Next i

        HorseList_Get = True
    End Function

    'ブラウザロード待機のためスリープ
    Private Sub Timer_Wait()
        ' Every polling loop relies on this call. DoEvents lets WebBrowser events, ProgressChanged
        ' and Quit clicks run, which is the only way g_lngLoadCompleted and g_bolStop change
        ' during a loop. The 10 ms sleep keeps the loops from spinning.
        Application.DoEvents()
        Sleep(10)
    End Sub

    'サイトマップ読み込み処理
    Private Function SiteMap_Load() As Boolean
        SiteMap_Load = False

        Dim strSource As String

        ' Reset before navigating, so the wait loop below sees only the completion of this
        ' navigation and not a stale one.
        g_lngLoadCompleted = 0
        strSource = ""

        lblResult.Text = "サイトマップ読み込み中・・・"

        WebBrowser1.Navigate(New System.Uri("http://jra.jp/sitemap/index.html"))

        ' Waits until ProgressChanged reports the download finished, or until the user stops the
        ' search.
        Do
            Timer_Wait()
            If (g_bolStop) Then
                Error_Output("サイトマップの読み込みを中止しました。", "サイトマップ読み込み処理")
                Exit Function
            End If
        Loop Until g_lngLoadCompleted <> 0

        If g_lngLoadCompleted < 0 Then
            Error_Output("サイトマップの読み込みエラーです。", "サイトマップ読み込み処理")
            Exit Function
        End If

        ' A finished download does not guarantee a finished document. The loop keeps reading the
        ' whole HTML until a fixed marker phrase from the sitemap appears. It ends only on that
        ' marker, a detected error page, or a stop request.
        Do
            Timer_Wait()

            ' Both the document and its body are checked before reading innerHTML, because either
            ' can still be Nothing while the page is being built.
            If Not WebBrowser1.Document.DomDocument Is Nothing Then
                If Not WebBrowser1.Document.DomDocument.body Is Nothing Then
                    strSource = WebBrowser1.Document.DomDocument.documentElement.innerHTML
                End If
            End If

            ' ErrorPage_Check has already shown a message when it returns False.
            If Not ErrorPage_Check(strSource) Then Exit Function

            If (g_bolStop) Then
                Error_Output("サイトマップの読み込みを中止しました。", "サイトマップ読み込み処理")
                Exit Function
            End If

            If InStr(strSource, "ＪＲＡからのお願い・お知らせ") > 0 Then
                Exit Do
            End If

        Loop

        ' The result of the whole web chain comes back through SiteMap_Parse, which goes on to
        ' EntryTop_Load.
        SiteMap_Load = SiteMap_Parse()
    End Function

    'サイトマップ解析処理
    Private Function SiteMap_Parse() As Boolean
        ' Any COM or parsing error lands at the handler, which reports it. The function then
        ' returns False because nothing assigned True.
        On Error GoTo SiteMapParse_ERROR

        Dim objAllElements As MSHTML.IHTMLElementCollection = Nothing
        Dim objElement As MSHTML.HTMLAnchorElement = Nothing
        Dim blnSiteMapParse As Boolean = False
        Dim i As Integer

        ' Cleared so the check after the loop can tell whether any anchor with the wanted text was
        ' found.
        g_strEntryAction = ""

        objAllElements = WebBrowser1.Document.DomDocument.getElementsByTagName("A")
        If objAllElements.length = 0 Then
            Error_Output("Aタグ一括取得エラーです。", "サイトマップ解析処理")
        Else
            ' Every anchor is scanned. When several anchors carry the wanted text, the last one
            ' overwrites g_strEntryAction.
            For i = 0 To objAllElements.length - 1

                objElement = objAllElements.item(i)
                If objElement Is Nothing Then
                    Error_Output("Aタグ取得エラーです。", "サイトマップ解析処理")
                    GoTo SiteMapParse_END
                ElseIf objElement.innerText = "競走馬登録/抹消一覧" Then
                    ' Keeps only the doAction(...) call from the anchor's HTML. EntryTop_Load
                    ' later runs it through a javascript: URI.
                    g_strEntryAction = DoAction_Get((objElement.outerHTML))
                End If

                ' One yield per anchor keeps the form responsive and lets a stop request be seen
                ' during long pages.
                Timer_Wait()
                If (g_bolStop) Then
                    Error_Output("サイトマップの解析を中止しました。", "サイトマップ解析処理")
                    GoTo SiteMapParse_END
                End If

            Next i

            If g_strEntryAction = "" Then
                Error_Output("競走馬登録/抹消一覧のリンクが見つかりません。", "サイトマップ解析処理")
                GoTo SiteMapParse_END
            End If

            ' Continues the chain: loads the index page, parses it, and through it every detail
            ' page.
            If Not EntryTop_Load() Then GoTo SiteMapParse_END

            blnSiteMapParse = True
        End If

SiteMapParse_END:
        ' The COM wrappers are released explicitly on every exit path. Only the last element taken
        ' from the collection is still held at this point.
        If objElement IsNot Nothing AndAlso Marshal.IsComObject(objElement) Then Marshal.ReleaseComObject(objElement)
        If objAllElements IsNot Nothing AndAlso Marshal.IsComObject(objAllElements) Then Marshal.ReleaseComObject(objAllElements)

        Return blnSiteMapParse

SiteMapParse_ERROR:
        Error_Output("サイトマップ解析エラーです。", "サイトマップ解析処理")
    End Function

    '●doActionメソッド取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function DoAction_Get(ByRef strSource As String) As String

        '■変数宣言
        Dim strAction As String
        Dim strBackup As String
        Dim lngPosition1 As Integer
        Dim lngPosition2 As Integer

        '■初期化
        DoAction_Get = ""
        strAction = ""
        strBackup = ""

        ' Returns the text from the first "doAction" up to and including the first ")" after it.
        ' For example, an href of javascript:doAction('/x','ab') gives doAction('/x','ab'). An
        ' empty result tells the caller that extraction failed.
        lngPosition1 = InStr(strSource, "doAction")
        lngPosition2 = InStr(lngPosition1, strSource, ")")
        If (lngPosition1 = 0 Or lngPosition2 = 0) Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("doActionメソッドが見つかりません。", "doActionメソッド取得処理")
        Else
            ' The length is end - start + 1, so the closing parenthesis is included.
            strBackup = Mid(strSource, lngPosition1, lngPosition2 - lngPosition1 + 1)
            If strBackup = "" Then
                '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
                Error_Output("doActionメソッドが見つかりません。", "doActionメソッド取得処理")
            Else
                strAction = strBackup
            End If
        End If
        DoAction_Get = strAction
    End Function

    '競走馬登録／抹消一覧初期画面読み込み処理
    Private Function EntryTop_Load() As Boolean

        EntryTop_Load = False

        Dim dtmTimeLimit As Date
        Dim strSource As String

        ' Reset before navigating, as in SiteMap_Load, so the wait sees only this page's
        ' completion.
        g_lngLoadCompleted = 0
        strSource = ""

        lblResult.Text = "競走馬登録／抹消一覧読み込み中・・・"

        ' The URI is "javascript:" followed by the stored call and a semicolon, so the sitemap
        ' page still loaded in the browser runs its own doAction function, and that function loads
        ' the index page.
        WebBrowser1.Navigate(New Uri(g_strActionHeader & g_strEntryAction & ";"))

        Do

            Timer_Wait()

            If (g_bolStop) Then
                Error_Output("競走馬登録／抹消一覧の読み込みを中止しました。", "競走馬登録／抹消一覧読み込み処理")
                Exit Function
            End If

        Loop Until g_lngLoadCompleted <> 0

        ' A negative completion value ends the chain without a message from here.
        If g_lngLoadCompleted < 0 Then Exit Function

        ' Unlike the sitemap wait, the index-page wait gives up after 30 seconds without both
        ' marker phrases.
        dtmTimeLimit = DateAdd(DateInterval.Second, 30, Now)

        Do

            Timer_Wait()

            If Not WebBrowser1.Document.DomDocument Is Nothing Then
                If Not WebBrowser1.Document.DomDocument.body Is Nothing Then
                    strSource = WebBrowser1.Document.DomDocument.documentElement.innerHTML
                End If
            End If

            If Not ErrorPage_Check(strSource) Then Exit Function

            If (g_bolStop) Then
                Error_Output("競走馬登録／抹消一覧の読み込みを中止しました。", "競走馬登録／抹消一覧読み込み処理")
                Exit Function
            End If

            ' Both phrases must be present. That shows the index page has fully arrived, not just
            ' a partial document.
            If InStr(strSource, "通常、月曜日の１１時頃および木曜日の１８時頃に掲載いたします。") > 0 _
            AndAlso InStr(strSource, "ご利用に際して") > 0 Then
                Exit Do
            End If

            ' On timeout the user gets an information box instead of Error_Output. The controls
            ' are re-enabled afterwards by cmdPickUp_Click's own Button_Set(1).
            If dtmTimeLimit < Now Then
                Me.Cursor = System.Windows.Forms.Cursors.Default
                cmdQuit.Focus()
                lblResult.Text = "JRA公式サイトに競走馬登録／抹消一覧が登録されているか確認して下さい。"
                MsgBox("JRA公式サイトに競走馬登録／抹消一覧が登録されていない可能性があります。" & vbCrLf & "競走馬登録／抹消一覧が登録されているか確認して下さい。", MsgBoxStyle.Information, "Erase Pick Up - 競走馬登録／抹消一覧読み込み処理 - 確認")
                Exit Function
            End If

        Loop

        EntryTop_Load = EntryTop_Parse()
    End Function

    '競走馬登録／抹消一覧初期画面解析処理
    Private Function EntryTop_Parse() As Boolean
        On Error GoTo EntryTopParse_ERROR

        Dim dtmBackup As Date
        Dim lngBackup As Integer
        Dim lngPosition As Integer
        Dim lngMaxResult As Integer
        Dim objAllTdElement As MSHTML.IHTMLElementCollection = Nothing
        Dim objTdElement As MSHTML.HTMLTableCell = Nothing
        Dim strBackup As String

        EntryTop_Parse = False

        lngMaxResult = 0
        ' Only a starting value for the ByRef date. Date_Get replaces it for each matching cell.
        dtmBackup = DateAdd(DateInterval.Day, (cmbWeek.SelectedIndex + 1) * -1, CDate(DateString))

        objAllTdElement = WebBrowser1.Document.DomDocument.getElementsByTagName("TD")
        If objAllTdElement.length = 0 Then
            Error_Output("TABLEタグ一括取得エラーです。", "競走馬登録／抹消一覧解析処理")
            Exit Function
        End If

        For lngPosition = 0 To objAllTdElement.length - 1

            objTdElement = objAllTdElement.item(lngPosition)

            If objTdElement Is Nothing Then
                Error_Output("TDタグ取得エラーです。", "競走馬登録／抹消一覧解析処理")
                GoTo EntryTopParse_END
            End If

            ' A row of the index is a TD with class datefileBtn whose text is a year-month-day
            ' date followed by a head count in parentheses. All other cells are skipped.
            If objTdElement.className = "datefileBtn" _
            And objTdElement.innerText Like "*年*月*日抹消(*頭)" Then

                ' Date_Get writes the parsed date into dtmBackup. It returns False after reporting
                ' when the date marks are missing.
                If Not Date_Get((objTdElement.innerText), dtmBackup) Then
                    GoTo EntryTopParse_END
                End If

                ReDim Preserve g_typEntryArray(lngMaxResult)
                ' The strDate format must match the page's own text, because Entry_Load waits for
                ' strDate followed by a fixed suffix before parsing a detail page.
                g_typEntryArray(lngMaxResult).strDate = VB6.Format(dtmBackup, "yyyy年m月d日")
                g_typEntryArray(lngMaxResult).datDate = dtmBackup

                ' The head count from the cell's text is stored and later checked against the
                ' number of table rows on the detail page. A negative value means HorseNumber_Get
                ' could not find it.
                lngBackup = HorseNumber_Get((objTdElement.innerText))
                If lngBackup < 0 Then
                    GoTo EntryTopParse_END
                End If
                g_typEntryArray(lngMaxResult).lngHorseNumber = lngBackup

                ' Each entry keeps its own doAction call, which Entry_Load runs to open that
                ' entry's detail page.
                strBackup = DoAction_Get((objTdElement.innerHTML))
                If strBackup = "" Then
                    GoTo EntryTopParse_END
                Else
                    g_typEntryArray(lngMaxResult).strAction = strBackup
                End If

                lngMaxResult = lngMaxResult + 1

                ' With optChoice(1) checked, collection stops after SelectedIndex + 1 entries; for
                ' example, choosing "3" keeps the first three matching cells in page order. With
                ' optChoice(0), every matching cell is kept.
                If optChoice(1).Checked = True And (cmbWeek.SelectedIndex + 1) = lngMaxResult Then Exit For

            End If

            Timer_Wait()

            If (g_bolStop) Then
                Error_Output("競走馬登録／抹消一覧の解析を中止しました。", "競走馬登録／抹消一覧解析処理")
                GoTo EntryTopParse_END
            End If

        Next lngPosition

        ' Finding no dated entry at all is reported as an error.
        If lngMaxResult < 1 Then
            Error_Output("抹消情報取得エラーです。", "競走馬登録／抹消一覧解析処理")
            GoTo EntryTopParse_END
        End If

        ' Loads and parses the detail page of every collected entry.
        If Not Entry_Load() Then GoTo EntryTopParse_END

        EntryTop_Parse = True

EntryTopParse_END:
        If objTdElement IsNot Nothing AndAlso Marshal.IsComObject(objTdElement) Then Marshal.ReleaseComObject(objTdElement)
        If objAllTdElement IsNot Nothing AndAlso Marshal.IsComObject(objAllTdElement) Then Marshal.ReleaseComObject(objAllTdElement)
        Exit Function

EntryTopParse_ERROR:
        Error_Output("競走馬登録／抹消一覧解析エラーです。", "競走馬登録／抹消一覧解析処理")
    End Function

    '●日付取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function Date_Get(ByRef strSource As String, ByRef datDate As Date) As Boolean

        '■変数宣言
        Dim lngResult As Integer
        Dim lngPosition1 As Integer
        Dim lngPosition2 As Integer
        Dim strYear As String
        Dim strMonth As String
        Dim strDay As String

        '■初期化
        Date_Get = False
        lngResult = 0
        lngPosition1 = 0
        lngPosition2 = 0
        strYear = ""
        strMonth = ""
        strDay = ""

        ' For text shaped like YYYY年M月D日, the year is taken as the four characters before 年, the
        ' month as the text between 年 and 月, and the day as the text between 月 and 日.
        lngPosition1 = InStr(strSource, "年")
        lngPosition2 = InStr(lngPosition1, strSource, "月")
        lngResult = InStr(lngPosition1, strSource, "日")
        If (lngPosition1 = 0 Or lngPosition2 = 0 Or lngResult = 0) Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("日付の記述が見つかりません。", "日付取得処理")
        Else
            strYear = Mid(strSource, lngPosition1 - 4, 4)
            strMonth = Mid(strSource, lngPosition1 + 1, lngPosition2 - lngPosition1 - 1)
            strDay = Mid(strSource, lngPosition2 + 1, lngResult - lngPosition2 - 1)
            ' The three parts are joined as Y/M/D and converted with DateValue. A part that is not
            ' a number raises, and EntryTop_Parse's error handler catches that.
            datDate = DateValue(strYear & "/" & strMonth & "/" & strDay)
            Date_Get = True
        End If

    End Function

    '●抹消頭数取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function HorseNumber_Get(ByRef strSource As String) As Integer

        '■変数宣言
        Dim lngPosition1 As Integer
        Dim lngPosition2 As Integer

        '■初期化
        HorseNumber_Get = -1
        lngPosition1 = 0
        lngPosition2 = 0

        ' The "抹消(" mark is three characters long, so the count starts three characters after it.
        ' In ...抹消(12頭), 頭 sits five characters after 抹, so Mid takes 2 characters, giving 12.
        lngPosition1 = InStr(strSource, "抹消(")
        lngPosition2 = InStr(lngPosition1, strSource, "頭")
        If (lngPosition1 = 0 Or lngPosition2 = 0) Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("抹消頭数の記述が見つかりません。", "抹消頭数取得処理")
        Else
            HorseNumber_Get = CInt(Mid(strSource, lngPosition1 + 3, lngPosition2 - lngPosition1 - 3))
        End If

    End Function

    '競走馬登録／抹消一覧読み込み処理
    Private Function Entry_Load() As Boolean
        Entry_Load = False

        Dim lngResult As Integer
        Dim strSource As String

        ' One detail page is loaded per entry, in the order the entries were collected. Each
        ' navigation runs the stored doAction call in whatever page is loaded at that moment.
        For lngResult = 0 To UBound(g_typEntryArray)

            g_lngLoadCompleted = 0
            strSource = ""

            lblResult.Text = "抹消一覧（" & g_typEntryArray(lngResult).strDate & "）（" & g_typEntryArray(lngResult).lngHorseNumber & "頭）読み込み中・・・"

            ' Same javascript: URI scheme as EntryTop_Load, using this entry's own doAction call.
            WebBrowser1.Navigate(New Uri(g_strActionHeader & g_typEntryArray(lngResult).strAction & ";"))

            Do

                Timer_Wait()

                If (g_bolStop) Then
                    Error_Output("抹消一覧（" & g_typEntryArray(lngResult).strDate & "）の読み込みを中止しました。", "抹消一覧読み込み処理")
                    Exit Function
                End If

            Loop Until g_lngLoadCompleted <> 0

            If g_lngLoadCompleted < 0 Then Exit Function

            Do

                Timer_Wait()

                If Not WebBrowser1.Document.DomDocument Is Nothing Then
                    If Not WebBrowser1.Document.DomDocument.body Is Nothing Then
                        strSource = WebBrowser1.Document.DomDocument.documentElement.innerHTML
                    End If
                End If

                If Not ErrorPage_Check(strSource) Then Exit Function

                If (g_bolStop) Then
                    Error_Output("抹消一覧（" & g_typEntryArray(lngResult).strDate & "）の読み込みを中止しました。", "抹消一覧読み込み処理")
                    Exit Function
                End If

                ' Waits for this entry's date followed by its suffix, plus two fixed phrases, so a
                ' page left over from the previous entry cannot be parsed by mistake. This loop
                ' has no time limit.
                If InStr(strSource, g_typEntryArray(lngResult).strDate & "抹消分") > 0 _
                AndAlso InStr(strSource, "入着賞金") > 0 _
                AndAlso InStr(strSource, "ご利用に際して") > 0 Then
                    Exit Do
                End If

            Loop

            ' Any parse failure ends the whole load. Entries already parsed keep their horse
            ' arrays.
            If Not Entry_Parse(lngResult) Then Exit Function

        Next lngResult

        Entry_Load = True
    End Function

    '抹消一覧解析処理
    Private Function Entry_Parse(ByVal lngIndex As Integer) As Boolean
        On Error GoTo EntryParse_ERROR

        Dim i As Integer
        Dim j As Integer
        Dim objAllTableElement As MSHTML.IHTMLElementCollection = Nothing
        Dim objTableElement As MSHTML.HTMLTable = Nothing
        Dim objTBodyElement As MSHTML.HTMLTableSection = Nothing
        Dim objTrElement As MSHTML.HTMLTableRow = Nothing
        Dim objAllTdElement As MSHTML.IHTMLElementCollection = Nothing
        Dim objTdElement As MSHTML.HTMLTableCell = Nothing
        Dim lngHorseCounter As Integer
        Dim strBackup As String

        Entry_Parse = False
        lngHorseCounter = 0

        ' Only the first table with class gray12 is read; the Exit For after its rows ends the
        ' scan.
        objAllTableElement = WebBrowser1.Document.DomDocument.getElementsByTagName("table")
        If objAllTableElement.length = 0 Then
            Error_Output("TABLEタグ一括取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
            GoTo EntryParse_END
        End If

        For i = 0 To objAllTableElement.length - 1

            objTableElement = objAllTableElement.item(i)

            ' Every table on the page must have at least one child, otherwise the whole page is
            ' rejected.
            If objTableElement Is Nothing Or Not objTableElement.hasChildNodes() Or objTableElement.children.Length = 0 Then
                Error_Output("TABLEタグ取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                GoTo EntryParse_END
            End If

            If objTableElement.className = "gray12" Then

                ' The first child of the table is taken as its body section. Its child rows are
                ' the header at index 0 and then one row per horse.
                objTBodyElement = objTableElement.children(0)

                If objTBodyElement Is Nothing Then
                    Error_Output("TBODYタグ取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                    GoTo EntryParse_END
                End If

                ' The rows minus the header must equal the head count from the index page. For
                ' example, 12 horses means 13 rows, and any mismatch rejects the page.
                If g_typEntryArray(lngIndex).lngHorseNumber <> objTBodyElement.children.Length - 1 Then
                    Error_Output("TBODYタグ内TRタグ数エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                    GoTo EntryParse_END
                End If

                ' Starts at 1 to skip the header row.
                For j = 1 To CInt(objTBodyElement.children.Length - 1)

                    objTrElement = objTBodyElement.children(j)

                    If objTrElement Is Nothing Then
                        Error_Output("TRタグ取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If

                    ' Adds one horse per row. Cells are read by position: column 0 holds the horse
                    ' name before the first <BR>, column 1 the stable text, and column 3 sire and
                    ' dam separated by <BR>. Column 2 is not read.
                    ReDim Preserve g_typEntryArray(lngIndex).typHorseArray(lngHorseCounter)
                    g_typMalloc.bolHorse = True

                    '馬名
                    objTdElement = objTrElement.children(0)
                    If objTdElement Is Nothing Then
                        Error_Output("TDタグ（馬名）取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If

                    strBackup = HorseName_Get((objTdElement.innerHTML))
                    If strBackup = "" Then
                        GoTo EntryParse_END
                    Else
                        g_typEntryArray(lngIndex).typHorseArray(lngHorseCounter).strHorseName = strBackup
                    End If

                    Timer_Wait()
                    If (g_bolStop) Then
                        Error_Output("抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）の解析を中止しました。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If

                    '厩舎名
                    objTdElement = objTrElement.children(1)
                    If objTdElement Is Nothing Then
                        Error_Output("TDタグ（厩舎名）取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If

                    ' The stable name is the cell's plain text and must not be empty.
                    strBackup = objTdElement.innerText
                    If strBackup = "" Then
                        Error_Output("TDタグ（厩舎名）取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    Else
                        g_typEntryArray(lngIndex).typHorseArray(lngHorseCounter).strStableName = strBackup
                    End If

                    '父名・母名
                    objTdElement = objTrElement.children(3)
                    If objTdElement Is Nothing Then
                        Error_Output("TDタグ（父名・母名）取得エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If

                    ' The sire is the part of the cell HTML before the first <BR>, with trailing
                    ' spaces trimmed. The dam is the part after it, taken by MotherName_Get.
                    strBackup = FatherName_Get((objTdElement.innerHTML))
                    If strBackup = "" Then
                        GoTo EntryParse_END
                    Else
                        g_typEntryArray(lngIndex).typHorseArray(lngHorseCounter).strFatherName = strBackup
                    End If

                    strBackup = MotherName_Get((objTdElement.innerHTML))
                    If strBackup = "" Then
                        GoTo EntryParse_END
                    Else
                        g_typEntryArray(lngIndex).typHorseArray(lngHorseCounter).strMotherName = strBackup
                    End If

                    lngHorseCounter = lngHorseCounter + 1

                    Timer_Wait()
                    If (g_bolStop) Then
                        Error_Output("抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）の解析を中止しました。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                        GoTo EntryParse_END
                    End If
                Next j
                ' Stops at the first gray12 table once its rows are read.
                Exit For
            End If

            Timer_Wait()
            If (g_bolStop) Then
                Error_Output("抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）の解析を中止しました。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
                GoTo EntryParse_END
            End If

        Next i

        ' Also catches a page with no gray12 table, because the counter then stays 0 while the
        ' head count is not 0.
        If lngHorseCounter <> g_typEntryArray(lngIndex).lngHorseNumber Then
            Error_Output("データ取得件数が抹消頭数に足りません。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
            GoTo EntryParse_END
        End If

        Entry_Parse = True

EntryParse_END:
        ' Releases every COM wrapper still held, on success and on failure.
        If objTdElement IsNot Nothing AndAlso Marshal.IsComObject(objTdElement) Then Marshal.ReleaseComObject(objTdElement)
        If objAllTdElement IsNot Nothing AndAlso Marshal.IsComObject(objAllTdElement) Then Marshal.ReleaseComObject(objAllTdElement)
        If objTrElement IsNot Nothing AndAlso Marshal.IsComObject(objTrElement) Then Marshal.ReleaseComObject(objTrElement)
        If objTBodyElement IsNot Nothing AndAlso Marshal.IsComObject(objTBodyElement) Then Marshal.ReleaseComObject(objTBodyElement)
        If objTableElement IsNot Nothing AndAlso Marshal.IsComObject(objTableElement) Then Marshal.ReleaseComObject(objTableElement)
        If objAllTableElement IsNot Nothing AndAlso Marshal.IsComObject(objAllTableElement) Then Marshal.ReleaseComObject(objAllTableElement)
        Exit Function

EntryParse_ERROR:
        Error_Output("　テーブル解析エラーです。", "抹消一覧（" & g_typEntryArray(lngIndex).strDate & "）解析処理")
    End Function

    '●馬名取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function HorseName_Get(ByRef strSource As String) As String

        '■変数宣言
        Dim strHorseName As String
        Dim strDelimiter As String

        '■初期化
        HorseName_Get = ""
        strHorseName = ""
        strDelimiter = ""

        '■メイン処理
        strDelimiter = "<BR>"
        ' Takes the text before the first <BR>. For example, NAME<BR>note gives NAME. An empty
        ' result is reported and returned as "".
        strHorseName = Split_Get(strSource, strDelimiter, 0)
        If strHorseName = "" Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("馬名取得エラーです。", "馬名取得処理")
        Else
            HorseName_Get = strHorseName
        End If
    End Function

    '●父馬取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function FatherName_Get(ByRef strSource As String) As String

        '■変数宣言
        Dim strFatherName As String
        Dim strDelimiter As String

        '■初期化
        FatherName_Get = ""
        strFatherName = ""
        strDelimiter = ""

        '■メイン処理
        strDelimiter = "<BR>"
        ' Same split as HorseName_Get. RTrim removes trailing spaces that would otherwise widen
        ' the padded father column.
        strFatherName = RTrim(Split_Get(strSource, strDelimiter, 0))
        If strFatherName = "" Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("父名取得エラーです。", "父名取得処理")
        Else
            FatherName_Get = strFatherName
        End If
    End Function

    '●母馬取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function MotherName_Get(ByRef strSource As String) As String

        '■変数宣言
        Dim strMotherName As String
        Dim strDelimiter As String

        '■初期化
        MotherName_Get = ""
        strMotherName = ""
        strDelimiter = ""

        '■メイン処理
        strDelimiter = "<BR>"
        ' Part 1 is the text between the first and second <BR>, or everything after the first one
        ' when there is only one.
        strMotherName = Split_Get(strSource, strDelimiter, 1)
        If strMotherName = "" Then
            '●エラーメッセージ表示機能（ｺﾝﾎﾟｼﾞｯﾄ型関数）
            Error_Output("母名取得エラーです。", "母名取得処理")
        Else
            MotherName_Get = strMotherName
        End If
    End Function

    '●分割データ取得処理（ﾒｿｯﾄﾞ型関数）
    Private Function Split_Get(ByRef strSource As String, ByRef strDelimiter As String, ByVal lngIndex As Integer) As String

        '■変数宣言
        Dim strResult() As String

        '■初期化
        Split_Get = ""

        '■メイン処理
        strResult = Split(strSource, strDelimiter)
        ' Split compares case-sensitively, so "<BR>" must match the tag as the browser serializes
        ' it. An index beyond the last part raises an error, which inside Entry_Parse lands in its
        ' error handler.
        Return strResult(lngIndex)

    End Function

    '抹消チェック
    Private Function Entry_Check() As Boolean
        Dim i As Integer
        Dim lngCounter As Integer

        lblResult.Text = "抹消チェック中・・・"

        lngCounter = 0

        ' Each list starts with no results. The father column width is reset to at least 18 bytes,
        ' so that column never pads narrower than 18.
        For i = 0 To UBound(g_typDraftArray)
            g_typDraftArray(i).lngResultCounter = 0
            g_typDraftArray(i).strResultText = ""
            g_typDraftArray(i).lngFatherNameMax = 18
        Next i

        ' Both match routines give the same set of results. They differ only in the order the
        ' lines come out.
        If g_lngSort = 1 Then

            Entry_Check = Entry_Check_Date_Sort()

        Else

            Entry_Check = Entry_Check_Owner_Sort()

        End If

        Dim u As Integer
        Dim strResultLine As String
        For u = 0 To UBound(g_typDraftArray)

            ' Text is built only for checked lists that found matches. Every other list keeps the
            ' empty text set above.
            If g_typDraftArray(u).bolChecked And g_typDraftArray(u).lngResultCounter > 0 Then

                For i = 0 To UBound(g_typDraftArray(u).typResultArray)

                    strResultLine = ResultLine_Get(g_typDraftArray(u).typResultArray(i), g_typDraftArray(u).lngOwnerNameMax, g_typDraftArray(u).lngFatherNameMax)
                    ' One line per result, each ended with CRLF, in the order the match routine
                    ' stored them.
                    g_typDraftArray(u).strResultText = g_typDraftArray(u).strResultText & strResultLine & vbCrLf

                    lngCounter = lngCounter + 1

                    ' Yields and checks for a stop request every 50 lines.
                    If lngCounter Mod 50 = 0 Then
                        lngCounter = 0
                        Timer_Wait()
                        If (g_bolStop) Then
                            Error_Output("抹消チェックを中止しました。", "抹消チェック処理")
                            Entry_Check = False
                            Exit Function
                        End If
                    End If

                Next i

            End If
        Next u

    End Function

    Private Function Entry_Check_Date_Sort() As Boolean

        Entry_Check_Date_Sort = False

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim lngCounter As Integer
        Dim lngBackup As Integer

        lngCounter = 0

        ' Entries come outermost, so results follow the page order of the entries and then the row
        ' order of horses within each entry.
        For i = 0 To UBound(g_typEntryArray)
            For j = 0 To UBound(g_typEntryArray(i).typHorseArray)
                For k = 0 To UBound(g_typDraftArray)
                    If g_typDraftArray(k).bolChecked Then
                        ' A checked list always has at least one row here, because HorseList_Get
                        ' fails when a checked list has none.
                        For l = 0 To UBound(g_typDraftArray(k).typOwnerArray)
                            ' Names are compared exactly with =. A name that appears twice in a
                            ' list gives two results.
                            If g_typDraftArray(k).typOwnerArray(l).strHorseName = g_typEntryArray(i).typHorseArray(j).strHorseName Then
                                ' The result array grows by one per match, and lngResultCounter is
                                ' both the count and the next free index.
                                ReDim Preserve g_typDraftArray(k).typResultArray(g_typDraftArray(k).lngResultCounter)
                                g_typMalloc.bolResult(k) = True
                                g_typDraftArray(k).typResultArray(g_typDraftArray(k).lngResultCounter) = ResultType_Get(g_typEntryArray(i).datDate, g_typDraftArray(k).typOwnerArray(l), g_typEntryArray(i).typHorseArray(j))

                                ' The father column width grows to the widest matched sire name in
                                ' bytes.
                                lngBackup = g_SJIS.GetByteCount(g_typDraftArray(k).typResultArray(g_typDraftArray(k).lngResultCounter).strFatherName)
                                If g_typDraftArray(k).lngFatherNameMax < lngBackup Then
                                    g_typDraftArray(k).lngFatherNameMax = lngBackup
                                End If

                                g_typDraftArray(k).lngResultCounter = g_typDraftArray(k).lngResultCounter + 1
                            End If

                            ' Counts comparisons rather than matches, so the UI yields every 50
                            ' comparisons even when nothing matches.
                            lngCounter = lngCounter + 1

                            If lngCounter Mod 50 = 0 Then
                                lngCounter = 0
                                Timer_Wait()
                                If (g_bolStop) Then
                                    Error_Output("抹消チェックを中止しました。", "抹消チェック処理")
                                    Exit Function
                                End If
                            End If

                        Next l
                    End If
                Next k
            Next j
        Next i

        Entry_Check_Date_Sort = True

    End Function

    Private Function Entry_Check_Owner_Sort() As Boolean

        Entry_Check_Owner_Sort = False

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
        Dim lngCounter As Integer
        Dim lngBackup As Integer

        lngCounter = 0

        ' List rows come outermost, so results follow the line order of the list file, and one
        ' horse's entries follow the collected order.
        For i = 0 To UBound(g_typDraftArray)
            If g_typDraftArray(i).bolChecked Then
                For j = 0 To UBound(g_typDraftArray(i).typOwnerArray)
                    For k = 0 To UBound(g_typEntryArray)
                        For l = 0 To UBound(g_typEntryArray(k).typHorseArray)
                            If g_typDraftArray(i).typOwnerArray(j).strHorseName = g_typEntryArray(k).typHorseArray(l).strHorseName Then
                                ReDim Preserve g_typDraftArray(i).typResultArray(g_typDraftArray(i).lngResultCounter)
                                g_typMalloc.bolResult(i) = True
                                g_typDraftArray(i).typResultArray(g_typDraftArray(i).lngResultCounter) = ResultType_Get(g_typEntryArray(k).datDate, g_typDraftArray(i).typOwnerArray(j), g_typEntryArray(k).typHorseArray(l))

                                lngBackup = g_SJIS.GetByteCount(g_typDraftArray(i).typResultArray(g_typDraftArray(i).lngResultCounter).strFatherName)
                                If g_typDraftArray(i).lngFatherNameMax < lngBackup Then
                                    g_typDraftArray(i).lngFatherNameMax = lngBackup
                                End If

                                g_typDraftArray(i).lngResultCounter = g_typDraftArray(i).lngResultCounter + 1
                            End If

                            lngCounter = lngCounter + 1

                            If lngCounter Mod 50 = 0 Then
                                lngCounter = 0
                                Timer_Wait()
                                If (g_bolStop) Then
                                    Error_Output("抹消チェックを中止しました。", "抹消チェック処理")
                                    Exit Function
                                End If
                            End If

                        Next l
                    Next k
                Next j
            End If
        Next i

        Entry_Check_Owner_Sort = True

    End Function

    ''' <summary>
    ''' Copies the date from the entry, the owner from the list row, and everything else from the
    ''' page's horse row. The horse name is taken from the page, since it equals the list's name
    ''' when matched.
    ''' </summary>
    Private Function ResultType_Get(ByRef datDate As Date, ByRef typOwner As OWNER, ByRef typHorse As HORSE) As RESULT
        Dim typResult As RESULT

        typResult.datDate = datDate
        typResult.strOwnerName = typOwner.strOwnerName
        typResult.strHorseName = typHorse.strHorseName
        typResult.strFatherName = typHorse.strFatherName
        typResult.strMotherName = typHorse.strMotherName
        typResult.strStableName = typHorse.strStableName

        Return typResult
    End Function

    ''' <summary>
    ''' Builds one output line: date with a fixed suffix, then owner, horse, stable, father and
    ''' mother, separated by single spaces. The mother is last and never padded.
    ''' </summary>
    Private Function ResultLine_Get(ByRef typResult As RESULT, ByVal lngOwnerNameMax As Integer, ByVal lngFatherNameMax As Integer) As String

        Dim ownerName As String
        Dim horseName As String
        Dim fatherName As String
        Dim stableName As String
        Dim lineText As String

        ResultLine_Get = ""
        horseName = ""
        lineText = ""

        ownerName = typResult.strOwnerName
        horseName = typResult.strHorseName
        fatherName = typResult.strFatherName
        stableName = typResult.strStableName

        ' Padding happens only when the Space setting is 1. Otherwise each field is written at its
        ' own length.
        If g_lngSpace = 1 Then
            Space_Pad(ownerName, horseName, fatherName, stableName, lngOwnerNameMax, lngFatherNameMax)
        End If

        lineText = VB6.Format(typResult.datDate, "yyyy/mm/dd") & "抹消 "
        lineText = lineText & ownerName & " "
        lineText = lineText & horseName & " "
        lineText = lineText & stableName & " "
        lineText = lineText & fatherName & " "
        lineText = lineText & typResult.strMotherName

        ResultLine_Get = lineText

    End Function

    ''' <summary>
    ''' Pads the fields passed ByRef in place so the columns line up in the result text. Names
    ''' already longer than their target are left unchanged.
    ''' </summary>
    Private Sub Space_Pad(ByRef strOwnerName As String, ByRef strHorseName As String, ByRef strFatherName As String, ByRef strStableName As String, ByVal lngOwnerNameMax As Integer, ByVal lngFatherNameMax As Integer)

        Dim lngLength As Integer

        ' Owner names are padded by byte count to the widest owner in the list. With a maximum of
        ' 10 and a 6-byte name, 4 spaces go in front when OwnerSpace is 0 and behind otherwise.
        lngLength = g_SJIS.GetByteCount(strOwnerName)

        If lngLength < lngOwnerNameMax Then
            If g_lngOwnerSpace = 0 Then
                strOwnerName = Space(lngOwnerNameMax - lngLength) & strOwnerName
            Else
                strOwnerName = strOwnerName & Space(lngOwnerNameMax - lngLength)
            End If
        End If

        ' The horse name is padded by character count to 9 characters, adding two spaces per
        ' missing character, so 5 characters get 8 spaces.
        lngLength = Len(strHorseName)

        If lngLength < 9 Then
            strHorseName = strHorseName & Space((9 - lngLength) * 2)
        End If

        lngLength = g_SJIS.GetByteCount(strFatherName)

        If lngLength < lngFatherNameMax Then
            strFatherName = strFatherName & Space(lngFatherNameMax - lngLength)
        End If

        ' The stable name uses the same rule with a target of 5 characters, so 3 characters get 4
        ' spaces.
        lngLength = Len(strStableName)

        If lngLength < 5 Then
            strStableName = strStableName & Space((5 - lngLength) * 2)
        End If

    End Sub

    '抹消チェック結果テキスト作成
    Private Function Entry_Output() As Boolean
        Dim lngIndex As Integer
        Dim strBuffer As String

        Entry_Output = False

        strBuffer = ""

        ' Joins the text of each checked list. The dashed separator is added only when earlier
        ' text exists, so an empty list A puts no separator before list B.
        For lngIndex = 0 To UBound(g_typDraftArray)
            If g_typDraftArray(lngIndex).bolChecked Then
                If strBuffer <> "" Then
                    strBuffer = strBuffer & vbCrLf & "----------------------------------------" & vbCrLf & vbCrLf
                End If
                strBuffer = strBuffer & g_typDraftArray(lngIndex).strResultText
            End If
        Next lngIndex

        txtPickList.Text = strBuffer

        Me.Cursor = System.Windows.Forms.Cursors.Default
        lblState.Text = "検索終了"
        ' Both counters are always shown. An unchecked list reports 0 because Entry_Check reset
        ' its counter.
        lblResult.Text = "抹消馬 A ： " & g_typDraftArray(0).lngResultCounter & " 頭" & vbCrLf & "抹消馬 B ： " & g_typDraftArray(1).lngResultCounter & " 頭"

        If g_typDraftArray(0).lngResultCounter = 0 And g_typDraftArray(1).lngResultCounter = 0 Then
            MsgBox("抹消馬は見つかりませんでした。", MsgBoxStyle.Information, "Entry Pick Up - 検索処理 - 検索結果")
        Else
            MsgBox("抹消馬が " & vbCrLf & "A ： " & g_typDraftArray(0).lngResultCounter & " 頭" & vbCrLf & "B ： " & g_typDraftArray(1).lngResultCounter & " 頭" & vbCrLf & "見つかりました。", MsgBoxStyle.Information, "Entry Pick Up - 検索処理 - 検索結果")
        End If

        Entry_Output = True
    End Function

    '変数を初期化
    Private Function Array_Erase() As Boolean
        Array_Erase = False

        ' Also restores the cursor and the buttons, which cmdPickUp_Click does again afterwards.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Button_Set(1)

        Dim lngIndex As Integer

        For lngIndex = 0 To UBound(g_typDraftArray)
            ' Each array is freed only when its g_typMalloc flag says it was filled, and the flag
            ' is cleared, so a second call frees nothing twice.
            If g_typMalloc.bolOwner(lngIndex) Then
                g_typDraftArray(lngIndex).typOwnerArray = Nothing
                g_typMalloc.bolOwner(lngIndex) = False
            End If
            If g_typMalloc.bolResult(lngIndex) Then
                g_typDraftArray(lngIndex).typResultArray = Nothing
                g_typMalloc.bolResult(lngIndex) = False
            End If
        Next lngIndex

        ' The entry arrays are freed only when g_typMalloc.bolEntry is set.
        If g_typMalloc.bolEntry Then
            For lngIndex = 0 To UBound(g_typEntryArray)
                If g_typMalloc.bolHorse Then
                    g_typEntryArray(lngIndex).typHorseArray = Nothing
                    g_typMalloc.bolHorse = False
                End If
            Next lngIndex
            g_typEntryArray = Nothing
            g_typMalloc.bolEntry = False
        End If

        Array_Erase = True
    End Function

    'JRA公式サイトエラーページチェック
    Private Function ErrorPage_Check(ByRef strSource As String) As Boolean
        Dim blnErrorPageCheck As Boolean
        Dim lngIndex As Integer
        Dim objAllElements As mshtml.IHTMLElementCollection = Nothing
        Dim objElement As mshtml.HTMLTableCell = Nothing
        Dim strBackup As String

        ' Returns True when the page is usable. It returns False after showing a message when
        ' either browser-side connection-error wording or the site's own error page is found.
        blnErrorPageCheck = False

        '前回のリンクがクリックできないエラー
        If InStr(strSource, "取り消されたアクション") > 0 _
        Or InStr(strSource, "表示するページなし") > 0 _
        Or InStr(strSource, "サーバーが見つかりません") > 0 Then

            Error_Output("JRA公式サイトに接続できません。通信状況を確認して下さい。", "エラーページチェック処理")
            Exit Function
        End If

        'ページ内エラー
        If InStr(strSource, "JRA内のリンクをクリックして") > 0 Then

            ' On the site's error page, the message is looked for in the table cells.
            objAllElements = WebBrowser1.Document.DomDocument.getElementsByTagName("td")

            If (objAllElements Is Nothing) Or objAllElements.length = 0 Then
                Error_Output("TDタグ一括取得エラーです。", "エラーページチェック処理")
                GoTo ErrorPageCheck_END
            End If

            For lngIndex = 0 To objAllElements.length - 1

                objElement = objAllElements.item(lngIndex)

                If objElement Is Nothing Then
                    Error_Output("TDタグ取得エラーです。", "エラーページチェック処理")
                    GoTo ErrorPageCheck_END
                End If

                ' The first cell whose HTML contains "strong", compared without case, is taken as
                ' the error message and shown to the user.
                If InStr(1, objElement.innerHTML, "strong", CompareMethod.Text) > 0 Then

                    strBackup = objElement.innerText
                    Error_Output(strBackup & "です。最初からやり直してください。", "エラーページチェック処理")
                    blnErrorPageCheck = False
                    GoTo ErrorPageCheck_END
                End If

            Next lngIndex

        End If

        ' Reached when no error wording was found, or when an error page had no such cell. The
        ' page is then accepted.
        blnErrorPageCheck = True

ErrorPageCheck_END:
        If objElement IsNot Nothing AndAlso Marshal.IsComObject(objElement) Then Marshal.ReleaseComObject(objElement)
        If objAllElements IsNot Nothing AndAlso Marshal.IsComObject(objAllElements) Then Marshal.ReleaseComObject(objAllElements)
        Return blnErrorPageCheck

    End Function

    Private Sub WebBrowser1_ProgressChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged
        Dim lngProgress As Integer

        ' WebBrowser reports -1 as the current progress when a download has finished. That is the
        ' only value that sets the completion flag here.
        lngProgress = eventArgs.CurrentProgress

        If lngProgress = -1 Then
            g_lngLoadCompleted = 1
        End If

    End Sub

    '▲PO馬一覧テキスト Ctrl+Aキー押下イベント
    Private Sub txtPickList_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtPickList.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData divided by &H10000 leaves only the modifier bits: Shift 1, Control 2, Alt 4. So
        ' 2 means Ctrl alone, and Ctrl+Shift+A gives 3, which is not handled.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Selects all of the result text when Ctrl+A is pressed.
        If Shift = 2 And KeyCode = Asc("A") Then
            txtPickList.SelectionStart = 0
            txtPickList.SelectionLength = Len(txtPickList.Text)
            ' Handled here, so the text box's own Ctrl+A (Mono's clears a whole selection) leaves it.
            eventArgs.Handled = True
        End If

    End Sub


    '●コピーボタンクリック
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click

        ' The clipboard is cleared first, so it ends up empty when there is no result text.
        My.Computer.Clipboard.Clear()
        ' Calls the Ctrl+A handler directly. Keys.A Or Keys.Control is &H20041; dividing by
        ' &H10000 gives 2, and the key code 65 equals Asc("A"), so the whole text gets selected.
        txtPickList_KeyDown(txtPickList, New KeyEventArgs(Keys.A Or Keys.Control))
        ' SetText is given only non-empty text.
        If txtPickList.SelectedText <> "" Then
            My.Computer.Clipboard.SetText(txtPickList.SelectedText)
        End If
        txtPickList.Focus()

    End Sub

    Private Sub cmdQuit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdQuit.Click
        ' During a search the button works as stop. It only sets the flag, and the next polling
        ' loop reports the stop and unwinds the chain.
        If g_bolPick Then
            g_bolStop = True
            Exit Sub
        End If

        ' Closing the form raises FormClosed, which saves the settings.
        Me.Close()
    End Sub

    '▼終了時Ini設定値保存
    Private Sub frmMain_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' A search still running stops with the window.
        g_bolStop = True

        ' Any error while saving is ignored, so closing always finishes.
        On Error GoTo IniDataSet_ERROR

        '終了処理の時にＩｎｉファイルのデータを保存します。
        IniData_Set()

        Exit Sub

IniDataSet_ERROR:

    End Sub

    '■終了処理の時にＩｎｉファイルのデータを保存します。
    Private Sub IniData_Set()
        Dim lngBack As Integer
        Dim lngSaveSetting As Integer
        Dim strBackUp As String
        Dim recWinStatus As WINDOWPLACEMENT
        Dim lpApplicationName As String
        Dim lpKeyName As String

        lpApplicationName = "Erase"
        lpKeyName = "PoListA"
        ' Writes back the same section and keys that IniData_Get reads. The two must stay in step.
        lngSaveSetting = WritePrivateProfileString(lpApplicationName, lpKeyName, txtPoList(0).Text, m_strIniPath)

        lpApplicationName = "Erase"
        lpKeyName = "PoListB"
        lngSaveSetting = WritePrivateProfileString(lpApplicationName, lpKeyName, txtPoList(1).Text, m_strIniPath)

        ' CheckState is saved as its number: 0, 1 or 2.
        strBackUp = CStr(CbxPoList(0).CheckState)
        lngSaveSetting = WritePrivateProfileString("Erase", "CheckBoxA", strBackUp, m_strIniPath)
        strBackUp = CStr(CbxPoList(1).CheckState)
        lngSaveSetting = WritePrivateProfileString("Erase", "CheckBoxB", strBackUp, m_strIniPath)

        ' Only two choices exist: 0 when the first option is checked and 1 otherwise.
        If optChoice(0).Checked Then
            strBackUp = CStr(0)
        Else
            strBackUp = CStr(1)
        End If
        lngSaveSetting = WritePrivateProfileString("Erase", "OptionButton", strBackUp, m_strIniPath)

        strBackUp = CStr(cmbWeek.SelectedIndex)
        lngSaveSetting = WritePrivateProfileString("Erase", "DropDown", strBackUp, m_strIniPath)

        strBackUp = CStr(g_lngSort)
        lngSaveSetting = WritePrivateProfileString("Erase", "Sort", strBackUp, m_strIniPath)

        strBackUp = CStr(g_lngSpace)
        lngSaveSetting = WritePrivateProfileString("Erase", "Space", strBackUp, m_strIniPath)

        strBackUp = CStr(g_lngOwnerSpace)
        lngSaveSetting = WritePrivateProfileString("Erase", "OwnerSpace", strBackUp, m_strIniPath)

        ' GetWindowPlacement requires the structure's size in Length before the call.
        recWinStatus.Length = Len(recWinStatus)
        ' The restored-position rectangle is used, so a maximized window saves its normal bounds.
        ' WindowState is saved separately below.
        lngBack = GetWindowPlacement(Me.Handle.ToInt32, recWinStatus)

        ' Pixels are turned back into twips for IniData_Get. At 15 twips per pixel, a left edge at
        ' 100 pixels is saved as 1500.
        lngBack = VB6.TwipsPerPixelX
        strBackUp = CStr(lngBack * recWinStatus.rcNormalPosition.Left_Renamed)
        lngSaveSetting = WritePrivateProfileString("Form", "Left", strBackUp, m_strIniPath)

        ' Width and height are saved as right minus left and bottom minus top of the normal
        ' rectangle, converted the same way.
        strBackUp = CStr(lngBack * (recWinStatus.rcNormalPosition.Right_Renamed - recWinStatus.rcNormalPosition.Left_Renamed))
        lngSaveSetting = WritePrivateProfileString("Form", "Width", strBackUp, m_strIniPath)

        lngBack = VB6.TwipsPerPixelY
        strBackUp = CStr(lngBack * recWinStatus.rcNormalPosition.Top)
        lngSaveSetting = WritePrivateProfileString("Form", "Top", strBackUp, m_strIniPath)

        strBackUp = CStr(lngBack * (recWinStatus.rcNormalPosition.Bottom - recWinStatus.rcNormalPosition.Top))
        lngSaveSetting = WritePrivateProfileString("Form", "Height", strBackUp, m_strIniPath)

        ' Saved as the FormWindowState number, which IniData_Get applies directly on the next
        ' start.
        strBackUp = CStr(Me.WindowState)
        lngSaveSetting = WritePrivateProfileString("Form", "WindowState", strBackUp, m_strIniPath)

    End Sub


End Class
