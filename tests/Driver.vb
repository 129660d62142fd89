'Test helpers: a fresh machine for the program, its start as the program makes it, and
'answers to the message boxes and dialogs that it shows.

Friend Module Driver
    Friend ReadOnly AppPath As String = basComm.pGetAppPath()
    Friend ReadOnly SettingPath As String = basComm.pGetPath2NasubyAppSettingExeRoute()
    Friend ReadOnly DeskTop As String = basComm.pGetPath2DeskTop()
    Friend ReadOnly MdbFile As String = IO.Path.Combine(AppPath, "mdb", "zaldeTro.MDB")
    Friend ReadOnly Work As String = IO.Path.Combine(IO.Path.GetTempPath(), "zaldeTro.Tests")

    'zaldeTro.MDB beside the program as the build makes it (none with bolDatabase False), no saved settings, no workbooks
    Friend Sub NewMachine(Optional bolDatabase As Boolean = True)
        For Each strDir In {IO.Path.Combine(AppPath, "mdb"), SettingPath, DeskTop, Work}
            If IO.Directory.Exists(strDir) Then IO.Directory.Delete(strDir, True)
            IO.Directory.CreateDirectory(strDir)
        Next
        IO.Directory.Delete(IO.Path.Combine(AppPath, "mdb"))
        Dim strMdb As String = IO.Path.Combine(AppPath, "zaldeTro.MDB")
        IO.File.Delete(strMdb)
        If bolDatabase Then
            Using objConn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & strMdb)
                objConn.Open()
                Using objCmd = objConn.CreateCommand()
                    objCmd.CommandText = IO.File.ReadAllText(IO.Path.Combine(AppPath, "zaldeTro.sql"))
                    objCmd.ExecuteNonQuery()
                End Using
            End Using
        End If
    End Sub

    'the form as My.Application starts it: Load, then Shown connects to the database
    Friend Function Start() As frmDiskPutReports
        Dim f As New frmDiskPutReports
        f.Show()
        For i As Integer = 1 To 20
            Application.DoEvents()
        Next
        Return f
    End Function

    'runs act; each message box or dialog that opens meanwhile is answered with the next button text;
    'onTick runs while waiting. Returns each dialog's message.
    Friend Function Answer(act As Action, strButtons() As String, Optional onTick As Action = Nothing) As List(Of String)
        Dim objTexts As New List(Of String)
        Dim objTimer As New Timer With {.Interval = 20}
        AddHandler objTimer.Tick,
            Sub()
                If onTick IsNot Nothing Then onTick()
                For Each objForm In Application.OpenForms.Cast(Of Form).ToList
                    Dim objMsg = objForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    Dim objOwner = objForm.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If (objMsg Is Nothing AndAlso objOwner Is Nothing) OrElse objForm.DialogResult <> DialogResult.None Then Continue For
                    Dim strButton As String = If(objTexts.Count < strButtons.Length, strButtons(objTexts.Count), "OK")
                    If objMsg IsNot Nothing Then
                        objTexts.Add(CStr(objMsg.GetValue(objForm)))
                    Else
                        'the folder dialog: a path is chosen with OK
                        objTexts.Add("(folder dialog)")
                        If strButton <> "Cancel" Then
                            CType(objOwner.GetValue(objForm), FolderBrowserDialog).SelectedPath = strButton
                            strButton = "OK"
                        End If
                    End If
                    Dim objButtons = objForm.Controls.OfType(Of Button)
                    Call If(objButtons.FirstOrDefault(Function(b) b.Text = strButton), objButtons.First).PerformClick()
                    Exit For
                Next
            End Sub
        objTimer.Start()
        Try
            act()
        Finally
            objTimer.Stop()
        End Try
        Return objTexts
    End Function

    'a value as the tests compare it
    Friend Function Cell(objValue As Object) As String
        If TypeOf objValue Is Date Then Return CDate(objValue).ToString("yyyy\/MM\/dd")
        If TypeOf objValue Is Double Then Return CDbl(objValue).ToString("0.###")
        Return If(IsDBNull(objValue), "", objValue.ToString)
    End Function

    'the rows of a query on the program's database
    Friend Function Rows(strSql As String) As List(Of Object())
        Dim objRows As New List(Of Object())
        Using objConn As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & MdbFile)
            objConn.Open()
            Using objCmd = objConn.CreateCommand()
                objCmd.CommandText = strSql
                Using objRd = objCmd.ExecuteReader()
                    While objRd.Read()
                        Dim objValues(objRd.FieldCount - 1) As Object
                        objRd.GetValues(objValues)
                        objRows.Add(objValues)
                    End While
                End Using
            End Using
        End Using
        Return objRows
    End Function

    'a CSV file in Shift-JIS in the folder, made if missing
    Friend Function WriteCsv(strFolder As String, strName As String, ParamArray strLines() As String) As String
        IO.Directory.CreateDirectory(strFolder)
        IO.File.WriteAllLines(IO.Path.Combine(strFolder, strName), strLines, Text.Encoding.GetEncoding("Shift-JIS"))
        Return strFolder
    End Function

    'imports the folder with the import button; returns the messages shown
    Friend Function Import(f As frmDiskPutReports, strFolder As String) As List(Of String)
        f.TxtFolder.Text = strFolder
        Return Answer(Sub() f.cmdGet.PerformClick(), {"OK", "OK"})
    End Function

    'the log that the Explorer stand-in writes to, through a wrapper put first on PATH
    Friend Function ExplorerLog() As String
        Dim strDir As String = IO.Path.Combine(Work, "bin")
        Dim strLog As String = IO.Path.Combine(Work, "explorer.log")
        IO.Directory.CreateDirectory(strDir)
        IO.File.WriteAllText(IO.Path.Combine(strDir, "explorer.exe"), "#!/bin/sh" & vbLf & "PATH=""${PATH#*:}"" explorer.exe ""$@"" >> """ & strLog & """" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(strDir, "explorer.exe")).WaitForExit()
        Dim strPath As String = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", strDir & ":" & strPath.Replace(strDir & ":", ""))
        Return strLog
    End Function

    'what the Explorer stand-in printed, once it has
    Friend Function WaitFor(strLog As String) As String
        For i As Integer = 1 To 100
            If IO.File.Exists(strLog) AndAlso IO.File.ReadAllText(strLog).Length > 0 Then Return IO.File.ReadAllText(strLog)
            Threading.Thread.Sleep(50)
        Next
        Return ""
    End Function
End Module
