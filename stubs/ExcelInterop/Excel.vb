' Stand-in for the Excel interop assembly: Excel (COM) is not on this machine. Workbooks are kept
' in memory; when the application is made visible, each workbook's first sheet is written out as
' CSV to <temp>/excel-standin/BookN.csv, N counting the workbooks of this process.

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlRangeAutoFormat
        xlRangeAutoFormatSimple = -4154
    End Enum

    Public Class Application

        Private ReadOnly _workbooks As New Workbooks()
        Private _visible As Boolean

        Public Property ScreenUpdating() As Boolean = True

        Public ReadOnly Property Workbooks() As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Public ReadOnly Property ActiveSheet() As Object
            Get
                ' The active sheet is always the first sheet of the workbook added last in this
                ' stub. Excel follows whichever workbook and sheet were activated.
                Return _workbooks.Last.Worksheets(1)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal cell As String) As Range
            Get
                Return CType(ActiveSheet, Worksheet).Range(cell)
            End Get
        End Property

        Public Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                ' Setting this to True writes each workbook's first sheet as CSV, and does so
                ' again on every later set to True. Excel only shows its window.
                If value Then
                    For Each book As Workbook In _workbooks.Items
                        book.WriteCsv()
                    Next
                End If
            End Set
        End Property

    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks

        Friend ReadOnly Items As New List(Of Workbook)
        Private Shared _booksMade As Integer

        Public Function Add() As Workbook
            _booksMade += 1
            Items.Add(New Workbook("Book" & _booksMade))
            Return Items(Items.Count - 1)
        End Function

        Friend ReadOnly Property Last() As Workbook
            Get
                Return Items(Items.Count - 1)
            End Get
        End Property

    End Class

    Public Class Workbook

        Private ReadOnly _name As String
        Private ReadOnly _sheet As New Worksheet()

        Friend Sub New(ByVal name As String)
            _name = name
        End Sub

        Public ReadOnly Property Worksheets(ByVal index As Integer) As Object
            Get
                ' Only index 1 exists in this stub. Excel also takes further sheet indexes and
                ' sheet names.
                If index <> 1 Then Throw New IndexOutOfRangeException()
                Return _sheet
            End Get
        End Property

        Friend Sub WriteCsv()
            Dim folder As String = Path.Combine(Path.GetTempPath(), "excel-standin")
            Directory.CreateDirectory(folder)
            File.WriteAllLines(Path.Combine(folder, _name & ".csv"), _sheet.CsvLines())
        End Sub

    End Class

    Public Class Worksheet

        Friend ReadOnly Cells As New Dictionary(Of String, Object)
        Friend LastRow As Integer
        Friend LastColumn As Integer

        Public Property Name() As String = "Sheet1"

        ''' <summary>
        ''' A cell address such as "A1" or "AB12": column letters, then the row number.
        ''' </summary>
        Public ReadOnly Property Range(ByVal cell As String) As Range
            Get
                Dim letters As Integer = 0
                Dim column As Integer = 0
                While letters < cell.Length AndAlso Char.IsLetter(cell(letters))
                    ' Lower-case column letters throw here, while Excel accepts "a1". An address
                    ' with a colon, such as "A1:B2", also throws here, because only single cells
                    ' are parsed.
                    If cell(letters) < "A"c OrElse cell(letters) > "Z"c Then Throw New ArgumentException("Exception from HRESULT: 0x800A03EC")
                    column = column * 26 + AscW(cell(letters)) - 64
                    letters += 1
                End While
                Dim row As Integer
                If letters = 0 OrElse Not Integer.TryParse(cell.Substring(letters), row) OrElse row < 1 Then
                    Throw New ArgumentException("Exception from HRESULT: 0x800A03EC")
                End If
                Return New Range(Me, row, column, 1, 1)
            End Get
        End Property

        Friend Function CsvLines() As IEnumerable(Of String)
            Dim lines As New List(Of String)
            For row As Integer = 1 To LastRow
                Dim fields As New List(Of String)
                For column As Integer = 1 To LastColumn
                    Dim value As Object = Nothing
                    Cells.TryGetValue(row & "," & column, value)
                    Dim text As String = If(value Is Nothing OrElse TypeOf value Is DBNull, "", Convert.ToString(value))
                    If text.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then
                        text = """" & text.Replace("""", """""") & """"
                    End If
                    fields.Add(text)
                Next
                lines.Add(String.Join(",", fields))
            Next
            Return lines
        End Function

    End Class

    Public Class Range

        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _row, _column, _rows, _columns As Integer
        Private ReadOnly _font As New Font()

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer, ByVal rows As Integer, ByVal columns As Integer)
            _sheet = sheet
            _row = row
            _column = column
            _rows = rows
            _columns = columns
        End Sub

        Public ReadOnly Property Font() As Font
            Get
                Return _font
            End Get
        End Property

        ''' <summary>
        ''' Reads the top left cell. An array fills the range cell by cell; any other value goes
        ''' into every cell of the range.
        ''' </summary>
        Public Property Value() As Object
            Get
                ' The getter reads only the top-left cell, even for a larger range. Excel returns
                ' a two-dimensional array in that case.
                Dim cellValue As Object = Nothing
                _sheet.Cells.TryGetValue(_row & "," & _column, cellValue)
                Return cellValue
            End Get
            Set(ByVal newValue As Object)
                Dim values As Array = TryCast(newValue, Array)
                Dim n As Integer = 0
                For r As Integer = _row To _row + _rows - 1
                    For c As Integer = _column To _column + _columns - 1
                        If values Is Nothing Then
                            SetCell(r, c, newValue)
                        ElseIf n < values.Length Then
                            SetCell(r, c, values.GetValue(n))
                        End If
                        n += 1
                    Next
                Next
            End Set
        End Property

        Public Function Offset(Optional ByVal RowOffset As Integer = 0, Optional ByVal ColumnOffset As Integer = 0) As Range
            Return New Range(_sheet, _row + RowOffset, _column + ColumnOffset, _rows, _columns)
        End Function

        Public Function Resize(Optional ByVal RowSize As Integer = 1, Optional ByVal ColumnSize As Integer = 1) As Range
            Return New Range(_sheet, _row, _column, RowSize, ColumnSize)
        End Function

        ''' <summary>
        ''' Filters and formats only change how Excel shows the cells, not what the CSV holds.
        ''' </summary>
        Public Function AutoFilter() As Object
            Return True
        End Function

        Public Function AutoFormat(ByVal Format As XlRangeAutoFormat) As Object
            Return True
        End Function

        Private Sub SetCell(ByVal row As Integer, ByVal column As Integer, ByVal cellValue As Object)
            _sheet.Cells(row & "," & column) = cellValue
            _sheet.LastRow = Math.Max(_sheet.LastRow, row)
            _sheet.LastColumn = Math.Max(_sheet.LastColumn, column)
        End Sub

    End Class

    Public Class Font

        Public Property Bold() As Object = False

    End Class

End Namespace
