' Exports a data grid either to a PDF table written with iTextSharp or to Excel through the
' supplied GenerarInforme, then closes the window. The caller must assign grid, f_ini, f_fin,
' informe and the two filter strings before either button is clicked. The PDF path builds a header
' row from the grid's column headers, copies the grid into a DataTable via GetDataTable, and then
' emits one cell per value. Grid columns 0 to 2 never reach the PDF.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO


Public Class VentanaExportar


    ''' <summary>
    ''' Source of the PDF export, read from column index 3 onwards for both headers and rows.
    ''' </summary>
    Public grid As DataGridView
    ''' <summary>
    ''' f_ini and f_fin only appear in the PDF title, joined as "(f_ini - f_fin)".
    ''' </summary>
    Public f_ini As String
    Public f_fin As String
    ''' <summary>
    ''' Report and filters of the Excel export (GenerarInforme.exportarTablaResumen).
    ''' </summary>
    Public informe As GenerarInforme
    Public filtros1 As String
    Public filtros2 As String


    Private Sub pdf_export_Click(sender As Object, e As EventArgs) Handles pdf_export.Click

        ExportDataToPDFTable()
        Me.Close()
    End Sub


    Private Sub excel_export_Click(sender As Object, e As EventArgs) Handles excel_export.Click

        informe.exportarTablaResumen(filtros1, filtros2)
        Me.Close()
    End Sub

    Private Function GetDataTable() As DataTable

        Dim datatable As DataTable = New DataTable("MyDataTable")
        Dim datarow As DataRow

        'Build the DataTable
        For i As Integer = 3 To grid.Columns.Count - 1

            ' Columns are keyed by header text, so two grid columns with the same header make
            ' Columns.Add throw DuplicateNameException.
            Dim datacolumn As DataColumn = New DataColumn(grid.Columns.Item(i).HeaderText, GetType(String))
            datatable.Columns.Add(datacolumn)
        Next

        'Add rows to the DataTable
        For j As Integer = 0 To grid.Rows.Count - 1

            datarow = datatable.NewRow()

            For i As Integer = 3 To grid.Columns.Count - 1

                ' Each copied cell needs a non-Nothing Value, because ToString is called on it
                ' directly.
                datarow(grid.Columns.Item(i).HeaderText) = grid.Rows.Item(j).Cells(i).Value.ToString()
            Next
            datatable.Rows.Add(datarow)
        Next

        datatable.AcceptChanges()
        Return datatable
    End Function

    Private Sub ExportDataToPDFTable()

        Dim doc As Paragraph = New Paragraph()
        ' Rotated A4 is 842 points wide, so with 5-point margins the 800-point table below fits in
        ' the 832 points available.
        Dim pdoc As iTextSharp.text.Document = New iTextSharp.text.Document(PageSize.A4.Rotate(), 5, 5, 5, 5)
        Dim docName As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "ejemplo.pdf")
        ' Closing the document does not close this stream, so it is closed after it.
        Dim fichero As New IO.FileStream(docName, FileMode.Create)
        Dim pw As PdfWriter = PdfWriter.GetInstance(pdoc, fichero)

        pdoc.Open()
        ''''''''''''''''''''''''''Define font''''''''''''''''

        Dim font As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 12, iTextSharp.text.Font.BOLD Or iTextSharp.text.Font.ITALIC Or iTextSharp.text.Font.UNDERLINE, BaseColor.LightGray)
        Dim font2 As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 7, iTextSharp.text.Font.BOLD, BaseColor.BLACK) '' for table Header
        Dim font21 As iTextSharp.text.Font = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 6, iTextSharp.text.Font.NORMAL, BaseColor.BLACK) '' for table Cell


        pdoc.Add(New Phrase(New Chunk("Resumen Picajes (" & f_ini & " - " & f_fin & ")", font)))

        ' There is one PDF column per grid column from index 3, so a 30-column grid gives 27 PDF
        ' columns, matching the largeWidths length (upper bound Count-4).
        Dim pdfTable As PdfPTable = New PdfPTable(grid.Columns.Count - 3)

        pdfTable.TotalWidth = 800.0F
        pdfTable.LockedWidth = True
        'fix the absolute width of the table
        Dim largeWidths As Single() = New Single(grid.Columns.Count - 4) {}

        pdfTable.HorizontalAlignment = Element.ALIGN_CENTER
        pdfTable.SpacingBefore = 2.0F
        Dim pdfCell As PdfPCell = Nothing

        ' Widths are relative weights that SetWidths scales to the 800-point total. With 30 grid
        ' columns there are four weight-3, five weight-2 and eighteen weight-1 columns, giving a
        ' sum of 40, so a weight-1 column gets 20 points.
        For i As Integer = 3 To grid.Columns.Count - 1
            If i = 4 Or i = 24 Or i = 26 Or i = 28 Then
                largeWidths(i - 3) = 3.0F
            ElseIf i = 3 Or i = 5 Or i = 6 Or i = 27 Or i = 29 Then
                largeWidths(i - 3) = 2.0F
            Else
                largeWidths(i - 3) = 1.0F
            End If


            ' Header cells are added first, so they fill the table's first row before any data.
            pdfCell = New PdfPCell(New Phrase(New Chunk(grid.Columns.Item(i).HeaderText, font2)))
            pdfCell.HorizontalAlignment = Element.ALIGN_CENTER
            pdfTable.AddCell(pdfCell)
        Next

        pdfTable.SetWidths(largeWidths)
        Dim dt As DataTable = GetDataTable()


        If dt IsNot Nothing Then


            For i As Integer = 0 To dt.Rows.Count - 1

                For j As Integer = 0 To dt.Columns.Count - 1
                    Dim currentFont As iTextSharp.text.Font
                    ' The final data row uses the bold header font, setting it apart from the
                    ' other rows.
                    If i = dt.Rows.Count - 1 Then
                        currentFont = font2
                    Else
                        currentFont = font21
                    End If

                    pdfCell = New PdfPCell(New Phrase(dt.Rows(i)(j).ToString, currentFont))
                    ' DataTable column j is grid column j+3, so grid columns 7 through 23 are
                    ' centred and the rest are left-aligned.
                    If j > 3 And j < 21 Then
                        pdfCell.HorizontalAlignment = Element.ALIGN_CENTER
                    Else
                        pdfCell.HorizontalAlignment = Element.ALIGN_LEFT
                    End If

                    pdfTable.AddCell(pdfCell)
                Next
            Next

            pdoc.Add(pdfTable)
        End If
        ' The document is closed before the stream so the PDF content is written out first.
        pdoc.Close()
        fichero.Close()
        MsgBox("PDF Creado correctamente !!!")

    End Sub

End Class
