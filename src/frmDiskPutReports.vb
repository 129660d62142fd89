''' <summary>
''' Imports disk free-space CSV logs from a chosen folder into a database file reached over OLE DB.
''' It then builds one of two reports in a grid and writes that grid to an Excel workbook on the
''' desktop. On first display the form connects once to the database file and keeps that connection
''' in mDBConn for every later import and query. The import button scans the folder's CSV files and
''' inserts only rows not already stored; the Excel button runs either the 24-month pivot or the
''' full detail query into objGrid, and PutExcel copies that grid into Excel through COM automation.
''' mbolEvents stops a long import or export from being started again while Application.DoEvents
''' lets clicks through, and mbolStop lets the stop button end the export's row loop.
''' </summary>
Public Class frmDiskPutReports
    '**********************************************************************************
    '*　クラス名         :<frmDiskPutReports>
    '*　クラス円名       :<ディスク情報CSVファイルをDB格納>
    '*　クラス説明       :<ディスク情報CSVファイルをDB格納後Excel出力する>
    '**********************************************************************************
    Private mbolShown As Boolean = False
    ''' <summary>
    ''' Set while an import or export runs; both button handlers return at once if it is already
    ''' True, because Application.DoEvents inside the long loops lets a second click reach them.
    ''' </summary>
    Private mbolEvents As Boolean = False
    ''' <summary>
    ''' Set by CmdStop_Click and read only inside PutExcel's row loop; CmdExcel_Click clears it
    ''' before and after each export so an old stop request cannot cut a new run short.
    ''' </summary>
    Private mbolStop As Boolean = False
    ''' <summary>
    ''' Opened by MDBConnect when the form is first shown and shared by the import, both report
    ''' queries and their data adapters.
    ''' </summary>
    Dim mDBConn As System.Data.OleDb.OleDbConnection
    '*　定数定義
    Const mFILE_MDB As String = "zaldeTro.MDB"
    Const mPATH_MDB As String = "mdb"
    ''' <summary>
    ''' Filled in the Shown handler after a successful connect; used as the fallback computer name
    ''' for CSV files and as the mk_computer and up_computer values of every inserted row.
    ''' </summary>
    Dim mComputerName As String = ""
    ''' <summary>
    ''' Written into mk_loginuser and up_loginuser of every row the import inserts.
    ''' </summary>
    Dim mComputerLogInUserName As String = ""

    ''' <summary>
    ''' Report titles offered in CmbExcelTitle; CmdExcel_Click and PutExcel compare the combo text
    ''' with these exact strings to pick the query, sheet name, frozen pane and number formats, and
    ''' the text also becomes part of the output file name.
    ''' </summary>
    Const mEXCEL_月別ドライブ別 As String = "月別ドライブ別(24か月)"
    Const mEXCEL_明細 As String = "明細(全て)"

    '''**********************************************************************************
    '''*　フォームクロージング処理
    '''**********************************************************************************
    Private Sub frmDiskPutReports_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'フォーム関連情報の保存
        Call basCommForm.pGetSaveFormSetting(eGetSave.eSave, Me, True, False, True, False, False, False, False, False)              'フォーム情報

        ' This saves the folder, report title, last import time and drive-only checkbox for the
        ' next start. They are read only after the database connects, when the report list is
        ' filled, so after a failed start the saved ones are kept.
        If CmbExcelTitle.Items.Count > 0 Then Call GetSaveFormSetting(eGetSave.eSave) 'フォーム情報
        ' Drive check states are saved on every close, even after a failed start, because the
        ' drive list is filled in Load before any database work.
        Call GetSaveDriveCheck(eGetSave.eSave)
    End Sub

    '''**********************************************************************************
    '''*　フォームロード処理
    '''*　<説明>
    '''*　<備考>
    '''**********************************************************************************
    '''* <name>frmDiskPutReports_Load</name>
    '''* <history>2006/07/31</history>
    '''**********************************************************************************
    Private Sub frmDiskPutReports_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        '前回保存時の状態にする()
        Call basCommForm.pGetSaveFormSetting(eGetSave.eGet, Me, False, False, True, False, False, False, False, False) 'フォーム情報
        Me.Text = Me.Text & " ver:" & pGetAppVersion(True)

        '**************************************************
        '*ドライブリストを設定
        '**************************************************
        Call SetListBoxDrive()

        ' Must follow SetListBoxDrive: saved states are applied by item index, so the 26 drive
        ' letters have to be in the list first; an index outside the list raises an error that
        ' GetSaveDriveCheck reports in a message box.
        Call GetSaveDriveCheck(eGetSave.eGet)

        lblMessageStatus.Text = "" 'ステータスの表示
        objProgressBar.Visible = False 'ステータスの表示
        lblMessage.Visible = False
        ' The grid stays hidden; it only holds query results for PutExcel to copy.
        objGrid.Visible = False
        '2014/08/20
        CmdStop.Visible = False
        ' The stop button takes the Excel button's position and size so it appears in the same
        ' place; CmdExcel_Click makes it visible only while an export runs.
        CmdStop.Left = CmdExcel.Left
        CmdStop.Top = CmdExcel.Top
        CmdStop.Height = CmdExcel.Height
        CmdStop.Width = CmdExcel.Width
        '2014/08/20
        Me.AllowDrop = True       '2014/09/12
        ' Both the form and the text box accept drops, but only TxtFolder has DragEnter and
        ' DragDrop handlers.
        TxtFolder.AllowDrop = True
        '2014/01/31
        '常に手前に表示
        Me.TopMost = True
    End Sub
    Private Sub frmDiskPutReports_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        Dim strErrMsg As String = ""
        ' The flag limits the connect and setup below to a single run.
        If Not mbolShown Then
            mbolShown = True
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "処理中です...", 3)
            'コマンドボタンの使用可／不可
            Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
            'データベース接続
            pRetVal = MDBConnect(strErrMsg)
            If pRetVal = eRetCode.failed Then
                ' On failure the report combo is never filled, which the Closing handler checks to
                ' avoid overwriting saved form settings; the close button is disabled as well.
                CmdClose.Enabled = False
                lblMessage.BackColor = Color.Red
                lblMessage.ForeColor = Color.White
                lblMessage.Text = "処理できません."
                lblMessage.Visible = True
            Else
                '2014/08/13
                CmbExcelTitle.Items.Add(mEXCEL_月別ドライブ別)
                ' Both titles are added and the default chosen before the saved settings are read,
                ' so a saved EXCEL_TITLE replaces the default; without a settings file the monthly
                ' report stays selected.
                CmbExcelTitle.Items.Add(mEXCEL_明細)
                CmbExcelTitle.Text = mEXCEL_月別ドライブ別
                Call GetSaveFormSetting(eGetSave.eGet) 'フォーム情報
                '2014/08/13
                mComputerName = pGetComputerName()
                mComputerLogInUserName = pGetUserName()
                'コマンドボタンの使用可／不可
                Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
                Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "処理中です...", 3)
            End If
        End If
    End Sub
#Region "ボタンのクリック時イベント"
    Private Sub CmdClose_Click(sender As System.Object, e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
    Private Sub CmdStop_Click(sender As System.Object, e As System.EventArgs) Handles CmdStop.Click
        ' Only requests a stop; PutExcel sees the flag on its next row, because its loop calls
        ' Application.DoEvents every tenth row, which lets this click be handled.
        mbolStop = True
    End Sub
    Private Sub cmdRef_Click(sender As Object, e As EventArgs) Handles cmdRef.Click
        Dim strFolder As String = TxtFolder.Text.Trim
        ' With no folder entered, the dialog starts at the application path.
        If strFolder.Length = 0 Then
            strFolder = pGetAppPath()
        End If
        Dim strNewFolder As String = pOpenFolderDialog("フォルダを選択して下さい.", strFolder, False)
        ' An empty string back from the dialog leaves the current folder text as it was.
        If strNewFolder.Length = 0 Then
        Else
            TxtFolder.Text = strNewFolder
        End If
    End Sub
    Private Sub cmdOpen_Click(sender As Object, e As EventArgs) Handles cmdOpen.Click
        ' The trimmed folder text is passed to pOpenExplorer as it is, even when empty.
        Dim strFolder As String = TxtFolder.Text.Trim

        '2018/10/18
        pOpenExplorer(strFolder)
    End Sub
    ''' <summary>
    ''' Excel出力する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdExcel_Click(sender As System.Object, e As System.EventArgs) Handles CmdExcel.Click
        Dim strFile As String = ""
        Dim strMsg As String = ""
        Dim intRet As MsgBoxResult = MsgBoxResult.Ok

        ' Re-entry guard shared with cmdGet_Click; every exit path below clears mbolEvents again.
        If mbolEvents Then Exit Sub
        mbolEvents = True


        'ドライブの選択チェック
        If ChkPutDrive.Checked Then
            ' With the drive filter on, at least one drive must be checked, since both queries
            ' build their IN list from the checked letters.
            If LstDrive.CheckedItems.Count = 0 Then
                '対象ドライブなし
                strMsg = "出力ドライブが選択されていません."
                Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                LstDrive.Focus()
                mbolEvents = False
                Exit Sub
            End If
        End If
        Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "Excel出力中です...", 3)
        'コマンドボタンの使用可／不可
        Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
        '2012/02/21
        CmdStop.Visible = True
        ' The stop button shows over the Excel button for the query and export, and mbolStop is
        ' cleared so an earlier stop request does not end this run.
        CmdStop.Enabled = True
        mbolStop = False
        '2012/02/21
        Select Case CmbExcelTitle.Text
            Case mEXCEL_月別ドライブ別
                ' The return value is not checked; a query that fails before binding leaves the
                ' grid emptied by GridIni, so the row-count test below reports no data.
                pRetVal = FindDiskInfoMonthSummary()
            Case mEXCEL_明細
                pRetVal = FindDiskInfoRow()
        End Select
        ' No rows means no workbook is made, so PutExcel never runs with an empty grid.
        If objGrid.Rows.Count = 0 Then
            strMsg = "データがありませんでした.?"
            Call MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            ' strFile receives the full desktop path that PutExcel built, which is passed on below
            ' if the user answers Yes.
            pRetVal = PutExcel(strFile)
            If pRetVal = eRetCode.failed Then
            Else
                '2012/02/21
                CmdStop.Visible = False
                '2012/02/21
                strMsg = "Excel出力をしますか?"
                ' The answer is compared with MsgBoxResult.Yes, which has the same value as
                ' DialogResult.Yes, so Yes passes the saved file path to pOpenExplorer.
                intRet = MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If intRet = MsgBoxResult.Yes Then
                    '2018/10/18
                    pOpenExplorer(strFile)
                End If
            End If
        End If
        ' Runs on every path that gets past the drive check, including a failed export, so buttons
        ' and the stop state are restored.
        Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "準備中です...", 3)
        'コマンドボタンの使用可／不可
        Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
        '2012/02/21
        CmdStop.Visible = False
        mbolStop = False
        '2012/02/21
        mbolEvents = False
    End Sub
    Private Sub cmdGet_Click(sender As System.Object, e As System.EventArgs) Handles cmdGet.Click
        If mbolEvents Then Exit Sub
        mbolEvents = True
        ' Only an empty string is refused; a folder that does not exist reaches the import, where
        ' GetFiles raises an error that is shown in a message box.
        If TxtFolder.Text.Length = 0 Then
            MessageBox.Show(Me, "フォルダが未設定です.", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "取得中です...", 3)
            'コマンドボタンの使用可／不可
            Call basCommForm.pEnabledCommandBoutton(Me, False, False, True)
            '指定のフォルダを検索しDBへの設定を行う
            Call SerchDiskInfoToInSertMDB(TxtFolder.Text)
            'コマンドボタンの使用可／不可
            Call basCommForm.pEnabledCommandBoutton(Me, True, False, True)
            Call basCommForm.pShowMessageLabel(Me, lblMessage, False, "取得中です...", 3)
        End If
        mbolEvents = False
    End Sub
#End Region

#Region "リストボックス処理"
    Private Sub CmdCheckAll_Click(sender As System.Object, e As System.EventArgs) Handles CmdCheckAll.Click
        Dim i As Integer = 0
        For i = 0 To LstDrive.Items.Count - 1
            LstDrive.SetItemChecked(i, True)
        Next
    End Sub
    Private Sub CmdUnCheckAll_Click(sender As System.Object, e As System.EventArgs) Handles CmdUnCheckAll.Click
        Dim i As Integer = 0
        For i = 0 To LstDrive.Items.Count - 1
            LstDrive.SetItemChecked(i, False)
        Next
    End Sub
#End Region

#Region "テキストボックスイベント"
    ''' <summary>
    ''' ドラッグ＆ドロップ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtFolder_DragDrop(sender As Object, e As DragEventArgs) Handles TxtFolder.DragDrop
        ' The array holds one path for each dropped item; DragEnter allows the drop only for
        ' file-drop data.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        Dim objAttribute As System.IO.FileAttributes = System.IO.FileAttributes.Normal
        Dim strMsg As String = "ファイルは追加できません."
        Dim intRet As Integer = 0
        Application.DoEvents()
        ' More than one dropped item is refused whatever it is; a single item is accepted only
        ' when it is a folder, and a dropped file gets the default message.
        If files.Length > 1 Then
            strMsg = "複数のフォルダは追加できません."
            MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            objAttribute = System.IO.File.GetAttributes(files(0))

            ' The Directory flag is tested with a bitwise And, so a folder that is also ReadOnly
            ' or Hidden still passes.
            If (objAttribute And System.IO.FileAttributes.Directory) = System.IO.FileAttributes.Directory Then
                TxtFolder.Text = files(0)
                intRet = 1
            End If
            If intRet = 0 Then
                MessageBox.Show(Me, strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' ドラッグ＆ドロップ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TxtFolder_DragEnter(sender As Object, e As DragEventArgs) Handles TxtFolder.DragEnter
        ' Without a set effect the drop is refused, so dragged text or other data cannot be
        ' dropped.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) = False Then
            Exit Sub
        End If
        e.Effect = DragDropEffects.Copy
    End Sub
#End Region

#Region "保存・復元"
    ''' <summary>
    ''' フォーム関連情報の保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetSaveDriveCheck(bolGet As eGetSave)
        ' Reads or writes DriveCheck.lst in the folder from pGetPath2NasubyAppSettingExeRoute, one
        ' line per drive item as NO@<two-digit index>:<CheckState name>, for example NO@02:Checked
        ' for C.
        Dim strPath As String = pGetPath2NasubyAppSettingExeRoute()
        Dim strFile As String
        Dim strBuffer As String
        Dim intPos As Integer = 0
        Dim strKey As String
        Dim strValue As String = ""
        Dim intIdx As Integer = 0
        Dim idx As Integer = 0
        Dim strErrMsg As String = ""

        strFile = pAdd_PathFile(strPath, "DriveCheck.lst")
        ' With no saved file the list keeps its initial state, in which items added by
        ' SetListBoxDrive are unchecked.
        If bolGet = eGetSave.eGet Then
            '取得
            '存在ない場合何もしない
            If Not System.IO.File.Exists(strFile) Then Exit Sub
            Dim objStreamReader1 As System.IO.StreamReader = New System.IO.StreamReader(strFile)
            Try
                Do
                    strBuffer = objStreamReader1.ReadLine()
                    ' ReadLine returns Nothing at end of file; VB's = treats Nothing as equal to
                    ' an empty string, so that last pass and blank lines are skipped and Loop
                    ' Until then ends the loop.
                    If strBuffer = "" Then
                    Else
                        '$FilePath::file_name=チェックのON／OFF情報
                        '$NO:00:unchecked
                        intPos = InStr(strBuffer, ":")
                        ' The key runs up to and including the first colon and the value is the
                        ' rest: NO@02:Unchecked gives key NO@02:, which loses NO@ and the colon to
                        ' become 02, index 2, with value Unchecked.
                        If intPos > 0 Then
                            strKey = Mid(strBuffer, 1, intPos)
                            strValue = Mid(strBuffer, intPos + 1)

                            strKey = strKey.Replace("NO@", "")
                            strKey = strKey.Replace(":", "")
                            idx = pIn2Number(strKey)
                            ' Only the text unchecked, in any letter case, clears the item;
                            ' Checked and any other state name, such as Indeterminate, check it.
                            If strValue.ToLower = "unchecked" Then
                                LstDrive.SetItemChecked(idx, False)
                            Else
                                LstDrive.SetItemChecked(idx, True)
                            End If
                        End If
                    End If
                Loop Until strBuffer Is Nothing
                objStreamReader1.Close()
            Catch ex As Exception
                strErrMsg = "GetSaveDriveCheck.Readでエラーがありました."
                strErrMsg &= vbCrLf & " " & ex.Message
                strErrMsg &= vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Else
            '保存
            If System.IO.File.Exists(strFile) Then
                Try
                    System.IO.File.Delete(strFile)    'ファイル削除(UNIOC)
                Catch ex As Exception
                End Try
                ' If the delete failed and the file remains, nothing is written and the old
                ' contents are kept.
                If System.IO.File.Exists(strFile) Then
                    Exit Sub
                End If
            End If
            Dim objStreamWrite As System.IO.StreamWriter
            objStreamWrite = _
                New System.IO.StreamWriter(strFile)
            Try
                For intIdx = 0 To LstDrive.Items.Count - 1
                    ' The index is written with two digits and the state name from
                    ' CheckState.ToString, matching what the reader strips and compares.
                    objStreamWrite.WriteLine("NO@" & intIdx.ToString("00") & ":" & LstDrive.GetItemCheckState(intIdx).ToString)
                Next
                'ファイルクローズ
                objStreamWrite.Close()
            Catch ex As Exception
                strErrMsg = "GetSaveDriveCheck.Saveでエラーがありました."
                strErrMsg &= vbCrLf & " " & ex.Message
                strErrMsg &= vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
    End Sub
    Private Sub GetSaveFormSetting(bolGet As eGetSave)
        ' Keeps four key:value lines in a Shift-JIS file named after the executable and the form's
        ' Name, in the same settings folder as DriveCheck.lst.
        Dim strPath As String = pGetPath2NasubyAppSettingExeRoute()
        Dim strFile As String
        Dim strBuffer As String
        Dim intPos As Integer = 0
        Dim strKey As String
        Dim strValue As String = ""
        Dim bolValue As Boolean = False

        '処理対象フォルダ
        strFile = pAdd_PathFile(strPath, pGetApp2RouteExecuteName() & "_" & Name & ".ini")


        If bolGet = eGetSave.eGet Then
            '取得
            '存在ない場合何もしない
            If Not System.IO.File.Exists(strFile) Then Exit Sub
            Dim objStreamReader1 As System.IO.StreamReader = _
                New System.IO.StreamReader(strFile, System.Text.Encoding.GetEncoding("Shift-JIS"))
            ' Any read error is swallowed, so a damaged file leaves the remaining controls as they
            ' were.
            Try
                Do
                    strBuffer = objStreamReader1.ReadLine()
                    If strBuffer = "" Then
                    Else
                        intPos = InStr(strBuffer, ":")
                        If intPos > 0 Then
                            ' Split at the first colon only, keeping the colon in the key:
                            ' FOLDER_NAME:C:\work gives key FOLDER_NAME: and value C:\work, so
                            ' drive letters in paths survive. The date header line has a colon
                            ' too, but its key matches no case and is ignored.
                            strKey = Mid(strBuffer, 1, intPos)
                            strValue = Mid(strBuffer, intPos + 1)
                            ' Only CHK_PUTDRIVE uses the Boolean; True in any letter case checks
                            ' the box, anything else clears it.
                            If UCase(strValue) = "TRUE" Then
                                bolValue = True
                            Else
                                bolValue = False
                            End If
                            Select Case strKey
                                Case "FOLDER_NAME:"
                                    Me.TxtFolder.Text = strValue
                                Case "EXCEL_TITLE:"
                                    Me.CmbExcelTitle.Text = strValue
                                Case "PREV_YMD:"
                                    ' Restores the last-import label that SerchDiskInfoToInSertMDB
                                    ' updates after an import.
                                    Me.lblPrevYMD.Text = strValue
                                Case "CHK_PUTDRIVE:"
                                    Me.ChkPutDrive.Checked = bolValue
                            End Select
                        End If
                    End If
                Loop Until strBuffer Is Nothing
                objStreamReader1.Close()
            Catch ex As Exception
            End Try
        Else
            '保存
            If System.IO.File.Exists(strFile) Then
                Try
                    System.IO.File.Delete(strFile)    'ファイル削除(UNIOC)
                Catch ex As Exception
                End Try
                If System.IO.File.Exists(strFile) Then
                    Exit Sub
                End If
            End If
            Dim objStreamWrite As System.IO.StreamWriter
            objStreamWrite = _
                New System.IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("Shift-JIS"))
            Try
                objStreamWrite.WriteLine("------------------------------------------------------")
                ' The timestamp and dash lines are only headings; the reader skips them.
                objStreamWrite.WriteLine("# File Make Date:" & Format$(Now, "yyyy/MM/dd HH:mm:ss"))
                objStreamWrite.WriteLine("------------------------------------------------------")
                objStreamWrite.WriteLine("FOLDER_NAME:" & Me.TxtFolder.Text)
                objStreamWrite.WriteLine("EXCEL_TITLE:" & Me.CmbExcelTitle.Text)
                objStreamWrite.WriteLine("PREV_YMD:" & Me.lblPrevYMD.Text)
                ' Boolean.ToString writes True or False, which the reader compares without regard
                ' to case.
                objStreamWrite.WriteLine("CHK_PUTDRIVE:" & Me.ChkPutDrive.Checked.ToString)

                'ファイルクローズ
                objStreamWrite.Close()
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region

#Region "データベースへの接続（常時接続）"
    ''' <summary>
    ''' データベースへの接続（常時接続）
    ''' </summary>
    ''' <param name="rMsg">[rETEntry] エラーメッセージ</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' <para>作成情報：2008/06/26</para>
    ''' </remarks>
    Private Function MDBConnect(Optional ByRef rMsg As String = "") As eRetCode

        ' Returns ok only after an OLE DB connection to the database file in the mdb subfolder is
        ' open in mDBConn; on failure rMsg holds a message for the caller.
        Dim path_zaldeTromdb As String 'データベースファイルパス
        Dim path_zaldeTromdb_folder As String 'データベースフォルダ
        Dim path_zaldeTromdb2 As String 'データベースファイルパス
        Dim bolGoForward As Boolean = False

        'データベースへの接続（常時接続）
        MDBConnect = eRetCode.failed

        ' path_zaldeTromdb is the file directly in the application folder; path_zaldeTromdb2,
        ' built below, is the one in its mdb subfolder.
        path_zaldeTromdb = pGetAppPath()
        path_zaldeTromdb = _
            pAdd_PathFileNet(path_zaldeTromdb, mFILE_MDB)

        path_zaldeTromdb_folder = _
            pAdd_PathFile(pGetAppPath(), mPATH_MDB)
        bolGoForward = False
        '********************************************************************************
        'データベースの存在をチェック
        '********************************************************************************
        path_zaldeTromdb2 = _
            pAdd_PathFileNet(path_zaldeTromdb_folder, mFILE_MDB)
        ' The mdb subfolder copy is preferred; only when it is absent is the application-folder
        ' copy looked for.
        pRetVal = pChk_File(path_zaldeTromdb2)

        If pRetVal = eRetCode.failed Then
            'データベースファイルが存在していない場合
            '########################################################
            'データベースの準備
            '########################################################
            'メッセージ
            rMsg = "指定のファイルが存在していません."
            rMsg = rMsg & vbCrLf & "管理者に連絡してください."

            'データベースファイルの存在チェック
            pRetVal = pChk_File(path_zaldeTromdb)
            ' Neither copy exists: the function returns failed with the missing-file message.
            If pRetVal = eRetCode.failed Then
                'データベースファイルが存在していない場合
                '中断
                Exit Function
            End If

            'フォルダの作成
            Call pCreateFolder(path_zaldeTromdb_folder)
            ' The file is moved, not copied, into the new mdb folder and then checked again, so
            ' later starts find it there directly.
            Call pFileMove(path_zaldeTromdb, path_zaldeTromdb2)
            pRetVal = pChk_File(path_zaldeTromdb2)

            If pRetVal = eRetCode.failed Then
                'データベースファイルが存在していない場合
                '中断
                Exit Function
            End If
            bolGoForward = True
        Else
            bolGoForward = True
        End If

        ' Both branches that reach here set bolGoForward to True; the early Exit Function calls
        ' are the only way to skip connecting.
        If bolGoForward Then
            '########################################################
            'データベースの接続
            '########################################################
            pRetVal = pOLEDBConnectDB(path_zaldeTromdb2, _
                                      mDBConn, "", "", False, "")

            ' A connect failure replaces rMsg with the connection message.
            If pRetVal = eRetCode.failed Then
                'データベースファイルにつながらない場合
                'メッセージ
                rMsg = "データベースに接続できませんでした."
                rMsg = rMsg & vbCrLf & "管理者に連絡してください."
            Else
                MDBConnect = eRetCode.ok
            End If
        End If
    End Function
    '''**********************************************************************************
    '''*　ListBoxのドライブ名の設定
    '''*　<説明>
    '''*　<備考>
    '''**********************************************************************************
    '''* <name>SetListBoxDrive</name>
    '''* <history>2006/07/31</history>
    '''**********************************************************************************
    Private Sub SetListBoxDrive()
        ' Adds A to Z as character codes 65 to 90, so index 0 is A and index 25 is Z;
        ' DriveCheck.lst relies on this order and the query IN lists on this text.
        Dim i As Integer = 0
        For i = 65 To 90
            LstDrive.Items.Add(Chr(i))
        Next
    End Sub
