'**********************************************************************************
'*　モジュール名       :<basCommForm>
'*　モジュール説明     :<フォーム共通の処理>
'**********************************************************************************
Module basCommForm
    ''' <summary>
    ''' フォームの位置・大きさの保存（eSave）／復元（eGet）
    ''' </summary>
    Public Sub pGetSaveFormSetting(ByVal bolGet As eGetSave, ByVal frm As Form,
                                   ByVal bolSize As Boolean, ByVal bolWindowState As Boolean, ByVal bolLocation As Boolean,
                                   ByVal ParamArray bolNotUsed() As Boolean)
        ' One settings file per executable and form Name: Form1 of X.exe uses X_Form1_Form.ini in
        ' the settings folder, so forms sharing a Name share one saved layout.
        Dim strFile As String = pAdd_PathFile(pGetPath2NasubyAppSettingExeRoute(), pGetApp2RouteExecuteName() & "_" & frm.Name & "_Form.ini")
        Dim strKey As String
        Dim intValue As Integer
        Try
            If bolGet = eGetSave.eGet Then
                ' With no saved file the form keeps its designer values.
                If Not System.IO.File.Exists(strFile) Then Exit Sub
                For Each strBuffer As String In System.IO.File.ReadAllLines(strFile)
                    If InStr(strBuffer, ":") = 0 Then Continue For
                    ' The key keeps its colon: "LEFT:120" gives key "LEFT:" and value 120; lines
                    ' without a colon were skipped above, and a non-numeric value becomes 0.
                    strKey = Mid(strBuffer, 1, InStr(strBuffer, ":"))
                    intValue = CInt(pIn2Number(Mid(strBuffer, InStr(strBuffer, ":") + 1)))
                    Select Case strKey
                        Case "LEFT:"
                            ' In a one-line If every statement after Then is conditional;
                            ' StartPosition must be Manual, or the form is re-placed when shown
                            ' and Left/Top are lost.
                            If bolLocation Then frm.StartPosition = FormStartPosition.Manual : frm.Left = intValue
                        Case "TOP:"
                            If bolLocation Then frm.StartPosition = FormStartPosition.Manual : frm.Top = intValue
                        Case "WIDTH:"
                            If bolSize Then frm.Width = intValue
                        Case "HEIGHT:"
                            If bolSize Then frm.Height = intValue
                        Case "STATE:"
                            ' The stored integer is cast back to FormWindowState, so 2 restores
                            ' Maximized.
                            If bolWindowState Then frm.WindowState = CType(intValue, FormWindowState)
                    End Select
                Next
            Else
                Dim objLines As New List(Of String)
                ' The file is rewritten whole, so only the groups selected in this call are saved,
                ' and any other values are dropped from it.
                If bolLocation Then objLines.Add("LEFT:" & frm.Left) : objLines.Add("TOP:" & frm.Top)
                If bolSize Then objLines.Add("WIDTH:" & frm.Width) : objLines.Add("HEIGHT:" & frm.Height)
                If bolWindowState Then objLines.Add("STATE:" & CInt(frm.WindowState))
                System.IO.File.WriteAllLines(strFile, objLines)
            End If
        Catch ex As Exception
            ' Any read, write or conversion error is only printed to debug output; during a
            ' restore, the values applied before the error stay in place.
            Debug.Print(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' 処理中メッセージラベルの表示／非表示
    ''' </summary>
    ''' <param name="intRefresh">表示後に画面を更新する回数</param>
    Public Sub pShowMessageLabel(ByVal frm As Form, ByVal lbl As Label, ByVal bolShow As Boolean, ByVal strMsg As String, ByVal intRefresh As Integer)
        lbl.Text = strMsg
        lbl.Visible = bolShow
        If bolShow Then
            ' Centres the label in the client area with integer division: a client width of 800
            ' and a label width of 201 give Left 299.
            lbl.Left = (frm.ClientSize.Width - lbl.Width) \ 2
            lbl.Top = (frm.ClientSize.Height - lbl.Height) \ 2
            lbl.BringToFront()
        End If
        ' Refresh plus DoEvents lets the label paint while the caller runs long work on the UI
        ' thread; with intRefresh 0, the repaint waits for the message loop.
        For i As Integer = 1 To intRefresh
            frm.Refresh()
            Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' コマンドボタンの使用可／不可
    ''' </summary>
    ''' <param name="bolTextBox">テキストボックスも対象にする</param>
    ''' <param name="bolExceptClose">閉じるボタンは対象外にする</param>
    Public Sub pEnabledCommandBoutton(ByVal objParent As Control, ByVal bolEnabled As Boolean, ByVal bolTextBox As Boolean, ByVal bolExceptClose As Boolean)
        For Each objControl As Control In objParent.Controls
            If TypeOf objControl Is Button Then
                ' With bolExceptClose, a button whose name ends in "close" in any letter case,
                ' such as btnClose, keeps its state.
                If Not (bolExceptClose AndAlso objControl.Name.ToLower.EndsWith("close")) Then
                    objControl.Enabled = bolEnabled
                End If
            ElseIf TypeOf objControl Is TextBox Then
                If bolTextBox Then objControl.Enabled = bolEnabled
            ElseIf objControl.HasChildren Then
                ' Only controls that are neither buttons nor text boxes are searched for children,
                ' so buttons inside panels and group boxes are reached through recursion.
                Call pEnabledCommandBoutton(objControl, bolEnabled, bolTextBox, bolExceptClose)
            End If
        Next
    End Sub
    ''' <summary>
    ''' DataGridViewの列・行の自動調整
    ''' </summary>
    Public Sub pDataGridViewAutoFit(ByVal objGrid As DataGridView, ByVal bolAutoFit As Boolean)
        ' AllCells measures the content of every cell, including column headers; None stops
        ' automatic sizing and leaves the current sizes.
        objGrid.AutoSizeColumnsMode = If(bolAutoFit, DataGridViewAutoSizeColumnsMode.AllCells, DataGridViewAutoSizeColumnsMode.None)
        objGrid.AutoSizeRowsMode = If(bolAutoFit, DataGridViewAutoSizeRowsMode.AllCells, DataGridViewAutoSizeRowsMode.None)
    End Sub
End Module
