' Adds a work-centre heading to the Excel payroll report for one data row, either on a new sheet
' per centre or as a new block on a shared summary sheet, and does the same for the settlements
' output when asked. The caller owns the row cursors filaN and filaF, passed by reference: a sheet
' created here resets its cursor to 4 (except the shared summary sheet), and an appended block
' moves it past the heading. BuscarHoja decides whether shared sheets are reused or created, and
' formato_hoja styles each new sheet.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports MySqlConnector
Imports xl = Microsoft.Office.Interop.Excel

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Returns the name of the sheet that received the main heading, so the caller can write the
    ''' centre's rows there from filaN on.
    ''' </summary>
    Function insertar_centro(olibro As Microsoft.Office.Interop.Excel.Workbook, lect As DataRow,
                           finiquitosPestaña As Boolean, centroPestaña As Boolean,
                           ByRef filaN As Long, ByRef filaF As Long, soloFiniquitos As Boolean) As String

        Dim hojaN As Microsoft.Office.Interop.Excel.Worksheet

        If centroPestaña Then
            ' Each new sheet is added after the current last sheet, so tabs follow processing
            ' order.
            hojaN = olibro.Worksheets.Add(Type.Missing, olibro.Worksheets(olibro.Worksheets.Count), Type.Missing, Type.Missing)
            formato_hoja(olibro, hojaN.Name)
            If soloFiniquitos Then
                ' Strings.Left caps the name at 30 characters, within Excel's 31-character
                ' sheet-name limit; the Fiq prefix marks a settlements-only sheet.
                hojaN.Name = Strings.Left("Fiq " & lect("centro_trabajo"), 30)
                olibro.Worksheets(hojaN.Name).Range("b1").Value = "Finiquitos por centro"
            Else
                hojaN.Name = Strings.Left(lect("centro_trabajo"), 30)
            End If

            olibro.Worksheets(hojaN.Name).Range("b3").Value = lect("centro_trabajo")
            filaN = 4
        Else
            Dim hoja As String = ""
            If soloFiniquitos Then
                'Primera pestaña de finiquitos
                hoja = "Finiquitos por centro"
            Else
                hoja = "Resumen por centro"
            End If

            ' Only the first centre creates the shared sheet; later centres find it through
            ' BuscarHoja and append to it.
            If BuscarHoja(olibro, hoja) Then
                hojaN = olibro.Worksheets(hoja)
                ' Appends a heading block at the cursor: with filaN = 10, B10:H10 is merged and
                ' gets the centre name, and filaN becomes 12, leaving row 11 blank.
                olibro.Worksheets(hojaN.Name).Range("b" & filaN & ":" & "h" & filaN).Merge
                olibro.Worksheets(hojaN.Name).Range("b" & filaN & ":" & "h" & filaN).font.bold = True
                olibro.Worksheets(hojaN.Name).Range("b" & filaN & ":" & "h" & filaN).font.name = "SansSerif"
                olibro.Worksheets(hojaN.Name).Range("b" & filaN & ":" & "h" & filaN).font.size = 12
                olibro.Worksheets(hojaN.Name).Range("b" & filaN).Value = lect("centro_trabajo")
                filaN += 2
            Else
                hojaN = olibro.Worksheets.Add(Type.Missing, olibro.Worksheets(olibro.Worksheets.Count), Type.Missing, Type.Missing)

                formato_hoja(olibro, hojaN.Name)

                If soloFiniquitos Then
                    'Primera pestaña de finiquitos
                    hojaN.Name = "Finiquitos por centro"
                    olibro.Worksheets(hojaN.Name).Range("b1").Value = "Finiquitos por centro"
                Else
                    hojaN.Name = "Resumen por centro"
                End If

                olibro.Worksheets(hojaN.Name).Range("b3").Value = lect("centro_trabajo")
                ' Unlike the per-centre branch, filaN is advanced by one from its incoming value
                ' rather than reset.
                filaN += 1
            End If
        End If

        'Si al final de cada pestaña queremos poner de salida los finiquitos
        If finiquitosPestaña And centroPestaña Then
            Dim hojaF As Microsoft.Office.Interop.Excel.Worksheet

            ' With one sheet per centre, settlements get their own Fiq sheet right after it, and
            ' filaF restarts at 4.
            hojaF = olibro.Worksheets.Add(Type.Missing, olibro.Worksheets(olibro.Worksheets.Count), Type.Missing, Type.Missing)
            hojaF.Name = Strings.Left("Fiq " & lect("centro_trabajo"), 30)
            formato_hoja(olibro, hojaF.Name)
            olibro.Worksheets(hojaF.Name).Range("b3").Value = lect("centro_trabajo")
            olibro.Worksheets(hojaF.Name).Range("b1").Value = "Finiquitos por centro"

            filaF = 4
        ElseIf finiquitosPestaña And Not centroPestaña Then
            ' Without per-centre sheets, all settlements share one Finiquitos sheet, headed with
            ' the same merged B:H block as the summary.
            If BuscarHoja(olibro, "Finiquitos") Then
                Dim hojaF As Microsoft.Office.Interop.Excel.Worksheet
                hojaF = olibro.Worksheets("Finiquitos")

                olibro.Worksheets(hojaF.Name).Range("b" & filaF & ":" & "h" & filaF).Merge
                olibro.Worksheets(hojaF.Name).Range("b" & filaF & ":" & "h" & filaF).font.bold = True
                olibro.Worksheets(hojaF.Name).Range("b" & filaF & ":" & "h" & filaF).font.name = "SansSerif"
                olibro.Worksheets(hojaF.Name).Range("b" & filaF & ":" & "h" & filaF).font.size = 12
                olibro.Worksheets(hojaF.Name).Range("b" & filaF).Value = lect("centro_trabajo")

                filaF += 2
            Else
                Dim hojaF As Microsoft.Office.Interop.Excel.Worksheet
                hojaF = olibro.Worksheets.Add(Type.Missing, olibro.Worksheets(olibro.Worksheets.Count), Type.Missing, Type.Missing)
                hojaF.Name = "Finiquitos"

                formato_hoja(olibro, hojaF.Name)
                olibro.Worksheets(hojaF.Name).Range("b3").Value = lect("centro_trabajo")
                olibro.Worksheets(hojaF.Name).Range("b1").Value = "Finiquitos por centro"

                ' The new shared settlements sheet: data starts at row 4, under the B3 heading.
                filaF = 4
            End If
        End If
        ' hojaN is assigned on every path above, so a name is always returned.
        Return hojaN.Name
    End Function
End Class
