'The window's jobs: start, close and start again, the folder box, Explorer, the drive checks.

Public Class WindowTests
    Public Sub New()
        NewMachine()
    End Sub

    <Fact>
    Public Sub Start_OpensTitledWithDrivesReportsAndButtonsOn()
        Dim f = Start()
        ' The title is the program name plus the assembly version.
        Assert.Equal("aldafenDiskPutReports ver:" & Reflection.Assembly.GetAssembly(GetType(frmDiskPutReports)).GetName().Version.ToString, f.Text)
        ' Twenty-six items, A to Z, so a drive's index is its letter's offset from A.
        Assert.Equal(Enumerable.Range(0, 26).Select(Function(i) ChrW(65 + i).ToString), f.LstDrive.Items.Cast(Of Object).Select(Function(o) o.ToString))
        Assert.Equal({"月別ドライブ別(24か月)", "明細(全て)"}, f.CmbExcelTitle.Items.Cast(Of String))
        Assert.True(f.cmdGet.Enabled AndAlso f.CmdExcel.Enabled AndAlso f.CmdClose.Enabled)
        Assert.False(f.lblMessage.Visible)
        f.Close()
    End Sub

    <Fact>
    Public Sub CloseAndStartAgain_RestoresFolderReportDateDrivesAndPlace()
        Dim f = Start()
        f.TxtFolder.Text = Work
        f.CmbExcelTitle.Text = "明細(全て)"
        f.lblPrevYMD.Text = "2014/08/20 10:11:12"
        f.ChkPutDrive.Checked = True
        f.LstDrive.SetItemChecked(2, True)
        f.LstDrive.SetItemChecked(25, True)
        f.Location = New Drawing.Point(40, 30)
        ' Closing through the Close button saves the settings read back below.
        f.CmdClose.PerformClick()

        Dim strIni = IO.File.ReadAllLines(IO.Path.Combine(SettingPath, "zaldeTro_frmDiskPutReports.ini"), Text.Encoding.GetEncoding("Shift-JIS"))
        Assert.Contains("FOLDER_NAME:" & Work, strIni)
        Assert.Contains("EXCEL_TITLE:明細(全て)", strIni)
        Assert.Contains("PREV_YMD:2014/08/20 10:11:12", strIni)
        Assert.Contains("CHK_PUTDRIVE:True", strIni)
        Dim strChecks = IO.File.ReadAllLines(IO.Path.Combine(SettingPath, "DriveCheck.lst"))
        Assert.Equal(26, strChecks.Length)
        Assert.Equal({"NO@01:Unchecked", "NO@02:Checked"}, strChecks.Skip(1).Take(2))

        f = Start()
        Assert.Equal(Work, f.TxtFolder.Text)
        Assert.Equal("明細(全て)", f.CmbExcelTitle.Text)
        Assert.Equal("2014/08/20 10:11:12", f.lblPrevYMD.Text)
        Assert.True(f.ChkPutDrive.Checked)
        Assert.Equal({"C", "Z"}, f.LstDrive.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString))
        Assert.Equal(New Drawing.Point(40, 30), f.Location)
        f.Close()
    End Sub

    <Fact>
    Public Sub DriveCheckFile_UncheckedClearsOthersCheckAndABadIndexStopsReading()
        ' Expected result: A is checked from 00, and D from the Indeterminate line. Index 40 is
        ' out of range, so reading stops with a message and 05 (F) is never applied.
        IO.File.WriteAllLines(IO.Path.Combine(SettingPath, "DriveCheck.lst"), {"NO@00:Checked", "NO@01:UNCHECKED", "NO@03:Indeterminate", "NO@40:Checked", "NO@05:Checked"})
        Dim f As frmDiskPutReports = Nothing
        ' Start runs inside Answer because the error box opens during startup.
        Dim strMsgs = Answer(Sub() f = Start(), {"OK"})
        Assert.Contains("GetSaveDriveCheck.Read", Assert.Single(strMsgs))
        Assert.Equal({"A", "D"}, f.LstDrive.CheckedItems.Cast(Of Object).Select(Function(o) o.ToString))
        f.Close()
    End Sub

    <Fact>
    Public Sub ChooseFolder_FillsTheBoxAndCancelLeavesIt()
        Dim f = Start()
        ' Answer puts Work into the dialog's SelectedPath and presses OK.
        Assert.Equal({"(folder dialog)"}, Answer(Sub() f.cmdRef.PerformClick(), {Work}))
        Assert.Equal(Work, f.TxtFolder.Text)
        Answer(Sub() f.cmdRef.PerformClick(), {"Cancel"})
        Assert.Equal(Work, f.TxtFolder.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub DropOnFolderBox_TakesOneFolderAndRefusesFilesAndSeveral()
        Dim f = Start()
        Dim strFile = IO.Path.Combine(Work, "a.csv")
        IO.File.WriteAllText(strFile, "")
        ' Calls the protected OnDragDrop through reflection, so a drop happens without a mouse.
        Dim Drop = Sub(strItems() As String)
                       Dim objData As New DataObject(DataFormats.FileDrop, strItems)
                       Dim objArgs As New DragEventArgs(objData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
                       GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f.TxtFolder, {objArgs})
                   End Sub
        Assert.Empty(Answer(Sub() Drop({Work}), {}))
        Assert.Equal(Work, f.TxtFolder.Text)
        f.TxtFolder.Text = ""
        Assert.Equal({"ファイルは追加できません."}, Answer(Sub() Drop({strFile}), {"OK"}))
        Assert.Equal({"複数のフォルダは追加できません."}, Answer(Sub() Drop({Work, AppPath}), {"OK"}))
        ' Both refused drops leave the box as it was.
        Assert.Equal("", f.TxtFolder.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub OpenFolder_HandsTheFolderToExplorer()
        Dim strLog = ExplorerLog()
        Dim f = Start()
        f.TxtFolder.Text = Work
        f.cmdOpen.PerformClick()
        ' Open hands the folder path to explorer.exe.
        Assert.Equal("explorer: " & Work, WaitFor(strLog).Trim)
        f.Close()
    End Sub

    <Fact>
    Public Sub CheckAllAndUnCheckAll_TickAndClearEveryDrive()
        Dim f = Start()
        f.CmdCheckAll.PerformClick()
        Assert.Equal(26, f.LstDrive.CheckedItems.Count)
        f.CmdUnCheckAll.PerformClick()
        Assert.Equal(0, f.LstDrive.CheckedItems.Count)
        f.Close()
    End Sub

    <Fact>
    Public Sub SleepDoEvents_WaitsInTenMillisecondSlicesAndURLDecodeDecodes()
        Dim objWatch = Stopwatch.StartNew()
        basCommNet4.pSleepDoEvents(0)
        ' A wait of 0 returns almost at once.
        Assert.True(objWatch.ElapsedMilliseconds < 10)
        objWatch.Restart()
        basCommNet4.pSleepDoEvents(25)
        ' 25 ms takes at least 30 ms, which is three 10 ms slices.
        Assert.True(objWatch.ElapsedMilliseconds >= 30)
        ' %3A decodes to ":", %5C to "\", "+" to a space and %2B to "+".
        Assert.Equal("C:\disk info+", basCommNet4.pURLDecode("C%3A%5Cdisk+info%2B"))
    End Sub

    <Fact>
    Public Sub ExcelColumnName_RunsFromAToZThenAA()
        ' Column numbers in base 26 with no zero: 27 is AA, 52 is AZ, 702 (26 × 26 + 26) is ZZ and
        ' 703 is AAA.
        Assert.Equal({"A", "Z", "AA", "AZ", "BA", "ZZ", "AAA"}, {1, 26, 27, 52, 53, 702, 703}.Select(AddressOf basExcel.pGetExcelColNo2ColName))
    End Sub
End Class
