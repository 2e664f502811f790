' Stand-in for Microsoft Excel, made by CreateObject("Excel.Application") where Excel can't be had.
' Workbooks.Open reads .xlsx and .xls through ExcelDataReader; Add makes an empty workbook. Only the
' members that Syreza calls late-bound are here; formats, colours and column widths are kept but
' have nothing to show on. What Excel would show on screen is written to stdout, a row a line.

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application

        Private _Visible As Boolean

        Public ReadOnly Property Workbooks As New Workbooks
        Public Property EnableEvents As Boolean = True

        ''' <summary> Showing Excel prints the used cells of each sheet, tab-separated. </summary>
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                ' Unlike Excel, which only shows or hides its window, setting True here prints
                ' every sheet of every open workbook to stdout. Each line starts at column 1, so
                ' empty leading columns give empty tab fields.
                _Visible = value
                If Not value Then Exit Property
                For Each oBook As Workbook In Workbooks.Items
                    For Each oSheet As Worksheet In oBook.Worksheets.Items
                        Console.WriteLine("[Excel] " & oSheet.Name)
                        Dim oUsed As Range = oSheet.UsedRange
                        For iRow As Integer = oUsed.Row To oUsed.Row + oUsed.Rows.Count - 1
                            Dim sCells As New List(Of String)
                            For iCol As Integer = 1 To oUsed.Column + oUsed.Columns.Count - 1
                                sCells.Add(CStr(oSheet.GetCell(iRow, iCol)))
                            Next
                            Console.WriteLine(String.Join(vbTab, sCells))
                        Next
                    Next
                Next
            End Set
        End Property

        ''' <summary>
        ''' This only forgets the open workbooks, whereas Excel ends the application and asks about
        ''' unsaved workbooks unless its alerts are turned off.
        ''' </summary>
        Public Sub Quit()
            Workbooks.Items.Clear()
        End Sub

    End Class

    Public Class Workbooks

        Friend ReadOnly Items As New List(Of Workbook)

        ''' <summary> Excel's argument positions: 1 file, 3 read-only, 5 password, 7 ignore read-only recommended. </summary>
        Public Function Open(Filename As Object, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                             Optional Format As Object = Nothing, Optional Password As Object = Nothing,
                             Optional WriteResPassword As Object = Nothing, Optional IgnoreReadOnlyRecommended As Object = Nothing) As Workbook
            ' The arguments after Filename are ignored here, so a Password or ReadOnly from the
            ' caller has no effect, while Excel applies them.
            Dim oBook As New Workbook
            Using oStream = File.Open(CStr(Filename), FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using oReader = ExcelReaderFactory.CreateReader(oStream)
                    Do
                        Dim oSheet As New Worksheet(oReader.Name)
                        Dim iRow As Integer = 0
                        While oReader.Read()
                            iRow += 1
                            For iCol As Integer = 0 To oReader.FieldCount - 1
                                oSheet.SetCell(iRow, iCol + 1, oReader.GetValue(iCol))
                            Next
                        End While
                        oBook.Worksheets.Items.Add(oSheet)
                    Loop While oReader.NextResult()
                End Using
            End Using
            Items.Add(oBook)
            Return oBook
        End Function

        Public Function Add() As Workbook
            Dim oBook As New Workbook
            oBook.Worksheets.Items.Add(New Worksheet("Sheet1"))
            Items.Add(oBook)
            Return oBook
        End Function

    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Worksheets
    End Class

    Public Class Worksheets
        Friend ReadOnly Items As New List(Of Worksheet)

        ''' <summary>
        ''' Only a 1-based number is taken here, while Excel's Worksheets.Item also accepts a sheet
        ''' name.
        ''' </summary>
        Public Function Item(Index As Integer) As Worksheet
            Return Items(Index - 1)
        End Function
    End Class

    Public Class Worksheet

        Private ReadOnly _Cells As New Dictionary(Of Long, Object)
        Friend Selected As Range
        Public ReadOnly Property Name As String

        Friend Sub New(sName As String)
            Name = sName
            Selected = New Range(Me, 1, 1, 1, 1)
        End Sub

        Friend Function GetCell(iRow As Integer, iCol As Integer) As Object
            Dim oValue As Object = Nothing
            _Cells.TryGetValue(CLng(iRow) << 16 Or iCol, oValue)
            Return oValue
        End Function

        Friend Sub SetCell(iRow As Integer, iCol As Integer, oValue As Object)
            If oValue Is Nothing OrElse TypeOf oValue Is DBNull OrElse (TypeOf oValue Is String AndAlso CStr(oValue) = "") Then
                _Cells.Remove(CLng(iRow) << 16 Or iCol)
            Else
                _Cells(CLng(iRow) << 16 Or iCol) = oValue
            End If
        End Sub

        ''' <summary> Range("A1"), Range("A1", "E3") or Range(Cells(1, 1), Cells(3, 5)). </summary>
        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Dim oFirst As Range = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Address(CStr(Cell1)))
            Dim oLast As Range = If(TypeOf Cell2 Is Range, CType(Cell2, Range), If(TypeOf Cell2 Is String, Address(CStr(Cell2)), oFirst))
            Return New Range(Me, oFirst.Row, oFirst.Column, oLast.Row + oLast.Rows.Count - 1, oLast.Column + oLast.Columns.Count - 1)
        End Function

        ''' <summary> One cell, or the whole sheet when no cell is named. </summary>
        Public Function Cells(Optional RowIndex As Object = Nothing, Optional ColumnIndex As Object = Nothing) As Range
            ' A row given as Long, Double or String falls through to the whole sheet here, while
            ' Excel takes it as a row number.
            If TypeOf RowIndex Is Integer Then Return New Range(Me, CInt(RowIndex), CInt(ColumnIndex), CInt(RowIndex), CInt(ColumnIndex))
            Return New Range(Me, 1, 1, 1048576, 16384)
        End Function

        ''' <summary> From the first to the last cell that holds a value; A1 on an empty sheet. </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If _Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Dim iRows = _Cells.Keys.Select(Function(k) CInt(k >> 16)).ToList()
                Dim iCols = _Cells.Keys.Select(Function(k) CInt(k And &HFFFF)).ToList()
                Return New Range(Me, iRows.Min(), iCols.Min(), iRows.Max(), iCols.Max())
            End Get
        End Property

        ''' <summary> Pastes the clipboard's text at the selected cell: a row a line, a column a tab. </summary>
        Public Sub Paste()
            Dim sLines() As String = System.Windows.Forms.Clipboard.GetText().Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Dim iLastCol As Integer = Selected.Column
            For iLine As Integer = 0 To sLines.Length - 1
                Dim sCells() As String = sLines(iLine).Split(ChrW(9))
                For iCell As Integer = 0 To sCells.Length - 1
                    SetCell(Selected.Row + iLine, Selected.Column + iCell, sCells(iCell))
                Next
                iLastCol = System.Math.Max(iLastCol, Selected.Column + sCells.Length - 1)
            Next
            Selected = New Range(Me, Selected.Row, Selected.Column, Selected.Row + sLines.Length - 1, iLastCol)
        End Sub

        Private Function Address(sAddress As String) As Range
            ' Only a single-cell address such as "A1" or "$B$2" is read here. Excel's Range also
            ' takes "A1:E3" and defined names, which this stub rejects with the error below.
            Dim oMatch = System.Text.RegularExpressions.Regex.Match(sAddress.ToUpperInvariant(), "^\$?([A-Z]+)\$?([0-9]+)$")
            If Not oMatch.Success Then Throw New COMException("Exception from HRESULT: 0x800A03EC")
            Dim iCol As Integer = 0
            For Each sChar As Char In oMatch.Groups(1).Value
                iCol = iCol * 26 + (AscW(sChar) - AscW("A"c) + 1)
            Next
            Dim iRow As Integer = CInt(oMatch.Groups(2).Value)
            Return New Range(Me, iRow, iCol, iRow, iCol)
        End Function

    End Class

    ''' <summary> A block of cells; Rows and Columns give the same block counted by rows or columns. </summary>
    Public Class Range

        Private ReadOnly _Sheet As Worksheet
        Private ReadOnly _Row1, _Col1, _Row2, _Col2 As Integer
        Private ReadOnly _By As Char     ' "C" cells, "R" rows, "L" columns

        Friend Sub New(oSheet As Worksheet, iRow1 As Integer, iCol1 As Integer, iRow2 As Integer, iCol2 As Integer, Optional cBy As Char = "C"c)
            _Sheet = oSheet
            _Row1 = iRow1
            _Col1 = iCol1
            _Row2 = iRow2
            _Col2 = iCol2
            _By = cBy
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _Row1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return _Col1
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(_Sheet, _Row1, _Col1, _Row2, _Col2, "R"c)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(_Sheet, _Row1, _Col1, _Row2, _Col2, "L"c)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If _By = "R"c Then Return _Row2 - _Row1 + 1
                If _By = "L"c Then Return _Col2 - _Col1 + 1
                Return (_Row2 - _Row1 + 1) * (_Col2 - _Col1 + 1)
            End Get
        End Property

        ''' <summary> The n-th row, column or cell, counted from 1. </summary>
        Public Function Item(Index As Integer) As Range
            If _By = "R"c Then Return New Range(_Sheet, _Row1 + Index - 1, _Col1, _Row1 + Index - 1, _Col2)
            If _By = "L"c Then Return New Range(_Sheet, _Row1, _Col1 + Index - 1, _Row2, _Col1 + Index - 1)
            Dim iWidth As Integer = _Col2 - _Col1 + 1
            Return New Range(_Sheet, _Row1 + (Index - 1) \ iWidth, _Col1 + (Index - 1) Mod iWidth, _Row1 + (Index - 1) \ iWidth, _Col1 + (Index - 1) Mod iWidth)
        End Function

        ''' <summary> One cell's value, or for more cells a two-dimensional array that starts at 1. </summary>
        Public Property Value As Object
            Get
                If _Row1 = _Row2 AndAlso _Col1 = _Col2 Then Return _Sheet.GetCell(_Row1, _Col1)
                Dim oValues = Array.CreateInstance(GetType(Object), {_Row2 - _Row1 + 1, _Col2 - _Col1 + 1}, {1, 1})
                For iRow As Integer = _Row1 To _Row2
                    For iCol As Integer = _Col1 To _Col2
                        oValues.SetValue(_Sheet.GetCell(iRow, iCol), iRow - _Row1 + 1, iCol - _Col1 + 1)
                    Next
                Next
                Return oValues
            End Get
            Set(value As Object)
                For iRow As Integer = _Row1 To _Row2
                    For iCol As Integer = _Col1 To _Col2
                        _Sheet.SetCell(iRow, iCol, If(TypeOf value Is Array, CType(value, Array).GetValue(iRow - _Row1 + 1, iCol - _Col1 + 1), value))
                    Next
                Next
            End Set
        End Property

        Public Property NumberFormatLocal As Object
        Public ReadOnly Property Interior As New Interior

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(_Sheet, 1, _Col1, 1048576, _Col2)
            End Get
        End Property

        ''' <summary> Merging and fitting change only how the cells look. </summary>
        Public Sub Merge()
        End Sub

        Public Sub AutoFit()
        End Sub

        Public Sub [Select]()
            _Sheet.Selected = Me
        End Sub

    End Class

    Public Class Interior
        Public Property ColorIndex As Object
    End Class

End Namespace
