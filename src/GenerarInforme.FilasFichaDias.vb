' Writes report blocks into the worksheet "Hoja1" of an Excel workbook from ADO.NET data, each
' block headed by the range fecha_inicio to fecha_fin. insertar_Emp writes a per-employee heading
' and column titles. insertar_dia then fills one data row under those titles. insertarTodo writes
' a whole table at once, advancing the caller's row counter and updating a percentage progress
' display.
Imports System.Data.OleDb
Imports System.Math
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Color = System.Drawing.Color
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class GenerarInforme

    ''' <summary>
    ''' fila is the block's top row and is passed by value, so the caller must track the rows used
    ''' itself. Column titles land at fila + 3, which leaves fila + 2 blank.
    ''' </summary>
    Sub insertar_Emp(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataTable, empleado As String, ByVal fila As Long)
        With oLibro
            .Worksheets("Hoja1").Select()
            .Worksheets("Hoja1").Range("a" & fila & ":d" & fila).Merge
            .Worksheets("Hoja1").Range("a" & fila).Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            .Worksheets("Hoja1").Range("a" & fila).font.size = 12
            .Worksheets("Hoja1").Range("a" & fila + 1 & ":e" & fila + 1).Merge
            .Worksheets("Hoja1").Range("a" & fila + 1).Value = empleado
            .Worksheets("Hoja1").Range("a" & fila + 1).font.bold = True
            .Worksheets("Hoja1").Range("a" & fila + 1).font.size = 12



            ' c counts DataTable columns from 1 and column 1 is skipped, so DataTable column 2
            ' lands in sheet column A. This one-column shift matches insertar_dia.
            Dim c As Integer = 1
            For Each col As DataColumn In lect.Columns
                If c > 1 Then
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).Value = col.ColumnName
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).font.bold = True
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).font.size = 12
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).EntireColumn.AutoFit
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).HorizontalAlignment = Excel.Constants.xlCenter
                    .Worksheets("Hoja1").Cells(fila + 3, c - 1).VerticalAlignment = Excel.Constants.xlCenter
                End If
                c += 1
            Next

        End With
    End Sub
    ''' <summary>
    ''' Fills sheet row fila from one DataRow and skips the row's first field, so values line up
    ''' under insertar_Emp's titles.
    ''' </summary>
    Sub insertar_dia(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataRow, ByVal fila As Long)
        With oLibro
            ' Field j goes to sheet column j, so field 1 lands in column A. Only the first two
            ' columns are autofitted.
            For j As Integer = 1 To lect.ItemArray.Length - 1
                .Worksheets("Hoja1").Cells(fila, j).Value = lect.ItemArray(j)
                If j <= 2 Then
                    .Worksheets("Hoja1").Cells(fila, j).RowHeight = 18

                    .Worksheets("Hoja1").Cells(fila, j).EntireColumn.AutoFit
                End If
                .Worksheets("Hoja1").Cells(fila, j).VerticalAlignment = Excel.Constants.xlCenter
            Next

        End With
    End Sub

    ''' <summary>
    ''' Unlike insertar_Emp, every column is written, titles included, with no shift. On return,
    ''' fila is the row after the last data row and filaIni is the first data row.
    ''' </summary>
    Sub insertarTodo(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataTable, ByRef fila As Long, ByRef filaIni As Long)
        Dim contador As Double = 0
        ' Each row's share of 100. For example, 3 rows give 33.33333, so the total after three
        ' rows is 99.99999.
        Dim incremento As Double = Round(100 / lect.Rows.Count, 5, MidpointRounding.AwayFromZero)
        With oLibro
            .Worksheets("Hoja1").Select()
            .Worksheets("Hoja1").Range("a" & fila & ":d" & fila).Merge
            .Worksheets("Hoja1").Range("a" & fila).Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            .Worksheets("Hoja1").Range("a" & fila).font.size = 12


            Dim c As Integer = 1
            For Each col As DataColumn In lect.Columns
                .Worksheets("Hoja1").Cells(fila + 2, c).Value = col.ColumnName
                .Worksheets("Hoja1").Cells(fila + 2, c).font.bold = True
                .Worksheets("Hoja1").Cells(fila + 2, c).font.size = 12
                .Worksheets("Hoja1").Cells(fila + 2, c).EntireColumn.AutoFit
                .Worksheets("Hoja1").Cells(fila + 2, c).HorizontalAlignment = Excel.Constants.xlCenter
                .Worksheets("Hoja1").Cells(fila + 2, c).VerticalAlignment = Excel.Constants.xlCenter
                c += 1
            Next
            ' Titles sit at fila + 2, so data starts one row below them.
            fila += 3 'se adelantan lineas para poner los titulos
            filaIni = fila
            For i As Integer = 0 To lect.Rows.Count - 1
                For j As Integer = 0 To lect.Rows(i).ItemArray.Length - 1

                    .Worksheets("Hoja1").Cells(fila, j + 1).Value = lect.Rows(i).ItemArray(j)
                    If j <= 3 Then
                        .Worksheets("Hoja1").Cells(fila, j + 1).RowHeight = 18
                        .Worksheets("Hoja1").Cells(fila, j + 1).EntireColumn.AutoFit
                    End If
                    .Worksheets("Hoja1").Cells(fila, j + 1).VerticalAlignment = Excel.Constants.xlCenter
                Next
                fila += 1
                contador += incremento
                ' Rounding up can push the sum past 100. For example, 6 rows give 16.66667 each,
                ' totalling 100.00002, so the shown value is capped at 100.
                If (contador > 100) Then
                    loader.loader.Value = 100


                Else
                    loader.loader.Value = contador
                End If
                loader.loader.Text = loader.loader.Value & "%"

            Next

        End With
    End Sub
End Class
