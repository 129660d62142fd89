'The database's jobs: connecting, the import, and the two reports' grids.

Public Class DatabaseTests
    ''' <summary>
    ''' Byte counts in the CSV rows are whole multiples of this, so the reports can show plain GB
    ''' figures. For example, 500 * GB appears as 500 in the 容量(GB) column.
    ''' </summary>
    Friend Const GB As Double = 1024.0 * 1024 * 1024

    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test starts from NewMachine: a new
    ''' database, no saved settings, no workbooks and an empty work folder.
    ''' </summary>
    Public Sub New()
        NewMachine()
    End Sub

    'a date of this month (0) or of months before it, as the CSV files write it
    Friend Shared Function Day(intMonthsBack As Integer, intDay As Integer) As String
        ' Counts from the first of the current month. For example, Day(-1, 1) is the first of next
        ' month, and Day(24, 0) is the last day of the month 25 months back. The escaped slash
        ' keeps "/" whatever the culture's date separator is.
        Return New Date(Now.Year, Now.Month, 1).AddMonths(-intMonthsBack).AddDays(intDay - 1).ToString("yyyy\/MM\/dd")
    End Function
    ''' <summary>
    ''' Gives the yyyyMM form that the month report uses for its column headers and the database
    ''' keeps in 年月.
    ''' </summary>
    Friend Shared Function YM(intMonthsBack As Integer) As String
        Return New Date(Now.Year, Now.Month, 1).AddMonths(-intMonthsBack).ToString("yyyyMM")
    End Function

    'PC01's C: (500 GB) and D: (100 GB) over four months; the latest of each month counts
    Friend Shared Function StartWithHistory() As frmDiskPutReports
        ' C has rows in this month (days 1 and 2), last month and three months back. D has one row
        ' this month. No row falls two months back, so that month gets no column.
        Dim f = Start()
        Import(f, WriteCsv(Work, "PC01aldafenDiskSpace_1.csv",
            "PC01," & Day(0, 1) & ",C,NTFS," & 100 * GB & "," & 500 * GB,
            "PC01," & Day(0, 2) & ",C,NTFS," & 90 * GB & "," & 500 * GB,
            "PC01," & Day(1, 15) & ",C,NTFS," & 120 * GB & "," & 500 * GB,
            "PC01," & Day(3, 10) & ",C,NTFS," & 150 * GB & "," & 500 * GB,
            "PC01," & Day(0, 1) & ",D,NTFS," & 10 * GB & "," & 100 * GB))
        Return f
    End Function

    'clicks the Excel button, answers No to opening the workbook; returns the messages and the grid as text
    Friend Shared Function Report(f As frmDiskPutReports, strTitle As String, ByRef rGrid As List(Of String)) As List(Of String)
        f.CmbExcelTitle.Text = strTitle
        Dim strMsgs = Answer(Sub() f.CmdExcel.PerformClick(), {"No"})
        ' The first grid line is the header texts joined with "|". Data lines follow, each cell
        ' passed through Cell, so an empty DBNull cell shows as nothing between bars.
        rGrid = New List(Of String) From {String.Join("|", f.objGrid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))}
        For Each objRow As DataGridViewRow In f.objGrid.Rows
            rGrid.Add(String.Join("|", objRow.Cells.Cast(Of DataGridViewCell).Select(Function(c) Cell(c.Value))))
        Next
        Return strMsgs
    End Function

    <Fact>
    Public Sub FirstStart_MovesTheDatabaseIntoMdbAndConnects()
        Dim f = Start()
        Assert.True(IO.File.Exists(MdbFile))
        ' The database is moved, not copied, so no file stays beside the program.
        Assert.False(IO.File.Exists(IO.Path.Combine(AppPath, "zaldeTro.MDB")))
        Assert.True(f.cmdGet.Enabled)
        f.Close()
        ' On the second start the database is already in mdb, and the connection must still
        ' succeed.
        f = Start()
        Assert.True(f.cmdGet.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub StartWithoutDatabase_CannotProcessAndButtonsStayOff()
        NewMachine(False)
        Dim f = Start()
        Assert.True(f.lblMessage.Visible)
        Assert.Equal("処理できません.", f.lblMessage.Text)
        Assert.False(f.cmdGet.Enabled OrElse f.CmdExcel.Enabled OrElse f.CmdClose.Enabled)
        ' Without a database, no report titles are loaded.
        Assert.Equal(0, f.CmbExcelTitle.Items.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub Import_StoresSixAndFiveFieldRowsOnceAndSkipsHeadersAndOtherFiles()
        Dim f = Start()
        ' A header line is skipped. The drive " D " is stored trimmed as "D".
        WriteCsv(Work, "PC01aldafenDiskSpace_20141020.csv",
                 "コンピュータ名,日付,ドライブ名,タイプ,空き容量,容量",
                 "PC01,2014/10/20,C,NTFS,107374182400,536870912000",
                 "PC01,2014/10/20, D ,NTFS,1073741824,2147483648")
        ' These five-field rows have no computer name, so it is taken from the file name minus its
        ' fixed middle part. The expected name is "PC02_20141121.csv".
        WriteCsv(Work, "PC02aldafenDiskSpace_20141121.csv",
                 "日付,ドライブ名,タイプ,空き容量,容量",
                 "2014/11/21,C,NTFS,2147483648,4294967296",
                 "PC03,2014/11/21,E,FAT32,1,2")
        ' This repeats PC01, C, 2014/10/20 with other sizes. The values stored first stay.
        WriteCsv(Work, "PC01aldafenDiskSpace_20141021.csv", "PC01,2014/10/20,C,NTFS,5,6")
        ' This name lacks the pattern, so PC09 is never stored.
        WriteCsv(Work, "other.csv", "PC09,2014/10/22,C,NTFS,1,2")
        Assert.Empty(Import(f, Work))
        Assert.True(Date.Now.Subtract(CDate(f.lblPrevYMD.Text)).TotalMinutes < 1)
        ' Importing the same folder again adds no rows and shows no message.
        Assert.Empty(Import(f, Work))

        Dim objRows = Rows("SELECT コンピュータ名, 日付, ドライブ名, 年月, タイプ, 空き容量, 容量 FROM 調査履歴 ORDER BY コンピュータ名, ドライブ名")
        Assert.Equal({"PC01|2014/10/20|C|201410|NTFS|107374182400|536870912000",
                      "PC01|2014/10/20|D|201410|NTFS|1073741824|2147483648",
                      "PC02_20141121.csv|2014/11/21|C|201411|NTFS|2147483648|4294967296",
                      "PC03|2014/11/21|E|201411|FAT32|1|2"},
                     objRows.Select(Function(r) String.Join("|", r.Select(AddressOf Cell))))
        f.Close()
    End Sub

    <Fact>
    Public Sub Import_EmptyFolderBoxAndBadDateStopWithMessage()
        Dim f = Start()
        Assert.Equal({"フォルダが未設定です."}, Import(f, ""))
        ' The middle row has month 13. Import stops there with a message naming the routine. C,
        ' before it, stays stored, and E, after it, is never stored.
        WriteCsv(Work, "PC01aldafenDiskSpace_20141020.csv",
                 "PC01,2014/10/20,C,NTFS,1,2", "PC01,2014/13/45,D,NTFS,1,2", "PC01,2014/10/20,E,NTFS,1,2")
        Assert.Contains("SerchDiskInfoToInSertMDB", Assert.Single(Import(f, Work)))
        Assert.Equal("C", Assert.Single(Rows("SELECT ドライブ名 FROM 調査履歴"))(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub MonthReport_LatestFreeGBOfEachMonthAsColumnsInOrder()
        Dim f = StartWithHistory()
        Dim objGrid As List(Of String) = Nothing
        Assert.Equal({"Excel出力をしますか?"}, Report(f, "月別ドライブ別(24か月)", objGrid))
        ' Month columns run oldest to newest. For C, this month's latest row (day 2, 90 GB) wins
        ' over day 1. D has no value three months back or last month, so those cells are empty.
        Assert.Equal({"コンピュータ名|ドライブ名|容量(GB)|" & YM(3) & "|" & YM(1) & "|" & YM(0),
                      "PC01|C|500|150|120|90",
                      "PC01|D|100|||10"}, objGrid)
        f.Close()
    End Sub

    <Fact>
    Public Sub MonthReport_TakesThisMonthAndThe24BeforeIt()
        Dim f = Start()
        ' The rows are dated next month, this month, the first of 24 months back and the last day
        ' of 25 months back.
        Import(f, WriteCsv(Work, "PC01aldafenDiskSpace_1.csv",
            "PC01," & Day(-1, 1) & ",C,NTFS,1,2",
            "PC01," & Day(0, 1) & ",C,NTFS,1,2",
            "PC01," & Day(24, 1) & ",C,NTFS,1,2",
            "PC01," & Day(24, 0) & ",C,NTFS,1,2"))
        Dim objGrid As List(Of String) = Nothing
        Report(f, "月別ドライブ別(24か月)", objGrid)
        ' Only YM(24) and YM(0) appear. The window is this month plus the 24 before it, which
        ' leaves out next month and 25 months back.
        Assert.Equal("コンピュータ名|ドライブ名|容量(GB)|" & YM(24) & "|" & YM(0), objGrid(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub DetailReport_EveryRowWithGBAndRatio()
        Dim f = StartWithHistory()
        Dim objGrid As List(Of String) = Nothing
        Assert.Equal({"Excel出力をしますか?"}, Report(f, "明細(全て)", objGrid))
        ' The header plus the five imported rows.
        Assert.Equal(6, objGrid.Count)
        Assert.Equal("コンピュータ名|日付|年月|ドライブ名|タイプ|空き容量|容量|空き容量(GB)|容量(GB)|使用率(%)", objGrid(0))
        ' Used percentage: (500 - 90) / 500 = 82%.
        Assert.Contains("PC01|" & Day(0, 2) & "|" & YM(0) & "|C|NTFS|" & 90 * GB & "|" & 500 * GB & "|90|500|82", objGrid)
        f.Close()
    End Sub

    <Fact>
    Public Sub SelectedDrivesOnly_LimitsBothReportsOrSaysWhatIsMissing()
        Dim f = StartWithHistory()
        Dim objGrid As List(Of String) = Nothing
        f.ChkPutDrive.Checked = True
        Assert.Equal({"出力ドライブが選択されていません."}, Report(f, "明細(全て)", objGrid))
        ' Index 3 is D, because the list runs A to Z.
        f.LstDrive.SetItemChecked(3, True)
        Report(f, "明細(全て)", objGrid)
        Assert.Equal(2, objGrid.Count)
        Assert.Contains("|D|", objGrid(1))
        Report(f, "月別ドライブ別(24か月)", objGrid)
        ' D has data only this month, so the month report has one month column.
        Assert.Equal({"PC01|D|100|10"}, objGrid.Skip(1))
        f.LstDrive.SetItemChecked(3, False)
        ' Index 5 is F, which has no rows, so both reports stop with the no-data message.
        f.LstDrive.SetItemChecked(5, True)
        Assert.Equal({"データがありませんでした.?"}, Report(f, "明細(全て)", objGrid))
        Assert.Equal({"データがありませんでした.?"}, Report(f, "月別ドライブ別(24か月)", objGrid))
        f.Close()
    End Sub
End Class
