' Builds the "Control de horas" output in an Excel workbook, either one sheet per cost centre or a
' single summary sheet. It first resolves the target sheet name. If that sheet does not exist yet,
' it creates it and adds a title, the date range and a header row of the DataTable's column names.
' It then writes the buffered block into the sheet named by nombreAnt, formats the date columns
' and clears the shared rawdata buffer. The resolved sheet name is returned.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.DirectoryServices.AccountManagement
Imports Excel = Microsoft.Office.Interop.Excel
Imports MySqlConnector

Partial Public Class GenerarInforme


    Public Function insertar_centro_control_horas(olibro As Excel.Workbook, lect As DataRow, centroPestaña As Boolean, ByRef filaN As Long, d As DataTable, ByRef rawdata As Object(,), colIndexR As Integer, ByRef filaBloque As Integer, filasBloque As Integer, bloque As Object(,), nombreAnt As String) As String

        Dim oHoja As Excel.Worksheet
        Dim nombreHoja = ""
        ' With per-centre sheets but no row, the name stays empty, so only the pending block is
        ' written out.
        If centroPestaña And Not IsNothing(lect) Then
            ' Truncating to 30 characters keeps the name within Excel's 31-character sheet-name
            ' limit.
            nombreHoja = Strings.Left(lect("centro_cotizacion"), 30)
        ElseIf Not centroPestaña Then
            nombreHoja = "Control de horas"
        End If

        If nombreHoja <> "" Then


            If BuscarHoja(olibro, nombreHoja) Then
                oHoja = olibro.Worksheets(nombreHoja)
            Else
                oHoja = olibro.Worksheets.Add(After:=olibro.Worksheets(olibro.Worksheets.Count))

                ' formato_hoja receives the sheet's default name, so it has to run before the
                ' rename.
                formato_hoja(olibro, oHoja.Name)
                oHoja.Name = nombreHoja

                oHoja.Select()

                oHoja.Range("a1:g1").Merge()
                oHoja.Range("a1").Value = "Control de horas"
                oHoja.Range("a1").Font.Bold = True
                oHoja.Range("a1").Font.Name = "Arial"
                oHoja.Range("a1").Font.Size = 14
                oHoja.Range("a2:d2").Merge()
                oHoja.Range("a2").Value = "Desde " & fecha_inicio & " hasta " & fecha_fin

                ' filaN is ByRef, so the caller sees the header row it was advanced to.
                filaN = filaN + 1
                Dim i As Integer = 0
                For Each col In d.Columns
                    i += 1
                    oHoja.Cells(filaN, i) = col.ColumnName
                    oHoja.Cells(filaN, i).font.bold = True
                Next

            End If

        End If

        ' An empty block skips the writing and leaves rawdata untouched.
        If bloque(0, 0) <> Nothing Then
            Dim column As String = ExcelColName(colIndexR)
            Dim columnRange As String = ""
            If centroPestaña Then
                ' Per-centre sheets take data from row 5, so filasBloque rows end at row
                ' filasBloque + 4; filasBloque = 10 gives A5:X14 when colIndexR maps to X.
                columnRange = String.Format("A5:{0}{1}", column, filasBloque + 4)
            Else
                ' The summary sheet stacks blocks: filaBloque = 5, filasBloque = 10 writes rows
                ' 5–14 and leaves filaBloque at 15 for the next block.
                columnRange = String.Format("A" & filaBloque & ":{0}{1}", column, filasBloque + (filaBloque - 1))
                filaBloque = filaBloque + filasBloque
            End If

            ' The block goes to the previous sheet, nombreAnt, not to the sheet resolved above.
            olibro.Worksheets(nombreAnt).Range(columnRange).Value2 = bloque

            olibro.Worksheets(nombreAnt).Range("C:C").NumberFormat = "YYYY-MM-DD"
            olibro.Worksheets(nombreAnt).Range("AE:AE").NumberFormat = "YYYY-MM-DD"
            olibro.Worksheets(nombreAnt).Range("AG:AG").NumberFormat = "YYYY-MM-DD"

            olibro.Worksheets(nombreAnt).Range(columnRange).EntireColumn.AutoFit()


            Array.Clear(rawdata, 0, rawdata.Length)
        End If

        Return nombreHoja
    End Function

End Class
