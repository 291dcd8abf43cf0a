Imports Microsoft.Office.Interop

Partial Public Class GenerarInforme

    ''' <summary>
    ''' Takes what the report window chose. Dates are 'yyyy-MM-dd' text; the lists hold ids
    ''' (centros_trabajo, cuentas_cotizacion, empleados.cod_empleado and subasuntos) and opciones the
    ''' option letters. Each instance gets its own progress window, which a report closes when it
    ''' ends, so an instance serves one report.
    ''' </summary>
    Public Sub New(nombreFichero As String, fecha_inicio As String, fecha_fin As String, centros_id As ArrayList, cc_id As ArrayList,
                   empleados_id As ArrayList, asuntos_id As ArrayList, opciones As ArrayList, _auth_id As String, _id_empresa As String)
        Me.nombreFichero = nombreFichero
        Me.fecha_inicio = fecha_inicio
        Me.fecha_fin = fecha_fin
        Me.centros_id = centros_id
        Me.cc_id = cc_id
        Me.empleados_id = empleados_id
        Me.asuntos_id = asuntos_id
        Me.opciones = opciones
        Me._auth_id = _auth_id
        Me._id_empresa = _id_empresa
        Me.loader = New ventanaLoad
        Me.tool = New Tools
        Me.err = New ControlErrores
    End Sub

    ''' <summary>
    ''' Asks for the file name, offering nombreFichero. Returns "-1" when the user cancels or leaves
    ''' it empty, "" when ruta already holds that workbook, and otherwise the name.
    ''' </summary>
    Public Function comprobarNombre(ruta As String, nombreFichero As String, mensaje As String) As String
        Dim nombre As String = InputBox(mensaje, "Generar informe", nombreFichero)
        If nombre = "" Then
            Return "-1"
        End If
        If IO.File.Exists(ruta & "\" & nombre & ".xlsx") Then
            Return ""
        End If
        Return nombre
    End Function

    Function BuscarHoja(libro As Excel.Workbook, nombreHoja As String) As Boolean
        For i As Integer = 1 To libro.Worksheets.Count
            If libro.Worksheets(i).Name = nombreHoja Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Common look of a new report sheet: Arial, a large title in B1 and the centre heading in B3.
    ''' </summary>
    Sub formato_hoja(libro As Excel.Workbook, nombreHoja As String)
        libro.Worksheets(nombreHoja).Range("a:p").font.name = "Arial"
        libro.Worksheets(nombreHoja).Range("b1").font.bold = True
        libro.Worksheets(nombreHoja).Range("b1").font.size = 14
        libro.Worksheets(nombreHoja).Range("b3").font.bold = True
        libro.Worksheets(nombreHoja).Range("b3").font.size = 12
    End Sub

    ''' <summary>
    ''' Adds one row of the payroll batch to the hour-type totals kept in column C of Hoja1. The row
    ''' of a type is its orden (the batch's fila) plus one. When Hoja1 splits extras, the first two
    ''' extra hours of a day stay in row 3, the rest (horas_2) go to row 4, and later types sit one
    ''' row lower.
    ''' </summary>
    Sub insertar_hora(libro As Excel.Workbook, lect As DataRow)
        ' A day without entries has no hour type.
        If IsDBNull(lect("fila")) Then
            Return
        End If
        Dim dividido As Boolean = libro.Worksheets("Hoja1").Range("b3").Value = "Extras 1 y 2"
        Dim f As Integer = lect("fila") + 1
        If dividido And f > 3 Then
            f += 1
        End If
        libro.Worksheets("Hoja1").Range("c" & f).Value = libro.Worksheets("Hoja1").Range("c" & f).Value + lect("horas")
        If dividido Then
            libro.Worksheets("Hoja1").Range("c4").Value = libro.Worksheets("Hoja1").Range("c4").Value + lect("horas_2")
        End If
    End Sub

    ''' <summary>
    ''' Writes one employee's block from the totals gathered in Hoja1, then clears them. lect is the
    ''' employee's last row, which carries the running totals of the contract. The block goes to
    ''' nombreHoja at filaN, or, with the settlements sheet (finiquitos) and a contract ended within
    ''' the range (fin_informe), to that sheet at filaF. The row used is moved past the block.
    ''' </summary>
    Sub insertar_empleado(libro As Excel.Workbook, nombreHoja As String, ByRef filaN As Long, ByRef filaF As Long, lect As DataRow,
                          num_tipos_hora As Integer, detalle_teoricas As Boolean, finiquitos As Boolean, fin_informe As Boolean, pestaña_por_centro As Boolean)
        Dim hoja As String = nombreHoja
        Dim fila As Long = filaN
        If finiquitos And fin_informe Then
            hoja = IIf(pestaña_por_centro, Strings.Left("Fiq " & lect("centro_trabajo"), 30), "Finiquitos")
            fila = filaF
        End If
        Dim tipos As Integer = num_tipos_hora
        If libro.Worksheets("Hoja1").Range("b3").Value = "Extras 1 y 2" Then
            tipos += 1
        End If

        Dim estado As String = "Validado"
        If fin_informe Then
            estado = "Finiquitado"
        ElseIf lect("cuenta_alertas") > 0 Then
            estado = "No validado"
        End If
        With libro.Worksheets(hoja)
            .Range("a" & fila).Value = lect("titulo_trabajador")
            .Range("a" & fila).font.bold = True
            .Range("e" & fila).Value = estado
            .Range("e" & fila).font.bold = True
            If estado = "No validado" Then
                .Range("e" & fila + 1).Value = lect("alerta_concat")
            End If
            For t As Integer = 2 To tipos + 1
                .Range("b" & fila + t - 1).Value = libro.Worksheets("Hoja1").Range("b" & t).Value
                .Range("c" & fila + t - 1).Value = libro.Worksheets("Hoja1").Range("c" & t).Value
                libro.Worksheets("Hoja1").Range("c" & t).Value = 0
            Next
            If detalle_teoricas Then
                ' Theoretical hours of the calendar beside the real ones.
                .Range("e" & fila + 2).Value = "Validación"
                .Range("e" & fila + 2).font.bold = True
                .Range("e" & fila + 3).Value = "Días laborables"
                .Range("f" & fila + 3).Value = lect("total_dias_lab")
                .Range("e" & fila + 4).Value = "Días con alertas"
                .Range("f" & fila + 4).Value = lect("cuenta_alertas")
                .Range("e" & fila + 5).Value = "Jornada (%)"
                .Range("f" & fila + 5).Value = lect("porcentaje_jornada")
                .Range("e" & fila + 6).Value = "Fecha baja"
                .Range("f" & fila + 6).Value = lect("f_fin_contrato")
                .Range("e" & fila + 7 & ":h" & fila + 7).Merge()
                .Range("e" & fila + 7).Value = "Horas"
                .Range("e" & fila + 7).font.bold = True
                .Range("f" & fila + 8).Value = "Mínimas"
                .Range("g" & fila + 8).Value = "Máximas"
                .Range("h" & fila + 8).Value = "Realizadas"
                .Range("e" & fila + 9).Value = "Convencionales"
                .Range("f" & fila + 9).Value = lect("total_horas_conv_teoricas_min")
                .Range("g" & fila + 9).Value = lect("total_horas_conv_teoricas_max")
                .Range("h" & fila + 9).Value = lect("total_horas_conv_emple")
                .Range("e" & fila + 10).Value = "Extras"
                .Range("f" & fila + 10).Value = lect("total_horas_ext_teoricas_min")
                .Range("g" & fila + 10).Value = lect("total_horas_ext_teoricas_max")
                .Range("h" & fila + 10).Value = lect("total_horas_ext_emple")
                If tipos < 11 Then
                    tipos = 11
                End If
            End If
        End With
        ' One blank row between employees.
        fila = fila + tipos + 2
        If hoja = nombreHoja Then
            filaN = fila
        Else
            filaF = fila
        End If
    End Sub

    ''' <summary>
    ''' Shows the saved report's folder. Where no program opens folders the report stays saved.
    ''' </summary>
    Private Sub abrirCarpeta(ruta As String)
        Try
            Process.Start(ruta)
        Catch ex As System.ComponentModel.Win32Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ends every Excel process without a window title that is not in excelPrevios, the ids taken
    ''' before the report started Excel: that ends the hidden instance the report started and leaves
    ''' Excel windows and instances that were already running.
    ''' </summary>
    Private Sub cerrarExcelOcultos(excelPrevios As List(Of Integer))
        For Each proceso As Process In Process.GetProcessesByName("EXCEL")
            If proceso.MainWindowTitle.Trim = "" AndAlso Not excelPrevios.Contains(proceso.Id) Then proceso.Kill()
        Next
    End Sub

End Class
