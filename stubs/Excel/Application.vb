' Stand-in for Excel.Application, the automation object that Evdavo's reports create with
' CreateObject. There is no Excel and no COM here: this class library carries the ProgId, and
' NPOI reads and writes the .xls workbooks. Only the members that the reports call are here.
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util

<ComVisible(True), ProgId("Excel.Application")>
Public Class Application
    Public Property Visible As Boolean
    Public Property DisplayAlerts As Boolean
    Public Property ActiveWorkbook As Workbook

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return New Workbooks(Me)
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return Me
        End Get
    End Property

    Public Sub Quit()
        ActiveWorkbook = Nothing
    End Sub
End Class

Public Class Workbooks
    Private ReadOnly app As Application

    Friend Sub New(ByVal app As Application)
        Me.app = app
    End Sub

    Public Function Open(ByVal path As String) As Workbook
        Using fs As New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read)
            app.ActiveWorkbook = New Workbook(New HSSFWorkbook(fs))
        End Using
        Return app.ActiveWorkbook
    End Function
End Class

Public Class Workbook
    Friend ReadOnly book As HSSFWorkbook

    Friend Sub New(ByVal book As HSSFWorkbook)
        Me.book = book
    End Sub

    ''' <summary>
    ''' Fails for a sheet the workbook does not have.
    ''' </summary>
    Public Function Sheets(ByVal name As String) As Worksheet
        Dim index As Integer = book.GetSheetIndex(name)
        If index < 0 Then Throw New ArgumentException("No sheet " & name)
        Return New Worksheet(Me, index)
    End Function

    Public Sub SaveAs(ByVal path As String)
        Using fs As New IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write)
            book.Write(fs)
        End Using
    End Sub

    Public Sub Close()
        book.Close()
    End Sub
End Class

Public Class Worksheet
    Private ReadOnly book As HSSFWorkbook
    Private ReadOnly index As Integer

    Friend Sub New(ByVal wb As Workbook, ByVal index As Integer)
        book = wb.book
        Me.index = index
    End Sub

    ''' <summary>
    ''' An address such as A1 or A1:B3, or a defined name: the sheet's own name before one of the
    ''' whole workbook. Fails for a name that neither holds.
    ''' </summary>
    Public Function Range(ByVal address As String) As Range
        Dim names As IList(Of IName) = book.GetNames(address)
        Dim found As IName = names.FirstOrDefault(Function(n) n.SheetIndex = index)
        If found Is Nothing Then found = names.FirstOrDefault(Function(n) n.SheetIndex = -1)
        If found IsNot Nothing Then
            Dim area As New AreaReference(found.RefersToFormula, NPOI.SS.SpreadsheetVersion.EXCEL97)
            Return New Range(book.GetSheet(area.FirstCell.SheetName), area.GetAllReferencedCells())
        End If
        If Not Text.RegularExpressions.Regex.IsMatch(address, "^\$?[A-Z]+\$?[0-9]+(:\$?[A-Z]+\$?[0-9]+)?$") Then
            Throw New ArgumentException("No range " & address)
        End If
        Return New Range(book.GetSheetAt(index), New AreaReference(address, NPOI.SS.SpreadsheetVersion.EXCEL97).GetAllReferencedCells())
    End Function
End Class

''' <summary>
''' Cells of one sheet. For Each gives each cell as a Range of its own.
''' </summary>
Public Class Range
    Implements IEnumerable

    Private ReadOnly sheet As ISheet
    Private ReadOnly cells As CellReference()

    Friend Sub New(ByVal sheet As ISheet, ByVal cells As CellReference())
        Me.sheet = sheet
        Me.cells = cells
    End Sub

    Private Function Cell(ByVal ref As CellReference) As ICell
        Dim row As IRow = If(sheet.GetRow(ref.Row), sheet.CreateRow(ref.Row))
        Return If(row.GetCell(ref.Col), row.CreateCell(ref.Col))
    End Function

    ''' <summary>
    ''' Reads the first cell; writes every cell, numbers as numbers and anything else as text.
    ''' </summary>
    Public Property Value As Object
        Get
            Dim c As ICell = Cell(cells(0))
            If c.CellType = CellType.Numeric Then Return c.NumericCellValue
            Return c.ToString()
        End Get
        Set(ByVal v As Object)
            For Each ref As CellReference In cells
                If TypeOf v Is Double Or TypeOf v Is Integer Then
                    Cell(ref).SetCellValue(CDbl(v))
                Else
                    Cell(ref).SetCellValue(CStr(v))
                End If
            Next
        End Set
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return cells.Select(Function(c) New Range(sheet, {c})).GetEnumerator()
    End Function
End Class
