'**********************************************************************************
'*　モジュール名       :<basExcel>
'*　モジュール説明     :<Excel出力の共通処理（選択範囲の書式）>
'**********************************************************************************
Module basExcel
    '選択範囲の背景色（薄い緑）
    Public Sub pDrawBackTitleColorLiteGreen(ByVal objExcel As Microsoft.Office.Interop.Excel.Application)
        ' Acts on whatever is selected, so callers select the range first; RGB packs red +
        ' green*256 + blue*65536.
        objExcel.Selection.Interior.Color = RGB(204, 255, 204)
    End Sub
    '選択範囲のオートフィルタ
    Public Sub pSelectionAutoFilter(ByVal objExcel As Microsoft.Office.Interop.Excel.Application)
        objExcel.Selection.AutoFilter()
    End Sub
    '選択範囲の罫線（各セルの格子）
    Public Sub pDrawBoxLine(ByVal objExcel As Microsoft.Office.Interop.Excel.Application)
        objExcel.Selection.Borders.LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
    End Sub
    '選択範囲のセンタリング
    Public Sub pSelectionCenter(ByVal objExcel As Microsoft.Office.Interop.Excel.Application)
        objExcel.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
    End Sub
    'ウィンドウ枠の固定（strCellの上の行と左の列）
    Public Sub pFreezePanes(ByVal objExcel As Microsoft.Office.Interop.Excel.Application, ByVal objWorksheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal strCell As String)
        ' Selecting strCell moves the selection that FreezePanes uses: "B2" freezes row 1 and
        ' column A.
        objWorksheet.Range(strCell).Select()
        objExcel.ActiveWindow.FreezePanes = True
    End Sub
    '列番号から列名（1:A 26:Z 27:AA）
    Public Function pGetExcelColNo2ColName(ByVal intCol As Integer) As String
        Dim strName As String = ""
        Do While intCol > 0
            ' Letters are built right to left in base 26 with no zero digit: 28 gives "B" then
            ' "A", so "AB"; 0 or less gives "".
            strName = Chr(Asc("A") + (intCol - 1) Mod 26) & strName
            intCol = (intCol - 1) \ 26
        Loop
        Return strName
    End Function
End Module
