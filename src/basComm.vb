'**********************************************************************************
'*　モジュール名       :<basComm>
'*　モジュール説明     :<共通の定義・パス・ファイル・値・システム関連の処理>
'**********************************************************************************
Module basComm
    '処理結果
    Public Enum eRetCode
        ''' <summary>
        ''' Status returned by the helpers below instead of an exception: 0 when the step worked, -1
        ''' when it threw or the file was missing.
        ''' </summary>
        ok = 0
        failed = -1
    End Enum
    '取得／保存
    Public Enum eGetSave
        eGet = 0
        eSave = 1
    End Enum
    '共通の処理結果
    Public pRetVal As eRetCode = eRetCode.ok

    'DataGridViewの表示書式
    Public Const pDATAGRIDVIEW_FORMAT_NUMBER As String = "#,##0.###"
    Public Const pDATAGRIDVIEW_DATE As String = "yyyy/MM/dd HH:mm:ss"

#Region "パス・ファイル"
    'プログラムのフォルダ
    Public Function pGetAppPath() As String
        ' Folder of the executing assembly's file, not the current working directory, so it is the
        ' same whatever folder the program was started from.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function
    'パスとファイル名の結合
    Public Function pAdd_PathFile(ByVal strPath As String, ByVal strFile As String) As String
        ' If strFile is itself a rooted path, Path.Combine returns it and drops strPath; otherwise
        ' ("C:\data", "a.ini") gives "C:\data\a.ini".
        Return System.IO.Path.Combine(strPath, strFile)
    End Function
    Public Function pAdd_PathFileNet(ByVal strPath As String, ByVal strFile As String) As String
        Return pAdd_PathFile(strPath, strFile)
    End Function
    'プログラムの設定フォルダ（なければ作成）
    Public Function pGetPath2NasubyAppSettingExeRoute() As String
        ' Per-user ApplicationData folder plus the executable's name without extension;
        ' pCreateFolder's result is not checked, so the path is returned even when the folder
        ' could not be made.
        Dim strPath As String = pAdd_PathFile(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), pGetApp2RouteExecuteName())
        Call pCreateFolder(strPath)
        Return strPath
    End Function
    'プログラムの実行ファイル名（拡張子なし）
    Public Function pGetApp2RouteExecuteName() As String
        Return System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    End Function
    'デスクトップ（なければ作成）
    Public Function pGetPath2DeskTop() As String
        Dim strPath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Call pCreateFolder(strPath)
        Return strPath
    End Function
    'パス付ファイル名からファイル名
    Public Function pGetFilePathName2FileNameNet(ByVal strPathFile As String) As String
        Return System.IO.Path.GetFileName(strPathFile)
    End Function
    'ファイルの存在チェック
    Public Function pChk_File(ByVal strFile As String) As eRetCode
        ' File.Exists gives false instead of throwing for a directory, an empty or invalid path,
        ' or a file the user may not see, so all of these return failed.
        Return If(System.IO.File.Exists(strFile), eRetCode.ok, eRetCode.failed)
    End Function
    'フォルダの作成
    Public Function pCreateFolder(ByVal strPath As String) As eRetCode
        Try
            ' Creates every missing parent folder too; a folder that already exists is not an
            ' error and returns ok.
            System.IO.Directory.CreateDirectory(strPath)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function
    'ファイルの移動
    Public Function pFileMove(ByVal strFrom As String, ByVal strTo As String) As eRetCode
        Try
            ' File.Move throws if strTo already exists or strFrom is missing; any such error
            ' becomes failed with no message.
            System.IO.File.Move(strFrom, strTo)
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function
    'ファイルの削除
    Public Function pFileDelete(ByVal strFile As String, Optional ByRef rMsg As String = "") As eRetCode
        Try
            ' File.Delete does not throw for a file that is already gone, so that case returns ok;
            ' rMsg is written only on failure.
            System.IO.File.Delete(strFile)
            Return eRetCode.ok
        Catch ex As Exception
            rMsg = ex.Message
            Return eRetCode.failed
        End Try
    End Function
#End Region

#Region "値"
    '数値に変換（数値でなければ0）
    Public Function pIn2Number(ByVal objIn As Object) As Double
        ' Nothing, DBNull, empty text and non-numeric text all give 0, so a 0 result cannot tell a
        ' real zero from bad input.
        If IsNumeric(objIn) Then
            Return CDbl(objIn)
        End If
        Return 0
    End Function
    '文字列に変換（Null・DBNullはstrNull）
    Public Function pIn2String(ByVal objIn As Object, ByVal bolTrim As Boolean, ByVal strNull As String, ByVal bolSqlQuote As Boolean) As String
        ' Nothing and DBNull take strNull, which then goes through the same trim and quoting as
        ' any other value.
        Dim strOut As String = strNull
        If objIn IsNot Nothing AndAlso Not IsDBNull(objIn) Then
            strOut = objIn.ToString
        End If
        If bolTrim Then strOut = strOut.Trim
        ' Doubles each single quote so the text can sit inside a SQL string literal: it's becomes
        ' it''s.
        If bolSqlQuote Then strOut = strOut.Replace("'", "''")
        Return strOut
    End Function
#End Region

#Region "システム"
    'プログラムのバージョン（bolFull:リビジョンまで）
    Public Function pGetAppVersion(ByVal bolFull As Boolean) As String
        Dim objVer As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Return If(bolFull, objVer.ToString, objVer.ToString(3))
    End Function
    Public Function pGetComputerName() As String
        Return Environment.MachineName
    End Function
    Public Function pGetUserName() As String
        Return Environment.UserName
    End Function
    'フォルダ選択ダイアログ（キャンセルは空文字）
    Public Function pOpenFolderDialog(ByVal strDescription As String, ByVal strSelectedPath As String, ByVal bolShowNewFolderButton As Boolean) As String
        ' The Using block disposes the dialog; the chosen path is read before that, and Cancel or
        ' closing the dialog falls through to the empty string.
        Using objDialog As New FolderBrowserDialog
            objDialog.Description = strDescription
            objDialog.SelectedPath = strSelectedPath
            objDialog.ShowNewFolderButton = bolShowNewFolderButton
            If objDialog.ShowDialog() = DialogResult.OK Then
                Return objDialog.SelectedPath
            End If
        End Using
        Return ""
    End Function
    'エクスプローラーで開く
    Public Sub pOpenExplorer(ByVal strPath As String)
        ' The path is wrapped in double quotes so a folder name with spaces reaches Explorer as
        ' one argument.
        Process.Start("explorer.exe", """" & strPath & """")
    End Sub
    'データベース（Access）への接続
    Public Function pOLEDBConnectDB(ByVal strDBFile As String, ByRef rConn As System.Data.OleDb.OleDbConnection,
                                    ByVal strUser As String, ByVal strPassword As String,
                                    ByVal bolReadOnly As Boolean, ByVal strDBPassword As String) As eRetCode
        Dim strConn As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDBFile & ";"
        Try
            ' rConn is assigned before Open, so when opening fails the caller still gets the
            ' unopened connection along with failed.
            rConn = New System.Data.OleDb.OleDbConnection(strConn)
            rConn.Open()
            Return eRetCode.ok
        Catch ex As Exception
            Return eRetCode.failed
        End Try
    End Function
#End Region
End Module
