' Stand-in for ComponentOne's C1.C1Excel, a commercial library that no registry here serves. It has
' only the members that ConvertExcelForm calls and hands the reading and writing of the .xlsx
' workbook to NPOI.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace C1.C1Excel
    ''' <summary>
    ''' Every sheet, cell and style object wraps the one NPOI XSSFWorkbook held by C1XLBook, and
    ''' edits go straight into that workbook until Save writes it out as .xlsx. Unlike C1Excel,
    ''' whose line-style enum has many members, this stub defines only Thin.
    ''' </summary>
    Public Enum XLLineStyleEnum
        Thin = 1
    End Enum

    Public Class C1XLBook
        Implements IDisposable

        Friend Workbook As XSSFWorkbook = New XSSFWorkbook()
        Private ReadOnly _sheets As New List(Of XLSheet)

        Public ReadOnly Property Sheets As IEnumerable(Of XLSheet)
            Get
                Return _sheets
            End Get
        End Property

        ''' <summary>Reads every sheet of the workbook into memory; the file is not kept open.</summary>
        Public Sub Load(ByVal fileName As String, ByVal fillSheets As Boolean)
            ' fillSheets is ignored here, so every sheet's cells are always read in, whereas
            ' C1Excel loads only the sheet names and count when it is False.
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Workbook = New XSSFWorkbook(stream)
            End Using
            _sheets.Clear()
            For i As Integer = 0 To Workbook.NumberOfSheets - 1
                _sheets.Add(New XLSheet(Me, Workbook.GetSheetAt(i)))
            Next
        End Sub

        Public Sub Save(ByVal fileName As String)
            Using stream As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Workbook.Write(stream, True)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Workbook.Close()
        End Sub
    End Class

    Public Class XLSheet
        Private ReadOnly _book As C1XLBook
        Friend ReadOnly Sheet As ISheet

        Friend Sub New(ByVal book As C1XLBook, ByVal sheet As ISheet)
            _book = book
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.SheetName
            End Get
        End Property

        ''' <summary>
        ''' The book already holds this sheet as read from the file, with the edits made since; a
        ''' further Load keeps them.
        ''' </summary>
        Public Sub Load(ByVal fileName As String, ByVal fillSheet As Boolean)
        End Sub

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As XLCell
            Get
                Return New XLCell(_book, Sheet, row, col)
            End Get
        End Property
    End Class

    Public Class XLCell
        Private ReadOnly _book As C1XLBook
        Private ReadOnly _sheet As ISheet
        Private ReadOnly _row As Integer
        Private ReadOnly _col As Integer

        Friend Sub New(ByVal book As C1XLBook, ByVal sheet As ISheet, ByVal row As Integer, ByVal col As Integer)
            _book = book
            _sheet = sheet
            _row = row
            _col = col
        End Sub

        ''' <summary>The cell, or Nothing when it was never written.</summary>
        Private Function Find() As ICell
            Dim r As IRow = _sheet.GetRow(_row)
            If r Is Nothing Then Return Nothing
            Return r.GetCell(_col)
        End Function

        Private Function Create() As ICell
            Dim r As IRow = If(_sheet.GetRow(_row), _sheet.CreateRow(_row))
            Return If(r.GetCell(_col), r.CreateCell(_col))
        End Function

        ''' <summary>Nothing for an empty cell, else its text, number or truth value.</summary>
        Public Property Value As Object
            Get
                Dim c As ICell = Find()
                If c Is Nothing Then Return Nothing
                Dim kind As CellType = If(c.CellType = CellType.Formula, c.CachedFormulaResultType, c.CellType)
                Select Case kind
                    Case CellType.String
                        Return c.StringCellValue
                    Case CellType.Numeric
                        Return c.NumericCellValue
                    Case CellType.Boolean
                        Return c.BooleanCellValue
                    Case Else
                        Return Nothing
                End Select
            End Get
            Set(ByVal value As Object)
                If value Is Nothing Then
                    Create().SetBlank()
                ElseIf TypeOf value Is String Then
                    Dim c As ICell = Create()
                    c.SetBlank()
                    c.SetCellValue(CStr(value))
                Else
                    Create().SetCellValue(CDbl(value))
                End If
            End Set
        End Property

        ''' <summary>The cell's text as Excel shows it, or Nothing for an empty cell.</summary>
        Public ReadOnly Property Text As String
            Get
                If Value Is Nothing Then Return Nothing
                Return New DataFormatter().FormatCellValue(Find())
            End Get
        End Property

        Public Property Style As XLStyle
            Get
                Dim c As ICell = Find()
                Return New XLStyle(DirectCast(If(c Is Nothing, _book.Workbook.GetCellStyleAt(0), c.CellStyle), XSSFCellStyle))
            End Get
            Set(ByVal value As XLStyle)
                Create().CellStyle = value.CellStyle
            End Set
        End Property
    End Class

    Public Class XLStyle
        Friend ReadOnly CellStyle As XSSFCellStyle

        Public Sub New(ByVal book As C1XLBook)
            CellStyle = DirectCast(book.Workbook.CreateCellStyle(), XSSFCellStyle)
        End Sub

        Friend Sub New(ByVal style As XSSFCellStyle)
            CellStyle = style
        End Sub

        ''' <summary>The solid fill's colour; a cell with no fill shows white.</summary>
        Public Property BackColor As Color
            Get
                Dim fill As XSSFColor = CellStyle.FillForegroundXSSFColor
                If CellStyle.FillPattern <> FillPattern.SolidForeground OrElse fill Is Nothing OrElse fill.RGB Is Nothing Then Return Color.White
                Dim rgb As Byte() = fill.RGB
                Dim c As Color = Color.FromArgb(rgb(0), rgb(1), rgb(2))
                Return If(c.ToArgb() = Color.White.ToArgb(), Color.White, c)
            End Get
            Set(ByVal value As Color)
                CellStyle.SetFillForegroundColor(New XSSFColor(New Byte() {value.R, value.G, value.B}))
                CellStyle.FillPattern = FillPattern.SolidForeground
            End Set
        End Property

        Public Sub SetBorderStyle(ByVal lineStyle As XLLineStyleEnum)
            ' lineStyle is ignored here, so all four sides always get a thin line, whereas C1Excel
            ' applies the style passed.
            CellStyle.BorderTop = BorderStyle.Thin
            CellStyle.BorderBottom = BorderStyle.Thin
            CellStyle.BorderLeft = BorderStyle.Thin
            CellStyle.BorderRight = BorderStyle.Thin
        End Sub
    End Class
End Namespace