#End Region

#Region "処理"
    ''' <summary>
    ''' ディスク空き容量情報の取り込み
    ''' </summary>
    ''' <param name="strFolder">検索フォルダ</param>
    ''' <remarks></remarks>
    Private Function SerchDiskInfoToInSertMDB(ByVal strFolder As String) As eRetCode
        ' Imports every *.csv directly in strFolder whose path contains aldafenDiskSpace into 調査履歴
        ' and skips rows whose computer, date and drive are already stored. Inserts are counted in
        ' intUp; after the loop the last-import label is set to now when anything was inserted or
        ' the label was empty.
        Dim rRet As eRetCode = eRetCode.failed
        Dim strDB As String = ""
        Dim objCmd As New System.Data.OleDb.OleDbCommand
        Dim objRd As System.Data.OleDb.OleDbDataReader = Nothing
        Dim bolNewRow As Boolean = False
        Dim strErrMsg As String = ""
        Dim strFLS() As String = Nothing
        Dim i As Integer = 0
        Dim objFile As System.IO.StreamReader = Nothing
        Dim strBuffer As String = ""
        Dim strSpritBuffers() As String = Nothing
        Dim strFILE As String = ""
        Dim strComputerName As String = ""
        Dim intUp As Integer = 0
        Dim dtKeyYMD As Date = Nothing      'キー：年月日
        Dim lngYM As Long = 0
        '調査履歴
        Dim CIDX_Computer As Integer = 0     'コンピューター
        Dim CIDX_Day As Integer = 1         '年月日
        Dim CIDX_Drive As Integer = 2      'ドライブ
        Dim CIDX_Type As Integer = 3   'タイプ
        Dim CIDX_Free As Integer = 4      '空き容量
        Dim CIDX_Volume As Integer = 5       '容量
        Try

            Call basCommForm.pShowMessageLabel(Me, lblMessage, True, "処理ログを取込中です...", 3)
            '一覧ファイル生成
            strFLS = System.IO.Directory.GetFiles(strFolder, "*.csv", System.IO.SearchOption.TopDirectoryOnly)
            ' Subfolders are not searched; with no CSV files nothing is imported, though an empty
            ' last-import label is still filled in afterwards.
            If strFLS.Length = 0 Then
            Else
                ' One command object serves every lookup and insert, with its parameters cleared
                ' before each use.
                objCmd.Connection = mDBConn
                'ステータスの表示
                objProgressBar.Maximum = strFLS.Length + 1
                objProgressBar.Minimum = 0
                objProgressBar.Value = 0
                objProgressBar.Visible = True

                Application.DoEvents()

                For i = 0 To strFLS.Length - 1
                    'ステータスの表示
                    objProgressBar.Value = i
                    strFILE = pGetFilePathName2FileNameNet(strFLS(i))
                    lblMessageStatus.Text = strFILE
                    Application.DoEvents()

                    ' The computer name defaults to the file name with the marker text removed and
                    ' trimmed; if nothing is left, the local computer name is used.
                    strComputerName = strFILE.Replace("aldafenDiskSpace", "").Trim
                    If strComputerName = "" Then
                        strComputerName = mComputerName
                    End If

                    ' The marker test runs on the full path, so a file is also taken when only its
                    ' folder path contains the text.
                    If strFLS(i).IndexOf("aldafenDiskSpace") = -1 Then
                    Else
                        objFile = New System.IO.StreamReader(strFLS(i), System.Text.Encoding.GetEncoding("Shift-JIS"))
                        Do
                            strBuffer = objFile.ReadLine()
                            ' As in the settings readers, the end-of-file Nothing compares equal
                            ' to an empty string and is skipped before the loop ends.
                            If strBuffer = "" Then
                            Else
                                '項目      の終端は、改行文字です。 
                                '年月日,ドライブ名,容量,空容量
                                strSpritBuffers = Split(strBuffer, ",")   '常に同様な項目とする.
                                ' Lines with any other field count are skipped. A six-field line
                                ' sets strComputerName from its first field, and that name stays
                                ' in use for later five-field lines of the same file, since it is
                                ' reset only when the next file starts.
                                If (strSpritBuffers.Length = 5) Or (strSpritBuffers.Length = 6) Then
                                    If strSpritBuffers.Length = 6 Then
                                        strComputerName = strSpritBuffers(CIDX_Computer)
                                        CIDX_Day = 1
                                        CIDX_Drive = 2
                                        CIDX_Type = 3
                                        CIDX_Free = 4
                                        CIDX_Volume = 5
                                    Else
                                        '空項目を除く
                                        CIDX_Day = 0
                                        CIDX_Drive = 1
                                        CIDX_Type = 2
                                        CIDX_Free = 3
                                        CIDX_Volume = 4
                                    End If
                                    ' A line whose date field is the text 日付 is a header and is
                                    ' skipped.
                                    If strSpritBuffers(CIDX_Day) = "日付" Then
                                    Else
                                        '2014/08/20
                                        '同じキーが存在しているか
                                        strDB = " Select "
                                        strDB = strDB & " t.* "
                                        strDB = strDB & " From 調査履歴 as t"
                                        strDB = strDB & " Where t.コンピュータ名 = ?"
                                        strDB = strDB & " And   t.日付           = ?"
                                        strDB = strDB & " And   t.ドライブ名     = ?"
                                        ' Duplicate check on computer, date and drive; OLE DB
                                        ' parameters are positional, so they must be added in the
                                        ' same order as the ? marks.
                                        objCmd.CommandText = strDB
                                        objCmd.Parameters.Clear()
                                        objCmd.Parameters.AddWithValue("?", strComputerName)
                                        ' CDate parses by the current culture; a date it cannot
                                        ' read throws and ends the whole import at the catch
                                        ' below.
                                        objCmd.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(strSpritBuffers(CIDX_Day))
                                        objCmd.Parameters.AddWithValue("?", strSpritBuffers(CIDX_Drive).Trim)
                                        objRd = objCmd.ExecuteReader()
                                        ' Only whether a row exists matters; the reader is closed
                                        ' before the same command is reused for the insert.
                                        If objRd.HasRows = False Then
                                            bolNewRow = True
                                        Else
                                            bolNewRow = False
                                        End If
                                        objRd.Close()
                                        '2014/08/20
                                        If bolNewRow Then
                                            dtKeyYMD = CDate(strSpritBuffers(CIDX_Day))                     '2013/03/07
                                            ' 年月 is the date formatted yyyyMM and turned into a
                                            ' number, year times 100 plus month, so the seventh
                                            ' month of year Y gives Y*100+7; it goes into the SQL
                                            ' text rather than a parameter.
                                            lngYM = pIn2Number(Format$(dtKeyYMD, "yyyyMM"))     '2013/03/07
                                            strDB = " InSert Into 調査履歴 ( "
                                            strDB = strDB & " コンピュータ名"
                                            strDB = strDB & " ,日付"
                                            strDB = strDB & " ,ドライブ名"
                                            strDB = strDB & " ,年月"        '2013/03/07
                                            strDB = strDB & " ,タイプ"
                                            strDB = strDB & " ,空き容量"
                                            strDB = strDB & " ,容量"
                                            strDB = strDB & " ,mk_date"
                                            strDB = strDB & " ,up_date"
                                            strDB = strDB & " ,mk_computer"
                                            strDB = strDB & " ,up_computer"
                                            strDB = strDB & " ,mk_loginuser"
                                            strDB = strDB & " ,up_loginuser"
                                            strDB = strDB & " ) Values ("
                                            ' The nine ? marks take, in order, computer, date,
                                            ' drive, type, free space, capacity, then the local
                                            ' computer name twice and the login user twice.
                                            strDB = strDB & "  ?"
                                            strDB = strDB & " ,?" 'ACCESS基準
                                            strDB = strDB & " ,?"
                                            strDB = strDB & " , " & lngYM.ToString        '2013/03/07
                                            strDB = strDB & " ,?"
                                            strDB = strDB & " ,?"
                                            strDB = strDB & " ,?"
                                            ' mk_date and up_date both get the current time as
                                            ' quoted text literals.
                                            strDB = strDB & " ,'" & Format$(Now, "yyyy/MM/dd HH:mm:ss") & "'"
                                            strDB = strDB & " ,'" & Format$(Now, "yyyy/MM/dd HH:mm:ss") & "'"
                                            strDB = strDB & " ,? "
                                            strDB = strDB & " ,? "
                                            strDB = strDB & " ,? "
                                            strDB = strDB & " ,? "
                                            strDB = strDB & " ) "
                                            objCmd.CommandText = strDB
                                            objCmd.Parameters.Clear()
                                            objCmd.Parameters.AddWithValue("?", strComputerName)
                                            objCmd.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = dtKeyYMD
                                            objCmd.Parameters.AddWithValue("?", strSpritBuffers(CIDX_Drive).Trim)
                                            objCmd.Parameters.AddWithValue("?", strSpritBuffers(CIDX_Type).Trim)
                                            ' Free space and capacity pass through CDbl; text that
                                            ' is not a number throws and stops the import. The
                                            ' reports later divide these values by 1024 cubed to
                                            ' show GB.
                                            objCmd.Parameters.AddWithValue("?", CDbl(strSpritBuffers(CIDX_Free).Trim))
                                            objCmd.Parameters.AddWithValue("?", CDbl(strSpritBuffers(CIDX_Volume).Trim))
                                            objCmd.Parameters.AddWithValue("?", mComputerName)
                                            objCmd.Parameters.AddWithValue("?", mComputerName)
                                            objCmd.Parameters.AddWithValue("?", mComputerLogInUserName)
                                            objCmd.Parameters.AddWithValue("?", mComputerLogInUserName)
                                            objCmd.ExecuteNonQuery()

                                            ' Counts only real inserts; duplicates skipped above
                                            ' do not move the last-import time.
                                            intUp = intUp + 1

                                        End If
                                    End If
                                End If
                            End If
                        Loop Until strBuffer Is Nothing
                        ' Each file is closed after its last line; an error partway through a file
                        ' leaves it open for the Finally block to close.
                        objFile.Close()
                        objFile.Dispose()

                    End If
                Next
            End If
        Catch oleExcept As System.Data.OleDb.OleDbException
            ' Any error ends the loop over files; rows inserted before it stay in the table, and a
            ' rerun skips them through the duplicate check.
            strErrMsg = "SerchDiskInfoToInSertMDB.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & oleExcept.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            strErrMsg = "SerchDiskInfoToInSertMDB.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & ex.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Closes a reader left open when an error interrupts a file; closing an already closed
            ' StreamReader does nothing.
            If objFile IsNot Nothing Then objFile.Close()
            objCmd.Dispose()
        End Try
        '2014/04/08
        '最終処理日の更新
        If intUp > 0 Or lblPrevYMD.Text.Length = 0 Then
            '更新があった場合最終更新日を設定
            lblPrevYMD.Text = Format$(Now, "yyyy/MM/dd HH:mm:ss")
        End If
        '2014/04/08

        'ステータスの表示
        objProgressBar.Value = 0
        objProgressBar.Visible = False
        lblMessageStatus.Text = "" 'ステータスの表示
        Return rRet
    End Function
    ''' <summary>
    ''' ディスク空き容量情報の取り出し
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FindDiskInfoMonthSummary() As eRetCode
        ' Builds the 24-month pivot in three steps: find the latest reading date per computer,
        ' drive and month; copy those readings in GB into 作業用_調査履歴月別; then crosstab the minimum
        ' free space with one column per month and bind it to objGrid.
        Dim rRet As eRetCode = eRetCode.failed
        Dim strDB As String = ""
        Dim objCmd As New System.Data.OleDb.OleDbCommand
        Dim objCmd2 As New System.Data.OleDb.OleDbCommand
        Dim objRd As System.Data.OleDb.OleDbDataReader = Nothing
        Dim objAdp As System.Data.OleDb.OleDbDataAdapter = Nothing
        Dim objDt As New System.Data.DataTable
        Dim strErrMsg As String = ""
        Dim strType As String = ""
        ' The window runs from the first day of the month 24 months back to the last day of the
        ' current month: dtEnd is the first of next month and dtMinEnd the day before it. On any
        ' day of month M the range is the 1st of M-24 through the last day of M.
        Dim dtStart As Date = CDate(Format$(DateAdd(DateInterval.Month, -24, Now), "yyyy/MM") & "/01")
        Dim dtEnd As Date = CDate(Format$(DateAdd(DateInterval.Month, 1, Now), "yyyy/MM") & "/01")
        Dim dtMinEnd As Date = CDate(Format$(DateAdd(DateInterval.Day, -1, dtEnd), "yyyy/MM/dd"))
        Dim i As Integer = 0
        '2014/08/20

        GridIni(objGrid)

        Try
            ' The grid is unbound and emptied before the new table is bound.
            objGrid.DataSource = Nothing
            If objGrid.Rows.Count > 0 Then
                objGrid.Rows.Clear()
            End If
            If objGrid.Columns.Count > 0 Then
                objGrid.Columns.Clear()
            End If
            objCmd.Connection = mDBConn
            objCmd2.Connection = mDBConn
            '初期化
            strDB = "Delete FROM 作業用_調査履歴月別"
            ' The work table is emptied first, so it holds only the readings of this run.
            objCmd.CommandText = strDB
            objCmd.ExecuteNonQuery()

            strDB = "SELECT "
            strDB = strDB & " t.[コンピュータ名]"
            strDB = strDB & " , t.[ドライブ名]"
            strDB = strDB & " , t.年月"
            strDB = strDB & " , Max(t.日付) AS 日付最大"
            strDB = strDB & " FROM 調査履歴 AS t"
            strDB = strDB & " WHERE t.日付  >= #" & Format$(dtStart, "yyyy/MM/dd") & "#"
            strDB = strDB & " And   t.日付  <= #" & Format$(dtMinEnd, "yyyy/MM/dd") & "#"
            ' Checked letters are written straight into the SQL as quoted values, for example C
            ' and D give IN ('C' ,'D' ); stored drive names match only when they equal the letter
            ' exactly.
            If ChkPutDrive.Checked Then
                strDB = strDB & " AND t.[ドライブ名] IN ("
                For i = 0 To LstDrive.CheckedItems.Count - 1
                    If i = 0 Then
                        strDB = strDB & "'" & LstDrive.CheckedItems(i).ToString & "' "
                    Else
                        strDB = strDB & ",'" & LstDrive.CheckedItems(i).ToString & "' "
                    End If
                Next
                strDB = strDB & " )"
            End If
            '年月は指定しない
            strDB = strDB & " GROUP BY t.[コンピュータ名], t.[ドライブ名], t.年月"
            '1.)コンピュータ名 ドライブ名 年月 日付の最大値を求める

            '見つかったレコードが基準となる
            objCmd.CommandText = strDB
            ' Each group row names one computer, drive and month, with its latest reading date as
            ' 日付最大.
            objRd = objCmd.ExecuteReader()
            If objRd.HasRows = False Then
            Else
                ' For each group, the rows with exactly that latest date are copied with free
                ' space and capacity divided by 1024*1024*1024 into GB, so 107374182400 becomes
                ' 100.
                Do While objRd.Read = True
                    '初期化
                    '*****************************************************
                    '2.)1 で取得したレコードをインサート
                    '* 年月日はレコードの持つ日付（変更）
                    '*****************************************************
                    strDB = "INSERT INTO 作業用_調査履歴月別"
                    strDB = strDB & "  ( "
                    strDB = strDB & "   コンピュータ名"
                    strDB = strDB & " , ドライブ名"
                    strDB = strDB & " , 年月"
                    strDB = strDB & " , 空き容量"
                    strDB = strDB & " , 容量"
                    strDB = strDB & " )"
                    strDB = strDB & " SELECT "
                    strDB = strDB & "   t.[コンピュータ名]"
                    strDB = strDB & " , t.[ドライブ名]"
                    strDB = strDB & " , t.年月"
                    strDB = strDB & " , t.空き容量 / (1024*1024*1024)"
                    strDB = strDB & " , t.容量 / (1024*1024*1024)"
                    strDB = strDB & " FROM 調査履歴 AS t"
                    strDB = strDB & " WHERE t.[コンピュータ名] = ?"
                    strDB = strDB & " AND   t.[ドライブ名]     = ?"
                    strDB = strDB & " AND   t.日付             = ?"
                    ' A second command is used because objRd keeps the first command's results
                    ' open while these inserts run.
                    objCmd2.CommandText = strDB
                    objCmd2.Parameters.Clear()
                    objCmd2.Parameters.AddWithValue("?", pIn2String(objRd("コンピュータ名"), False, "", False))
                    objCmd2.Parameters.AddWithValue("?", pIn2String(objRd("ドライブ名"), False, "", False))
                    ' The latest date is formatted to text and parsed back, so the parameter
                    ' carries the date and time to the second.
                    objCmd2.Parameters.Add("?", System.Data.OleDb.OleDbType.Date).Value = CDate(Format$(objRd("日付最大"), "yyyy/MM/dd HH:mm:ss"))
                    objCmd2.ExecuteNonQuery()
                Loop

            End If
            objRd.Close()
            ' Crosstab over the work table: each row is a computer, drive and capacity, and each
            ' 年月 value becomes a column holding the smallest free GB for that month. Because 容量 is
            ' also grouped, a drive whose capacity changed within the window appears on more than
            ' one row.
            strDB = "TRANSFORM Min(t.[空き容量]) AS 空き容量の最小"
            strDB = strDB & " SELECT "
            strDB = strDB & " t.[コンピュータ名]"
            strDB = strDB & ",t.[ドライブ名]"
            strDB = strDB & ",min(t.[容量]) as [容量(GB)]"
            strDB = strDB & " FROM 作業用_調査履歴月別 as t"
            strDB = strDB & " GROUP BY t.[コンピュータ名],t.[ドライブ名],t.[容量]"
            strDB = strDB & " PIVOT t.[年月]"

            '2014/08/20
            objAdp = New System.Data.OleDb.OleDbDataAdapter(strDB, mDBConn)
            ' The DataTable's column types, filled here, decide the cell formats set below.
            objAdp.Fill(objDt)
            objGrid.DataSource = objDt
            If objGrid.ColumnCount > 0 Then
                For i = 0 To objDt.Columns.Count - 1
                    ' Type names are lowered and stripped of system., so System.Double becomes
                    ' double and gets the number format, right-aligned, and System.DateTime
                    ' becomes datetime; types not listed, such as decimal or string, are only
                    ' left-aligned.
                    strType = objDt.Columns(i).DataType.ToString.ToLower
                    If strType.IndexOf("system.") > -1 Then
                        strType = strType.Replace("system.", "")
                    End If
                    Select Case strType
                        Case "number", _
                            "dec", _
                            "numeic", _
                            "float", _
                            "real", _
                            "double", _
                            "pls_integer", _
                            "simple_integer", _
                            "int32", _
                            "int16", _
                            "single"
                            objGrid.Columns(i).DefaultCellStyle.Format = pDATAGRIDVIEW_FORMAT_NUMBER
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "date", _
                            "datetime"
                            objGrid.Columns(i).DefaultCellStyle.Format = pDATAGRIDVIEW_DATE
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case Else
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End Select
                    '幅
                    objGrid.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
                    ' Each column is fitted to its content and then capped at 200 pixels.
                    If objGrid.Columns(i).Width > 200 Then
                        objGrid.Columns(i).Width = 200
                    End If
                Next
            End If

            rRet = eRetCode.ok
        Catch oleExcept As System.Data.OleDb.OleDbException
            strErrMsg = "FindDiskInfoSummary.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & oleExcept.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            strErrMsg = "FindDiskInfoSummary.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & ex.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            objCmd.Dispose()
        End Try
        Return rRet
    End Function
    ''' <summary>
    ''' ディスク空き容量情報の取り出し
    ''' </summary>
    ''' <remarks></remarks>
    Private Function FindDiskInfoRow() As eRetCode
        ' Loads every stored reading with no date window, optionally limited to the checked
        ' drives, and adds GB columns and the use rate. The column order fixes the Excel letters
        ' PutExcel formats: F and G raw values, H and I GB, J the rate.
        Dim rRet As eRetCode = eRetCode.failed
        Dim strDB As String = ""
        Dim objCmd As New System.Data.OleDb.OleDbCommand
        Dim objAdp As System.Data.OleDb.OleDbDataAdapter = Nothing
        Dim objDt As New System.Data.DataTable
        Dim strErrMsg As String = ""
        Dim strType As String = ""

        GridIni(objGrid)

        Try
            objGrid.DataSource = Nothing
            If objGrid.Rows.Count > 0 Then
                objGrid.Rows.Clear()
            End If
            If objGrid.Columns.Count > 0 Then
                objGrid.Columns.Clear()
            End If
            objCmd.Connection = mDBConn
            strDB = " SELECT "
            strDB = strDB & "  t.[コンピュータ名]"
            strDB = strDB & ", t.日付 "
            strDB = strDB & ", t.年月 "
            strDB = strDB & ", t.ドライブ名 "
            strDB = strDB & ", t.タイプ "
            strDB = strDB & ", t.空き容量 "
            strDB = strDB & ", t.容量 "
            ' Dividing by 1024 cubed turns the stored values into GB, so 53687091200 becomes 50.
            strDB = strDB & ", t.空き容量 / (1024*1024*1024) as  [空き容量(GB)] "
            strDB = strDB & ", t.容量     / (1024*1024*1024) as  [容量(GB)]  "
            ' This is used space divided by capacity, times 100. For example, 100 GB free of 400
            ' GB gives 75.
            strDB = strDB & ", ((t.容量 - t.空き容量) / t.容量) * 100   as  [使用率(%)]  "
            strDB = strDB & " FROM 調査履歴 as t"
            ' The same inline drive list as the monthly report, here the only WHERE clause.
            If ChkPutDrive.Checked Then
                strDB = strDB & " WHERE t.[ドライブ名] IN ("
                For i As Integer = 0 To LstDrive.CheckedItems.Count - 1
                    If i = 0 Then
                        strDB = strDB & "'" & LstDrive.CheckedItems(i).ToString & "' "
                    Else
                        strDB = strDB & ",'" & LstDrive.CheckedItems(i).ToString & "' "
                    End If
                Next
                strDB = strDB & " )"
            End If
            '2014/08/20

            objAdp = New System.Data.OleDb.OleDbDataAdapter(strDB, mDBConn)
            objAdp.Fill(objDt)

            objGrid.DataSource = objDt
            If objGrid.ColumnCount > 0 Then
                For i As Integer = 0 To objDt.Columns.Count - 1
                    ' Column formats follow the same type rules as the monthly report.
                    strType = objDt.Columns(i).DataType.ToString.ToLower
                    If strType.IndexOf("system.") > -1 Then
                        strType = strType.Replace("system.", "")
                    End If
                    Select Case strType
                        Case "number", _
                            "dec", _
                            "numeic", _
                            "float", _
                            "real", _
                            "double", _
                            "pls_integer", _
                            "simple_integer", _
                            "int32", _
                            "int16", _
                            "single"
                            objGrid.Columns(i).DefaultCellStyle.Format = pDATAGRIDVIEW_FORMAT_NUMBER
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                        Case "date", _
                            "datetime"
                            objGrid.Columns(i).DefaultCellStyle.Format = pDATAGRIDVIEW_DATE
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        Case Else
                            objGrid.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    End Select
                    '幅
                    objGrid.AutoResizeColumn(i, DataGridViewAutoSizeColumnMode.AllCells)
                    If objGrid.Columns(i).Width > 200 Then
                        objGrid.Columns(i).Width = 200
                    End If
                Next
            End If

            rRet = eRetCode.ok
        Catch oleExcept As System.Data.OleDb.OleDbException
            strErrMsg = "FindDiskInfoRow.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & oleExcept.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Catch ex As Exception
            strErrMsg = "FindDiskInfoRow.で処理エラーがありました."
            strErrMsg &= vbCrLf & " " & ex.Message
            strErrMsg &= vbCrLf & "のエラーがありました."
            Call MessageBox.Show(Me, strErrMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            objCmd.Dispose()
        End Try
        Return rRet
    End Function
    ''' <summary>
    ''' DataGridViewの初期化
    ''' </summary>
    ''' <param name="objGrid"></param>
    ''' <remarks></remarks>
    Private Sub GridIni(ByRef objGrid As DataGridView)
        ' Resets objGrid to a read-only layout with fixed row heights and no columns or rows, so
        ' each report starts from an empty grid; errors are only written to debug output.
        Try
            '追加を禁止
            objGrid.AllowUserToAddRows = False
            '行の高さ変更に禁止
            '列変更を許可
            objGrid.AllowUserToResizeColumns = True
            '行入力禁止（プログラム上から変更）
            objGrid.EditMode = DataGridViewEditMode.EditProgrammatically
            '行の高さ
            objGrid.RowTemplate.Height = 15
            '行の最低高さ
            objGrid.RowTemplate.MinimumHeight = 25
            '行高さのユーザー調整禁止
            objGrid.AllowUserToResizeRows = False
            '列ヘッダーの高さ制御をしない
            objGrid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            '列ヘッダーの高さ
            objGrid.ColumnHeadersHeight = 25
            '列タイトルの初期表示
            objGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            '空行の削除
            objGrid.DataSource = ""
            '列の自動調整を制御しない
            objGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            '行の自動調整を制御しない
            objGrid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            '項目を削除
            objGrid.Columns.Clear()
            'データの貼り付けをする場合に、見出し行は使わない
            objGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            'NULL値の表現
            objGrid.DefaultCellStyle.NullValue = "(null)"
            ' Null cells display as (null).
            objGrid.DefaultCellStyle.DataSourceNullValue = "(null)"
            '項目の数だけ列を追加
            Call basCommForm.pDataGridViewAutoFit(objGrid, False)
            '行の削除
            objGrid.Rows.Clear()
        Catch ex As Exception
            Debug.Print(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Excel出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Function PutExcel(ByRef rFile As String) As eRetCode
        ' Copies objGrid row by row into a new workbook through Excel COM automation, then formats
        ' and saves it. rFile receives the target path even when writing fails, and the result is
        ' ok only after SaveAs and Close succeed.
        Dim rRet As eRetCode = eRetCode.failed

        Dim path_put As String = pGetPath2DeskTop()
        Dim strExcelFile As String
        Dim bolPut As Boolean = False

        Dim strMessage As String = ""
        Dim bolRegist As Boolean = False
        Dim objExcel As Microsoft.Office.Interop.Excel.Application = Nothing
        Dim objWorksheet As Microsoft.Office.Interop.Excel.Worksheet = Nothing
        Dim i As Integer = 0
        ' Offset from grid row index to sheet row: grid row 0 goes to sheet row 2, under the
        ' header in row 1.
        Dim k As Integer = 2
        Dim j As Integer = 0
        Dim sglBuffer1 As Single = 0
        Dim objStr() As Object = Nothing
        Dim intGridCol As Integer = objGrid.ColumnCount
        ' Column name for the last grid column, used as the right edge of the header and border
        ' ranges.
        Dim cThruCol As String = pGetExcelColNo2ColName(intGridCol)
        ' The workbook is always saved as diskinfo_<report title>.xlsx on the desktop.
        strExcelFile = "diskinfo_" & CmbExcelTitle.Text & ".xlsx"
        '2014/08/20
        rFile = pAdd_PathFileNet(path_put, strExcelFile)

        'ファイル存在チェック
        pRetVal = pChk_File(rFile)
        ' An existing output file is deleted first; if the deletion fails, the user is told the
        ' file is in use and bolPut skips all of the Excel work.
        If pRetVal = eRetCode.failed Then
        Else
            '既存ファイルの削除
            pRetVal = pFileDelete(rFile, "")
            If pRetVal = eRetCode.failed Then
                strMessage = "出力先ファイルが使用中です."
                Call MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bolPut = True
            Else
            End If
        End If
        If bolPut = False Then
            Try

                objExcel = New Microsoft.Office.Interop.Excel.Application  '新しいBookを起動
                ' Marks that an Excel instance exists, so the cleanup after the Try quits it even
                ' when a later step throws.
                bolRegist = True
                ' Alerts, screen updates and automatic recalculation are switched off while
                ' writing; recalculation is switched back on before saving.
                objExcel.DisplayAlerts = False
                objExcel.ScreenUpdating = False
                objExcel.Visible = False
                objExcel.Workbooks.Add()
                objExcel.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationManual '自動再計算を止める
                objWorksheet = objExcel.ActiveSheet

                ' The sheet name follows the report; other combo text leaves the default name.
                Select Case CmbExcelTitle.Text
                    Case mEXCEL_明細
                        objWorksheet.Name = "一覧"
                    Case mEXCEL_月別ドライブ別
                        objWorksheet.Name = "空き容量推移"
                End Select


                '見出し
                ReDim objStr(objGrid.ColumnCount)
                'ステータスの表示
                objProgressBar.Visible = True
                objProgressBar.Minimum = 0
                objProgressBar.Maximum = objGrid.RowCount
                objProgressBar.Value = 0
                ' Application.DoEvents on every tenth row keeps the progress bar painting and lets
                ' the stop button's click be handled.
                For i = 0 To objGrid.RowCount - 1
                    '2012/02/21
                    If mbolStop Then
                        ' A stop request ends the row copy, but formatting and saving still run,
                        ' so the workbook holds only the rows copied so far.
                        Exit For
                    End If
                    '2012/02/21
                    If i Mod 10 = 0 Then
                        'ステータスの表示を有効にするために用いる記述
                        Application.DoEvents()
                    End If
                    'ステータスの表示
                    objProgressBar.Value = i
                    'ファイル格納
                    For j = 1 To intGridCol
                        ' Header texts go into row 1 while the first data row is handled.
                        If i = 0 Then
                            objWorksheet.Cells(i + 1, j).value = pIn2String(objGrid.Columns(j - 1).HeaderText, False, "", False)
                        End If
                        objStr(j - 1) = objGrid.Item(j - 1, i).Value
                    Next
                    ' Each grid row is gathered in objStr and written to its sheet row in one
                    ' Range assignment rather than cell by cell.
                    objWorksheet.Range(objWorksheet.Cells(i + k, 1), objWorksheet.Cells(i + k, objStr.Length)).Value = objStr
                Next

                'フォーマット設定
                For j = 0 To intGridCol - 1
                    ' After AutoFit, any column wider than 60 is set to 30.
                    objWorksheet.Columns(j + 1).select()
                    objWorksheet.Columns(j + 1).EntireColumn.AutoFit()
                    sglBuffer1 = objExcel.Selection.ColumnWidth
                    If sglBuffer1 > 60 Then
                        objExcel.Selection.ColumnWidth = 30
                    End If
                Next
                objExcel.Cells.Select()

                ' All cells were selected just before, so the 10-point size applies to the whole
                ' sheet.
                objExcel.Selection.Font.Size = 10

                'A1セルを選択する
                objWorksheet.Range("A1:" & cThruCol & "1").Select()
                'タイトル
                Call basExcel.pDrawBackTitleColorLiteGreen(objExcel)
                'センタリング
                Call pSelectionCenter(objExcel)

                '項目設定
                Call basExcel.pSelectionAutoFilter(objExcel)

                ' Selects the header and every data row, row 1 through RowCount+1, for the border
                ' helper; 50 grid rows give A1 to the last column in row 51.
                objWorksheet.Range("A1:" & cThruCol & CStr(objGrid.RowCount + 1)).Select()
                'ROWに対し下罫線を設定
                Call basExcel.pDrawBoxLine(objExcel)

                Select Case CmbExcelTitle.Text
                    Case mEXCEL_明細

                        pFreezePanes(objExcel, objWorksheet, "E2")
                        'フォーマット設定
                        objWorksheet.Columns("F:G").Select()
                        objExcel.Selection.NumberFormatLocal = "#,##0;[赤]-#,##0"
                        objWorksheet.Columns("H:I").Select()
                        objExcel.Selection.NumberFormatLocal = "#,##0.000;[赤]-#,##0.000"
                        objWorksheet.Columns("J:J").Select()
                        objExcel.Selection.NumberFormatLocal = "0.00;[赤]-0.00"
                    Case mEXCEL_月別ドライブ別
                        ' Monthly sheet: freezing at D2 keeps computer, drive and capacity in
                        ' view. B:CZ get three decimals, and row 1 is then set to the format 0,
                        ' because the B:CZ format also covered it and would show a numeric yyyyMM
                        ' header with separators and decimals.
                        pFreezePanes(objExcel, objWorksheet, "D2")
                        'フォーマット設定
                        objWorksheet.Columns("B:CZ").Select()
                        objExcel.Selection.NumberFormatLocal = "#,##0.000;[赤]-#,##0.000"
                        objWorksheet.Rows("1:1").Select()
                        objExcel.Selection.NumberFormatLocal = "0"
                End Select
                '先頭セルを選択する
                objWorksheet.Range("A2").Select()
                objExcel.Calculation = Microsoft.Office.Interop.Excel.XlCalculation.xlCalculationAutomatic '自動再計算を元に戻す

                'ファイル格納フォルダの指定
                objExcel.ActiveWorkbook.SaveAs(rFile)
                ' The workbook is saved to the .xlsx path built above and closed before Excel
                ' quits.
                objExcel.ActiveWorkbook.Close()

                rRet = eRetCode.ok
            Catch ex As Exception
                strMessage = "PutExcel.で処理エラーがありました."
                strMessage &= vbCrLf & " " & ex.Message
                strMessage &= vbCrLf & "のエラーがありました."
                Call MessageBox.Show(Me, strMessage, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            ' Cleanup after success or failure whenever an Excel instance was created: settings
            ' are restored, Excel is told to quit and the reference is dropped.
            If bolRegist Then
                objExcel.DisplayAlerts = True
                objExcel.ScreenUpdating = True
                objExcel.Visible = False
                objExcel.Quit()
                objExcel = Nothing
            End If
        End If
        ' The progress bar is hidden even when writing was skipped.
        objProgressBar.Visible = False
        Return rRet 'OK
    End Function
#End Region

End Class
