'**********************************************************************************
'* STAND-IN for Microsoft Excel and its interop assembly
'* (Microsoft.Office.Interop.Excel). Excel is a host program this machine lacks and
'* there is no COM, so these classes, compiled into the program, keep the cells in a
'* ClosedXML workbook and SaveAs writes a real .xlsx. Only what the program calls is
'* here. NumberFormatLocal is read as Excel with a Japanese interface reads it.
'**********************************************************************************
Namespace Global.Microsoft.Office.Interop.Excel
    Public Enum XlCalculation
        xlCalculationAutomatic = -4105
        xlCalculationManual = -4135
    End Enum
    Public Enum XlHAlign
        xlHAlignCenter = -4108
    End Enum
    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    Public Class Application
        ''' <summary>
        ''' These four flags are only stored in this stub and change nothing; in Excel they control
        ''' alerts, redrawing, visibility and recalculation.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property Visible As Boolean = False
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Public Property ActiveWorkbook As Workbook
        Public Property Selection As Range
        Public ReadOnly Property Workbooks As Workbooks
        Public ReadOnly Property ActiveWindow As Window

        Public Sub New()
            Workbooks = New Workbooks(Me)
            ActiveWindow = New Window(Me)
        End Sub
        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property
        Public ReadOnly Property Cells As Range
            Get
                Return ActiveSheet.Range("A1:XFD1048576")
            End Get
        End Property
        Public Sub Quit()
            If ActiveWorkbook IsNot Nothing Then ActiveWorkbook.Close()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application
        Friend Sub New(ByVal objApp As Application)
            mApp = objApp
        End Sub
        Public Function Add() As Workbook
            mApp.ActiveWorkbook = New Workbook(mApp)
            Return mApp.ActiveWorkbook
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly mApp As Application
        Private ReadOnly mBook As New ClosedXML.Excel.XLWorkbook
        Public ReadOnly Property ActiveSheet As Worksheet

        Friend Sub New(ByVal objApp As Application)
            mApp = objApp
            ActiveSheet = New Worksheet(objApp, mBook.Worksheets.Add("Sheet1"))
        End Sub
        Public Sub SaveAs(ByVal Filename As String)
            mBook.SaveAs(Filename)
        End Sub
        Public Sub Close()
            mBook.Dispose()
            If mApp.ActiveWorkbook Is Me Then mApp.ActiveWorkbook = Nothing
        End Sub
    End Class

    Public Class Worksheet
        Friend ReadOnly App As Application
        Friend ReadOnly Sheet As ClosedXML.Excel.IXLWorksheet
        Friend Sub New(ByVal objApp As Application, ByVal objSheet As ClosedXML.Excel.IXLWorksheet)
            App = objApp
            Sheet = objSheet
        End Sub
        Public Property Name As String
            Get
                Return Sheet.Name
            End Get
            Set(value As String)
                Sheet.Name = value
            End Set
        End Property
        Public ReadOnly Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Get
                Return New Range(Me, Sheet.Range(RowIndex, ColumnIndex, RowIndex, ColumnIndex))
            End Get
        End Property
        '"A1:C1", or two cells as its corners
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                If TypeOf Cell1 Is Range Then
                    Dim objFirst = CType(Cell1, Range).Cells.FirstCell.Address
                    Dim objLast = CType(If(Cell2, Cell1), Range).Cells.LastCell.Address
                    Return New Range(Me, Sheet.Range(objFirst.RowNumber, objFirst.ColumnNumber, objLast.RowNumber, objLast.ColumnNumber))
                End If
                Return New Range(Me, Sheet.Range(CStr(Cell1)))
            End Get
        End Property
        'a column number, or letters "F:G"
        Public ReadOnly Property Columns(ByVal Index As Object) As Range
            Get
                If TypeOf Index Is String Then Return Range(Index)
                Dim strCol As String = ClosedXML.Excel.XLHelper.GetColumnLetterFromNumber(CInt(Index))
                Return Range(strCol & ":" & strCol)
            End Get
        End Property
        'row numbers "1:1"
        Public ReadOnly Property Rows(ByVal Index As String) As Range
            Get
                Return Range(Index)
            End Get
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Cells As ClosedXML.Excel.IXLRange
        Friend Sub New(ByVal objSheet As Worksheet, ByVal objCells As ClosedXML.Excel.IXLRange)
            Sheet = objSheet
            Cells = objCells
        End Sub
        'one value for every cell, or an array laid along the first row
        Public Property Value As Object
            Get
                ' Gives only the first cell's value even for a larger range, where Excel gives a
                ' two-dimensional array.
                Return Cells.FirstCell.Value
            End Get
            Set(value As Object)
                ' A one-dimensional array fills only the first row in this stub; Excel repeats it
                ' in every row of the range.
                If TypeOf value Is Array Then
                    Dim objValues = CType(value, Array)
                    For k As Integer = 0 To objValues.Length - 1
                        SetCell(Cells.Cell(1, k + 1), objValues.GetValue(k))
                    Next
                Else
                    For Each objCell In Cells.Cells
                        SetCell(objCell, value)
                    Next
                End If
            End Set
        End Property
        Private Shared Sub SetCell(ByVal objCell As ClosedXML.Excel.IXLCell, ByVal objValue As Object)
            If objValue Is Nothing OrElse IsDBNull(objValue) Then
                objCell.Clear()
            Else
                objCell.Value = objValue
            End If
        End Sub
        'whole columns, rows or the sheet are styled as such, not cell by cell
        Private ReadOnly Property Style As ClosedXML.Excel.IXLStyle
            Get
                If Cells.IsEntireSheet Then Return Sheet.Sheet.Style
                If Cells.IsEntireColumn Then Return Sheet.Sheet.Columns(Cells.FirstColumn.ColumnNumber, Cells.LastColumn.ColumnNumber).Style
                If Cells.IsEntireRow Then Return Sheet.Sheet.Rows(Cells.FirstRow.RowNumber, Cells.LastRow.RowNumber).Style
                Return Cells.Style
            End Get
        End Property
        Public Sub [Select]()
            Sheet.App.Selection = Me
        End Sub
        Public ReadOnly Property EntireColumn As Range
            Get
                Return Sheet.Range(Cells.FirstColumn.ColumnLetter & ":" & Cells.LastColumn.ColumnLetter)
            End Get
        End Property
        ''' <summary>
        ''' Always fits columns in this stub, even for a range of whole rows, where Excel fits row
        ''' heights.
        ''' </summary>
        Public Sub AutoFit()
            Sheet.Sheet.Columns(Cells.FirstColumn.ColumnNumber, Cells.LastColumn.ColumnNumber).AdjustToContents()
        End Sub
        Public Property ColumnWidth As Double
            Get
                Return Sheet.Sheet.Column(Cells.FirstColumn.ColumnNumber).Width
            End Get
            Set(value As Double)
                Sheet.Sheet.Columns(Cells.FirstColumn.ColumnNumber, Cells.LastColumn.ColumnNumber).Width = value
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return New Font(Style)
            End Get
        End Property
        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Style)
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Style)
            End Get
        End Property
        Public WriteOnly Property HorizontalAlignment As XlHAlign
            Set(value As XlHAlign)
                ' Alignments other than centre are ignored in this stub; Excel applies them.
                If value = XlHAlign.xlHAlignCenter Then Style.Alignment.Horizontal = ClosedXML.Excel.XLAlignmentHorizontalValues.Center
            End Set
        End Property
        Public WriteOnly Property NumberFormatLocal As String
            Set(value As String)
                'the colour names of a Japanese interface
                Dim strColors = {"黒", "Black", "青", "Blue", "水", "Cyan", "緑", "Green", "紫", "Magenta", "赤", "Red", "白", "White", "黄", "Yellow"}
                For k As Integer = 0 To strColors.Length - 1 Step 2
                    value = value.Replace("[" & strColors(k) & "]", "[" & strColors(k + 1) & "]")
                Next
                Style.NumberFormat.Format = value
            End Set
        End Property
        'as in Excel, a filter on one row takes in the rows of data under it
        Public Sub AutoFilter()
            ' Always turns a filter on, whereas Excel's AutoFilter with no arguments turns an
            ' existing filter off.
            Dim intLast As Integer = If(Cells.RowCount = 1, Sheet.Sheet.LastRowUsed.RowNumber, Cells.LastRow.RowNumber)
            Sheet.Sheet.Range(Cells.FirstRow.RowNumber, Cells.FirstColumn.ColumnNumber, intLast, Cells.LastColumn.ColumnNumber).SetAutoFilter()
        End Sub
    End Class

    Public Class Font
        Private ReadOnly mStyle As ClosedXML.Excel.IXLStyle
        Friend Sub New(ByVal objStyle As ClosedXML.Excel.IXLStyle)
            mStyle = objStyle
        End Sub
        Public WriteOnly Property Size As Double
            Set(value As Double)
                mStyle.Font.FontSize = value
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly mStyle As ClosedXML.Excel.IXLStyle
        Friend Sub New(ByVal objStyle As ClosedXML.Excel.IXLStyle)
            mStyle = objStyle
        End Sub
        'RGB(r, g, b) as Excel takes it: r + g * 256 + b * 65536
        Public WriteOnly Property Color As Integer
            Set(value As Integer)
                mStyle.Fill.BackgroundColor = ClosedXML.Excel.XLColor.FromArgb(value And &HFF, (value >> 8) And &HFF, (value >> 16) And &HFF)
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly mStyle As ClosedXML.Excel.IXLStyle
        Friend Sub New(ByVal objStyle As ClosedXML.Excel.IXLStyle)
            mStyle = objStyle
        End Sub
        'every edge of every cell of the range
        Public WriteOnly Property LineStyle As XlLineStyle
            Set(value As XlLineStyle)
                ' Line styles other than continuous are ignored in this stub, unlike Excel, which
                ' applies them.
                If value = XlLineStyle.xlContinuous Then
                    mStyle.Border.OutsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin
                    mStyle.Border.InsideBorder = ClosedXML.Excel.XLBorderStyleValues.Thin
                End If
            End Set
        End Property
    End Class

    Public Class Window
        Private ReadOnly mApp As Application
        Friend Sub New(ByVal objApp As Application)
            mApp = objApp
        End Sub
        'freezes the rows above and the columns left of the selection's first cell
        Public WriteOnly Property FreezePanes As Boolean
            Set(value As Boolean)
                Dim objCell = mApp.Selection.Cells.FirstCell.Address
                ' False leaves the panes as they are in this stub, while Excel unfreezes them.
                If value Then mApp.Selection.Sheet.Sheet.SheetView.Freeze(objCell.RowNumber - 1, objCell.ColumnNumber - 1)
            End Set
        End Property
    End Class
End Namespace
