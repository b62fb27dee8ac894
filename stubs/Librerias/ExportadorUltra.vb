' Stand-in for the MandarGridAExcel library: the grid export that the form calls, written with
' ClosedXML.
Imports System.IO
Imports ClosedXML.Excel

Namespace MandarGridAExcel
    Public Class ExportadorUltra
        ''' <summary>
        ''' Writes the title in the first row, the visible columns' headers in the second, then the rows
        ''' as the grid shows them, to "titulo.xlsx" in the user's Documents folder (characters a file
        ''' name can't hold become "_").
        ''' </summary>
        Public Shared Sub ExportarDatosExcelUltra(grid As DataGridView, titulo As String)
            Dim columnas = grid.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList()
            Using libro As New XLWorkbook()
                Dim hoja = libro.Worksheets.Add("Datos")
                hoja.Cell(1, 1).SetValue(titulo)
                For j = 0 To columnas.Count - 1
                    hoja.Cell(2, j + 1).SetValue(columnas(j).HeaderText)
                    For i = 0 To grid.Rows.Count - 1
                        hoja.Cell(i + 3, j + 1).SetValue(CStr(grid.Rows(i).Cells(columnas(j).Index).FormattedValue))
                    Next
                Next
                Dim nombre = String.Concat(titulo.Select(Function(c) If(Path.GetInvalidFileNameChars().Contains(c), "_"c, c)))
                Dim ruta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), nombre & ".xlsx")
                libro.SaveAs(ruta)
            End Using
        End Sub
    End Class
End Namespace
