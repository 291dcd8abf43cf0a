Imports Microsoft.Office.Interop.Excel

Partial Public Class GenerarInforme
    Private fecha_inicio As String
    Private fecha_fin As String

    ''' <summary>
    ''' Writes the sheet title block and the column header row for one contract, and returns the
    ''' sheet name. On return, fila is the first row for employee data.
    ''' </summary>
    Public Function insertar_centro_operariosCentro(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataTable, fases As String, cc As String, centrosPestaña As Boolean, ByRef fila As Long) As String
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim columna As Integer
        Dim nombreHoja As String

        If centrosPestaña Then
            'Pestañas por contratos
            nombreHoja = Microsoft.VisualBasic.Left(IIf(cc.Equals(""), "Sin contrato", cc), 30)
            ' The new sheet is added after the current last sheet, so contract sheets keep the
            ' order in which this method is called.
            oSheet = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets.Item(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' The name is cut to 30 characters because Excel rejects sheet names longer than 31.
            ' Two contracts with the same first 30 characters would clash here.
            oSheet.Name = nombreHoja

            'Creamos la cabecera
            oLibro.Worksheets(oSheet.Name).Select()
            oLibro.Worksheets(oSheet.Name).Range("a1:d1").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a1").Value = "Resumen de operarios por centro"
            oLibro.Worksheets(oSheet.Name).Range("a1").font.bold = True
            oLibro.Worksheets(oSheet.Name).Range("a1").font.name = "Arial"
            oLibro.Worksheets(oSheet.Name).Range("a1").font.size = 14

            oLibro.Worksheets(oSheet.Name).Range("a2:d2").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
            oLibro.Worksheets(oSheet.Name).Range("a2").font.size = 12

            oLibro.Worksheets(oSheet.Name).Range("a3:r3").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a3").Value = fases
            oLibro.Worksheets(oSheet.Name).Range("a3").font.size = 12

            oLibro.Worksheets(oSheet.Name).Range("a4:d4").Merge()
            oLibro.Worksheets(oSheet.Name).Range("a4").Value = nombreHoja
            oLibro.Worksheets(oSheet.Name).Range("a4").font.bold = True
            oLibro.Worksheets(oSheet.Name).Range("a4").font.size = 13

            ' Row 5 is left blank, and the column headers go in row 6.
            fila = 6
        Else
            'Pestañas generales
            nombreHoja = Microsoft.VisualBasic.Left("Horas operarios por centro", 30)
            ' The shared sheet is reused for every later contract. The incoming fila is where this
            ' contract's block starts.
            If BuscarHoja(oLibro, nombreHoja) Then
                oSheet = oLibro.Worksheets(nombreHoja)
                ' The contract title goes three rows below fila and the headers five rows below.
                ' For example, fila 20 puts the title in row 23, the headers in row 25 and the
                ' first employee in row 26.
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3 & ":d" & fila + 3).Merge()
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a" & fila + 3).font.size = 13

                fila = fila + 5
            Else
                oSheet = oLibro.Worksheets.Add(System.Reflection.Missing.Value, oLibro.Worksheets.Item(oLibro.Worksheets.Count), System.Reflection.Missing.Value, System.Reflection.Missing.Value)
                oSheet.Name = nombreHoja

                'Creamos la cabecera
                oLibro.Worksheets(oSheet.Name).Select()
                oLibro.Worksheets(oSheet.Name).Range("a1:d1").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a1").Value = "Resumen de operarios por centro"
                oLibro.Worksheets(oSheet.Name).Range("a1").font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a1").font.name = "Arial"
                oLibro.Worksheets(oSheet.Name).Range("a1").font.size = 14

                oLibro.Worksheets(oSheet.Name).Range("a2:d2").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin
                oLibro.Worksheets(oSheet.Name).Range("a2").font.size = 12

                oLibro.Worksheets(oSheet.Name).Range("a3:r3").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a3").Value = fases
                oLibro.Worksheets(oSheet.Name).Range("a3").font.size = 12

                oLibro.Worksheets(oSheet.Name).Range("a4:d4").Merge()
                oLibro.Worksheets(oSheet.Name).Range("a4").Value = IIf(cc.Equals(""), "Sin contrato", cc)
                oLibro.Worksheets(oSheet.Name).Range("a4").font.bold = True
                oLibro.Worksheets(oSheet.Name).Range("a4").font.size = 13

                fila = 6
            End If
        End If



            'Insertar los datos que contiene la tabla
        columna = 1
        For Each c As DataColumn In lect.Columns
            ' The table's first column is never written, so table column k lands in sheet column
            ' k-1.
            If columna > 1 Then
                'Insertamos la cabecera
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).Value = c.ColumnName
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).font.bold = True
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).font.size = 12
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).EntireColumn.AutoFit()
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).HorizontalAlignment = Constants.xlCenter
                oLibro.Worksheets(oSheet.Name).Cells(fila, columna - 1).VerticalAlignment = Constants.xlCenter
            End If
            columna = columna + 1
        Next
        fila = fila + 1

        Return oSheet.Name
    End Function
    ''' <summary>
    ''' fila is taken by value, so the caller must advance it for each employee.
    ''' </summary>
    Public Sub insertar_empleado_operariosCentro(oLibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataRow, ByVal fila As Long, ByVal nombreHoja As String)
        Dim limite As Integer

        limite = lect.ItemArray.Length() - 1
        ' Item 0 is skipped to match the header layout: item j goes to sheet column j.
        For j As Integer = 1 To limite
            oLibro.Worksheets(nombreHoja).Cells(fila, j).Value = lect.ItemArray(j)
            ' Only the first column is refitted per row, since the other columns were fitted to
            ' their headers.
            If j = 1 Then
                oLibro.Worksheets(nombreHoja).Cells(fila, j).RowHeight = 18 'Altura de cada linea
                oLibro.Worksheets(nombreHoja).Cells(fila, j).EntireColumn.AutoFit()
            End If
            oLibro.Worksheets(nombreHoja).Cells(fila, j).VerticalAlignment = Constants.xlCenter
        Next
    End Sub

End Class
