' Writes the heading block for one cost centre into an Excel workbook. The block goes either on a
' new sheet of its own or as a section on a shared summary sheet. The DataTable supplies only
' column names: its columns from the fifth onward become bold, centred headings. A row cursor
' passed by reference moves past the block, so later writes start below it. The period line uses
' the class's fecha_inicio and fecha_fin values, and the returned name identifies the sheet that
' was written.
Imports MySqlConnector
Imports Color = System.Drawing.Color
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports Microsoft.Office.Interop
Partial Public Class GenerarInforme
    ''' <summary>
    ''' fila is both input and output: on return it points at the row just below the headings
    ''' written. An empty cc is shown as Sin contrato, and a sheet of its own is named that way too.
    ''' </summary>
    Function insertar_centro_costes(ByVal oLibro As Excel.Workbook, ByVal lect As DataTable, ByVal cc As String, ByRef fila As Long, ByVal centroPestaña As Boolean) As String
        Dim hojaResumen01 As Excel.Worksheet
        If centroPestaña Then
            hojaResumen01 = oLibro.Worksheets.Add(, oLibro.Worksheets(oLibro.Worksheets.Count))
            ' Excel limits sheet names to 31 characters, so the label is cut to its first 30.
            hojaResumen01.Name = Strings.Left(IIf(cc.Equals(""), "Sin contrato", cc), 30)
            oLibro.Worksheets(hojaResumen01.Name).Select()

            oLibro.Worksheets(hojaResumen01.Name).Range("a1:d1").Merge()
            oLibro.Worksheets(hojaResumen01.Name).Range("a1").Value = "Resumen costes por fase"
            oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.bold = True
            oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.name = "Arial"
            oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.size = 14

            oLibro.Worksheets(hojaResumen01.Name).Range("a2:d2").Merge()
            oLibro.Worksheets(hojaResumen01.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            oLibro.Worksheets(hojaResumen01.Name).Range("a2").font.size = 12

            oLibro.Worksheets(hojaResumen01.Name).Range("a4:d4").Merge()
            oLibro.Worksheets(hojaResumen01.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
            oLibro.Worksheets(hojaResumen01.Name).Range("a4").font.bold = True
            oLibro.Worksheets(hojaResumen01.Name).Range("a4").font.size = 12
            ' Only column E gets the euro number format. With the four-column offset below, that
            ' column holds the table's ninth column.
            oLibro.Worksheets(hojaResumen01.Name).Columns("E").NumberFormat = "#,##0.00 €"
            ' d counts DataColumns from 1. The first four are skipped, and column d lands in sheet
            ' column d - 4, so the fifth DataColumn heads column A and the sixth heads column B.
            Dim d As Integer = 1
            For Each col As DataColumn In lect.Columns
                If d > 4 Then
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).Value = col.ColumnName
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).font.bold = True
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).font.size = 12
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).EntireColumn.AutoFit()
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).HorizontalAlignment = Excel.Constants.xlCenter
                    oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).VerticalAlignment = Excel.Constants.xlCenter
                End If
                d = d + 1
            Next
            ' Headings sit on row 6, so the cursor is set to 7 whatever value was passed in.
            fila = 7
        Else
            ' When no separate sheet is wanted, all centres share one summary sheet. The first
            ' call creates it and later calls append to it.
            If BuscarHoja(oLibro, "Resumen costes por centro") Then
                hojaResumen01 = oLibro.Worksheets("Resumen costes por centro")
                ' Example with fila = 20: the centre label goes in row 21, row 22 stays empty,
                ' headings go in row 23, and fila returns as 24.
                fila = fila + 1
                oLibro.Worksheets(hojaResumen01.Name).Range("a" & fila & ":d" & fila).Merge()
                oLibro.Worksheets(hojaResumen01.Name).Range("a" & fila).Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(hojaResumen01.Name).Range("a" & fila).font.bold = True
                oLibro.Worksheets(hojaResumen01.Name).Range("a" & fila).font.size = 12
                fila = fila + 2
                Dim d As Integer = 1
                For Each col As DataColumn In lect.Columns
                    If d > 4 Then
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).Value = col.ColumnName
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).font.bold = True
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).font.size = 12
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).EntireColumn.AutoFit()
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).HorizontalAlignment = Excel.Constants.xlCenter
                        oLibro.Worksheets(hojaResumen01.Name).Cells(fila, d - 4).VerticalAlignment = Excel.Constants.xlCenter
                    End If
                    d = d + 1
                Next
                fila = fila + 1
            Else
                ' The first call for the summary sheet writes the same title layout as a
                ' per-centre sheet, with the centre label in row 4 and headings in row 6.
                hojaResumen01 = oLibro.Worksheets.Add(, oLibro.Worksheets(oLibro.Worksheets.Count))
                hojaResumen01.Name = Strings.Left("Resumen costes por centro", 30)
                oLibro.Worksheets(hojaResumen01.Name).Select()
                oLibro.Worksheets(hojaResumen01.Name).Range("a1:d1").Merge()
                oLibro.Worksheets(hojaResumen01.Name).Range("a1").Value = "Resumen costes por fase"
                oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.bold = True
                oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.name = "Arial"
                oLibro.Worksheets(hojaResumen01.Name).Range("a1").font.size = 14

                oLibro.Worksheets(hojaResumen01.Name).Range("a2:d2").Merge()
                oLibro.Worksheets(hojaResumen01.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
                oLibro.Worksheets(hojaResumen01.Name).Range("a2").font.size = 12

                oLibro.Worksheets(hojaResumen01.Name).Range("a4:d4").Merge()
                oLibro.Worksheets(hojaResumen01.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(hojaResumen01.Name).Range("a4").font.bold = True
                oLibro.Worksheets(hojaResumen01.Name).Range("a4").font.size = 12
                oLibro.Worksheets(hojaResumen01.Name).Columns("E").NumberFormat = "#,##0.00 €"
                Dim d As Integer = 1
                For Each col As DataColumn In lect.Columns
                    If d > 4 Then
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).Value = col.ColumnName
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).font.bold = True
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).font.size = 12
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).EntireColumn.AutoFit()
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).HorizontalAlignment = Excel.Constants.xlCenter
                        oLibro.Worksheets(hojaResumen01.Name).Cells(6, d - 4).VerticalAlignment = Excel.Constants.xlCenter
                    End If
                    d = d + 1
                Next
                ' Here fila is advanced by 7 rather than set to 7, so it ends at 7 only when the
                ' caller passes 0.
                fila = fila + 7
            End If
        End If
        ' The name returned is either the new sheet's truncated label or the summary sheet's name.
        Return hojaResumen01.Name
    End Function
End Class
