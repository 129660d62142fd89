'The Excel jobs: the two workbooks on the desktop, replacing one, opening it, and the stop button.

Public Class ExcelTests
    Public Sub New()
        NewMachine()
    End Sub

    ''' <summary>
    ''' Export writes diskinfo_&lt;title&gt;.xlsx to the desktop, and this opens it.
    ''' </summary>
    Private Shared Function Book(strTitle As String) As XLWorkbook
        Return New XLWorkbook(IO.Path.Combine(DeskTop, "diskinfo_" & strTitle & ".xlsx"))
    End Function
    ''' <summary>
    ''' Only used cells are joined, so empty month cells drop out of the text.
    ''' </summary>
    Private Shared Function Texts(objRow As IXLRow) As String
        Return String.Join("|", objRow.CellsUsed.Select(Function(c) Cell(c.Value)))
    End Function

    <Fact>
    Public Sub ExportDetail_WritesHeadersRowsFreezeFormatsAndTitleStyle()
        Dim f = DatabaseTests.StartWithHistory()
        Dim objGrid As List(Of String) = Nothing
        DatabaseTests.Report(f, "明細(全て)", objGrid)
        Using objBook = Book("明細(全て)")
            Dim objSheet = objBook.Worksheet("一覧")
            ' The sheet holds the same rows as the grid, in the same order.
            Assert.Equal(objGrid, objSheet.RowsUsed.Select(AddressOf Texts))
            ' Row 1 and the first four columns (name, date, month, drive) stay frozen.
            Assert.Equal({1, 4}, {objSheet.SheetView.SplitRow, objSheet.SheetView.SplitColumn})
            ' Columns F to J: byte counts as integers, GB to three decimals, the ratio to two
            ' decimals, negatives in red.
            Assert.Equal({"#,##0;[Red]-#,##0", "#,##0;[Red]-#,##0", "#,##0.000;[Red]-#,##0.000", "#,##0.000;[Red]-#,##0.000", "0.00;[Red]-0.00"},
                         Enumerable.Range(6, 5).Select(Function(c) objSheet.Cell(2, c).Style.NumberFormat.Format))
            Assert.Equal(XLColor.FromArgb(204, 255, 204), objSheet.Cell("J1").Style.Fill.BackgroundColor)
            Assert.Equal(XLAlignmentHorizontalValues.Center, objSheet.Cell("A1").Style.Alignment.Horizontal)
            ' The filter spans the header and the five data rows.
            Assert.Equal("A1:J6", objSheet.AutoFilter.Range.RangeAddress.ToStringRelative())
            Assert.Equal(XLBorderStyleValues.Thin, objSheet.Cell("J6").Style.Border.BottomBorder)
            ' Borders stop at the last data row.
            Assert.Equal(XLBorderStyleValues.None, objSheet.Cell("J7").Style.Border.BottomBorder)
            Assert.Equal(10, objSheet.Cell("B3").Style.Font.FontSize)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub ExportMonths_WritesMonthColumnsFrozenAtD2()
        Dim f = DatabaseTests.StartWithHistory()
        Dim objGrid As List(Of String) = Nothing
        DatabaseTests.Report(f, "月別ドライブ別(24か月)", objGrid)
        Using objBook = Book("月別ドライブ別(24か月)")
            Dim objSheet = objBook.Worksheet("空き容量推移")
            Assert.Equal("コンピュータ名|ドライブ名|容量(GB)|" & DatabaseTests.YM(3) & "|" & DatabaseTests.YM(1) & "|" & DatabaseTests.YM(0), Texts(objSheet.Row(1)))
            ' Row 3 is D. Its two empty month cells are not used, so only 10 follows the capacity.
            Assert.Equal("PC01|D|100|10", Texts(objSheet.Row(3)))
            ' The first three columns (name, drive, capacity) stay frozen.
            Assert.Equal({1, 3}, {objSheet.SheetView.SplitRow, objSheet.SheetView.SplitColumn})
            Assert.Equal("#,##0.000;[Red]-#,##0.000", objSheet.Cell("D2").Style.NumberFormat.Format)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub Export_ReplacesAWorkbookOfTheSameName()
        ' A file named like the workbook but not one. Export must replace it, not fail on it.
        IO.File.WriteAllText(IO.Path.Combine(DeskTop, "diskinfo_明細(全て).xlsx"), "old")
        Dim f = DatabaseTests.StartWithHistory()
        DatabaseTests.Report(f, "明細(全て)", Nothing)
        Using objBook = Book("明細(全て)")
            Assert.Equal(6, objBook.Worksheet("一覧").RowsUsed.Count)
        End Using
        f.Close()
    End Sub

    <Fact>
    Public Sub AfterSaving_YesHandsTheWorkbookToExplorerAndNoDoesNothing()
        ' Puts an explorer.exe script first on PATH. The script logs the call and passes it on.
        Dim strLog = ExplorerLog()
        Dim f = DatabaseTests.StartWithHistory()
        f.CmbExcelTitle.Text = "明細(全て)"
        Answer(Sub() f.CmdExcel.PerformClick(), {"No"})
        ' Gives a launched process time to write before the log's absence is checked.
        Threading.Thread.Sleep(500)
        Assert.False(IO.File.Exists(strLog))
        Assert.Equal({"Excel出力をしますか?"}, Answer(Sub() f.CmdExcel.PerformClick(), {"Yes"}))
        Assert.Equal("explorer: " & IO.Path.Combine(DeskTop, "diskinfo_明細(全て).xlsx"), WaitFor(strLog).Trim)
        f.Close()
    End Sub

    <Fact>
    Public Sub StopButton_ShownOverTheExcelButton_EndsTheExportEarly()
        Dim f = Start()
        ' 300 rows make the export last long enough to be stopped partway.
        Import(f, WriteCsv(Work, "PC01aldafenDiskSpace_1.csv",
               Enumerable.Range(1, 300).Select(Function(i) "PC01," & New Date(2014, 1, 1).AddDays(i).ToString("yyyy\/MM\/dd") & ",C,NTFS,1,2").ToArray))
        f.CmbExcelTitle.Text = "明細(全て)"
        Dim objPlace As Drawing.Rectangle
        Answer(Sub() f.CmdExcel.PerformClick(), {"No"},
               Sub()
                   ' onTick runs on each timer tick during the export. It records where the stop
                   ' button sits when it first becomes usable, then clicks it.
                   If f.CmdStop.Visible AndAlso f.CmdStop.Enabled Then objPlace = f.CmdStop.Bounds : f.CmdStop.PerformClick()
               End Sub)
        ' The stop button takes the Excel button's place exactly.
        Assert.Equal(f.CmdExcel.Bounds, objPlace)
        Assert.False(f.CmdStop.Visible)
        Using objBook = Book("明細(全て)")
            ' The header plus 300 rows would be 301, so at most 300 means the export ended early,
            ' and at least 2 means it wrote something.
            Assert.InRange(objBook.Worksheet("一覧").RowsUsed.Count, 2, 300)
        End Using
        f.Close()
    End Sub
End Class
