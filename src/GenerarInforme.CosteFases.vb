' Builds an Excel workbook that totals hours and cost per contribution account, work centre and
' matter for a date range, limited by the selected centres, accounts and matters.
' Generar_costeFases asks for a file name, starts a private Excel instance, assembles one SQL text
' whose list values all pass through literalSql, and loads the grouped rows into a DataTable. It
' then walks the rows in query order, calling insertar_centro_costes whenever the account/centre
' key changes and insertar_asuntoCentro for every row. The centros_id, cc_id and asuntos_id lists
' must be filled before the call, and the option letters in opciones change grouping, sheet layout
' and row selection.
Imports Microsoft.Office.Interop
Imports System.IO
Imports MySqlConnector

Partial Public Class GenerarInforme
    Private centros_id As ArrayList 'Lista de centros de trabajo seleccionados
    Private cc_id As ArrayList 'Lista de cuentas de cotización seleccionadas
    Private asuntos_id As ArrayList 'Lista de asuntos seleccionados
    ''' <summary>
    ''' Formats the text shown in the message boxes of both Catch blocks of Generar_costeFases.
    ''' </summary>
    Private err As ControlErrores

    ''' <summary>
    ''' Returns "0" after a report is written or when the query brings no rows, an empty string when
    ''' comprobarNombre answers "-1", and the exception text when a non-database exception is
    ''' caught.
    ''' </summary>
    Function Generar_costeFases() As String
        Dim ruta_directorio_documentos As String
        ' Reports are always saved under Cybenor\Informes inside the user's Documents folder,
        ' created on first use.
        ruta_directorio_documentos = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Cybenor\Informes"
        If Not Directory.Exists(ruta_directorio_documentos) Then 'Compruebo si existe el directorio donde guardare los informes generados
            Directory.CreateDirectory(ruta_directorio_documentos) 'Si no existe lo creo
        End If
        Dim nombre = comprobarNombre(ruta_directorio_documentos, nombreFichero, "Nombre del fichero") 'Si el fichero ya existe pregunto si quiere sobreescribir
        ' The name is asked for again while comprobarNombre returns "", so after this loop nombre is
        ' never "" and the Else branch below runs only for "-1".
        While (nombre = "")
            nombre = comprobarNombre(ruta_directorio_documentos, nombreFichero, "El fichero ya existe, debes guardarlo con otro nombre")
        End While
        ' Because the loop above never leaves nombre empty, only "-1" reaches the Else branch,
        ' which then returns an empty string without touching Excel or the database.
        If nombre <> "" And nombre <> "-1" Then
            Try
                ' The progress window is switched to block style and shown before Excel starts, so
                ' the user sees activity during the slow COM start-up.
                DirectCast(loader.loader, ProgressBar).Style = ProgressBarStyle.Blocks
                loader.loader.Text = "Preparando..."
                loader.Show()
                ' Excel processes already running before the report are not ended below.
                Dim excelPrevios = Process.GetProcessesByName("EXCEL").Select(Function(pe) pe.Id).ToList()
                Dim oExcel As New Excel.Application 'Inicio una nueva instancia de Excel
                ' Turning off screen updating keeps the many single-cell writes below from
                ' redrawing the hidden workbook each time.
                oExcel.ScreenUpdating = False
                Dim oLibro As Excel.Workbook
                Dim separar_horas As String = ""
                Dim separar_horas_select As String = ""
                Dim pestaña_por_centro As Boolean = False
                Dim ver_internas As Boolean = False
                If opciones.Contains("H") Then
                    separar_horas = " s.id_agrupacion_tipo_hora, "
                    separar_horas_select = " s.agrupacion_precio AS tipo_hora, "
                End If
                If opciones.Contains("F") Then pestaña_por_centro = True
                If opciones.Contains("I") Then ver_internas = True

                ' The workbook starts with Excel's default sheet; it is deleted by the name
                ' "Hoja1" after the data is written, so that deletion depends on the default sheet
                ' carrying that name.
                oLibro = oExcel.Workbooks.Add() 'Grado creación nuevo libro Excel a partir de este momento
                Dim bd As New BBDD
                ' The connection is opened only when BBDD reports it closed, and is closed again
                ' once the report ends without an exception.
                If bd.isOpen = False Then
                    bd.abrirConexion()
                End If

                'Construyo la petición sql
                Dim consulta_centros_id As String = ""
                ' Builds a comma-separated list of quoted, escaped values with no trailing comma;
                ' ids 3 and 7 give '3','7'. An empty list leaves the string empty, which the
                ' checks below treat as no filter.
                For s = 0 To centros_id.Count - 1
                    If s = centros_id.Count - 1 Then
                        consulta_centros_id = consulta_centros_id & literalSql(centros_id(s))
                    Else
                        consulta_centros_id = consulta_centros_id & literalSql(centros_id(s)) & ","
                    End If
                Next
                ' Same list building for the selected contribution accounts.
                Dim consulta_cc_id As String = ""
                For s = 0 To cc_id.Count - 1
                    If s = cc_id.Count - 1 Then
                        consulta_cc_id = consulta_cc_id & literalSql(cc_id(s))
                    Else
                        consulta_cc_id = consulta_cc_id & literalSql(cc_id(s)) & ","
                    End If
                Next
                ' Same list building for the selected matters, which are compared against
                ' hp.id_subasunto.
                Dim consulta_asuntos_id As String = ""
                For s = 0 To asuntos_id.Count - 1
                    If s = asuntos_id.Count - 1 Then
                        consulta_asuntos_id = consulta_asuntos_id & literalSql(asuntos_id(s))
                    Else
                        consulta_asuntos_id = consulta_asuntos_id & literalSql(asuntos_id(s)) & ","
                    End If
                Next
                Dim condicional_centro As String = ""
                Dim condicional_asunto As String = ""
                ' The account filter, when present, is written as a prefix ending in AND so the
                ' centre clause below always completes the expression.
                If consulta_cc_id <> "" Then
                    condicional_centro = "cc.id_cuenta_cotizacion IN(" & consulta_cc_id & ") AND "
                End If
                ' With no centres selected, every work centre whose delegation belongs to the
                ' current company is allowed.
                If consulta_centros_id <> "" Then
                    condicional_centro = condicional_centro & "ct.id_centro_trabajo IN (" & consulta_centros_id & ")"
                Else
                    condicional_centro = condicional_centro & "ct.id_centro_trabajo IN (SELECT c.id_centro_trabajo FROM centros_trabajo AS c LEFT JOIN delegaciones AS dlg ON dlg.id_delegacion = c.id_delegacion WHERE dlg.id_empresa = " & literalSql(_id_empresa) & ")"
                End If
                ' SQL gives AND priority over OR, so this alternative admits contract-less
                ' clockings of the company regardless of the account and centre filters; the whole
                ' expression is bracketed in the WHERE, which keeps the date range applying to it.
                If ver_internas Then
                    condicional_centro = condicional_centro & " OR (hc.id_historico_contrato IS NULL AND d.id_empresa = " & literalSql(_id_empresa) & ")"
                End If
                ' The matter filter sits outside that bracket and, with its own leading AND,
                ' restricts every row, internal ones included.
                If consulta_asuntos_id <> "" Then
                    condicional_asunto = condicional_asunto & "AND (hp.id_subasunto IN (" & consulta_asuntos_id & "))"
                End If


                '******* IMPORTANTE CUANDO SE MODIFIQUE UN PICAJE DE "FIN" SE MODIFICA EN LA TABLA hitorico_contratos_condiciones SU coste_hen!!!! **********
                Dim consulta As String = "SELECT s.id_centro_trabajo, s.id_centro_cotizacion, s.id_subasunto, CONCAT(s.id_centro_cotizacion, ' ', s.centro_cotizacion) AS cuenta_cotizacion, CONCAT(s.id_centro_trabajo, ' ', s.centro_trabajo) AS centro_trabajo, s.asunto_completo AS asunto, " & separar_horas_select & "SUM(s.horas) AS total_horas, SUM(s.coste_picaje) As coste_total FROM ( " & "SELECT acc.cuenta_cotizacion, ct.id_centro_trabajo, ct.centro_trabajo, cc.id_centro_cotizacion, cc.centro_cotizacion, d.delegacion, a.asunto, CONCAT(s.siglas_prev, LPAD(s.subasunto, 3, '0'),s.siglas_post) AS subasunto, CONCAT(a.asunto, IF(s.siglas_prev <>'' OR s.subasunto > 0 OR s.siglas_post <> '',CONCAT('-', s.siglas_prev, IF(s.subasunto > 0,LPAD(s.subasunto, 3, '0'),''),s.siglas_post),'')) AS asunto_completo, s.nombre_subasunto, IF(hc.d_i <> 'I' OR hc.d_i IS NULL,'D','I') AS d_i, e_p.cod_RRHH, UPPER(CONCAT(e_p.apellidos, ', ', e_p.nombre)) AS nombre_completo, hp.f_picaje, dp.horas, ah.agrupacion_precio, IF(ah.agrupacion_precio = 'Convencionales', IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, IFNULL(pd.coste_hn, 0), hccAnt.coste_hn), hcc.coste_hn), IF(ah.agrupacion_precio = 'Extras', IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, IFNULL(pd.coste_hen, 0), hccAnt.coste_hen), hcc.coste_hen), IF(ah.agrupacion_precio = 'Festivas', IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0, IFNULL(pd.coste_hef, 0), hccAnt.coste_hef), hcc.coste_hef), 0))) AS coste_hora, ROUND(dp.horas * (IF(ah.agrupacion_precio = 'Convencionales', IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, IFNULL(pd.coste_hn, 0), hccAnt.coste_hn), hcc.coste_hn), IF(ah.agrupacion_precio = 'Extras', IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, IFNULL(pd.coste_hen, 0), hccAnt.coste_hen), hcc.coste_hen), IF(ah.agrupacion_precio = 'Festivas', IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0, IFNULL(pd.coste_hef, 0), hccAnt.coste_hef), hcc.coste_hef), 0)))), 2) AS coste_picaje, tp.descripcion AS tipo_hora, hp.observaciones, hp.is_pdte_revisar, IF (hp.id_historico_contrato IS NULL, 'Sin Contrato Vinculado', 'Ninguna') AS alertas_picaje, tp.id_agrupacion_tipo_hora, ah.agrupacion AS grupo_tipo_hora, c.cod_contrato, c.nc_xlsx AS contrato, hc.f_alta, hc.f_baja, hp.revision AS revision_picaje, UPPER(CONCAT(e_c.apellidos, ', ', e_c.nombre)) AS creado_por, hp.fh_creacion_picaje, UPPER(CONCAT(e_m.apellidos, ', ', e_m.nombre)) AS modificado_por, hp.fh_mod, c.jornada, c.duracion, s.siglas_prev AS subAsunto_sprev, s.subasunto AS subAsunto_num, s.siglas_post AS subAsunto_spost, tp.orden, hc.id_subcontrato, hp.id_hist_picaje, hp.id_subasunto, dp.id_desglose_picaje, dp.id_tipo_hora, hp.id_empleado_creacion, hp.id_empleado_mod, IF(ah.agrupacion_precio = 'Convencionales', IF(hcc.coste_hn IS NULL OR hcc.coste_hn = 0, IF(hccAnt.coste_hn IS NULL OR hccAnt.coste_hn = 0, 'Genericos', 'Cond.Anterior'), 'Gestoría'), IF(ah.agrupacion_precio = 'Extras', IF(hcc.coste_hen IS NULL OR hcc.coste_hen = 0, IF(hccAnt.coste_hen IS NULL OR hccAnt.coste_hen = 0, 'Genericos', 'Cond.Anterior'), 'Gestoría'), IF(ah.agrupacion_precio = 'Festivas', IF(hcc.coste_hef IS NULL OR hcc.coste_hef = 0, IF(hccAnt.coste_hef IS NULL OR hccAnt.coste_hef = 0,  'Genericos', 'Cond.Anterior'), 'Gestoría'), 0))) AS origen_coste, hc.id_historico_contrato " &
                "FROM historico_picajes AS hp " &
                "LEFT JOIN historico_contratos AS hc ON hp.id_historico_contrato = hc.id_historico_contrato " &
                "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                "LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hp.id_historico_contrato AND hp.f_picaje >= hcc.f_ini_condicion AND (hp.f_picaje <= hcc.f_fin_condicion OR hcc.f_fin_condicion IS NULL) " &
                "LEFT JOIN centros_cotizacion AS cc ON cc.id_centro_cotizacion = hc.id_centro_cotizacion " &
                "LEFT JOIN subasuntos AS s ON s.id_subasunto = hp.id_subasunto " &
                "LEFT JOIN asuntos AS a ON a.id_asunto = s.id_asunto " &
                "LEFT JOIN delegaciones AS d ON d.id_delegacion = a.id_delegacion_libro_asuntos " &
                "LEFT JOIN empleados AS e_c ON hp.id_empleado_creacion = e_c.cod_empleado LEFT JOIN empleados AS e_m ON hp.id_empleado_mod = e_m.cod_empleado " &
                "LEFT JOIN empleados AS e_p ON IFNULL(hc.cod_empleado, hp.id_empleado) = e_p.cod_empleado " &
                "LEFT JOIN tipos_horas AS tp ON dp.id_tipo_hora = tp.id_tipo_hora " &
                "LEFT JOIN agrupacion_tipos_horas AS ah ON tp.id_agrupacion_tipo_hora = ah.id_agrupacion_horas " &
                "LEFT JOIN contratos AS c ON c.cod_contrato = hc.id_contrato " &
                "LEFT JOIN contratos_centros_trabajo As cct ON cct.id_historico_contrato = hc.id_historico_contrato AND cct.f_inicio <= hp.f_picaje AND (hp.f_picaje <= cct.f_fin OR cct.f_fin IS NULL)" &
                "LEFT JOIN centros_trabajo As ct ON ct.id_centro_trabajo = cct.id_centro_trabajo " &
                "LEFT JOIN cuentas_cotizacion AS acc ON cc.id_cuenta_cotizacion = acc.id_cuenta_cotizacion LEFT JOIN delegaciones AS d_cc ON d_cc.id_delegacion = acc.id_delegacion " &
                "LEFT JOIN ( " &
                    "SELECT hcu.cod_empleado, s.f_picaje, hccu.* FROM historico_contratos AS hcu " &
                    "INNER JOIN historico_contratos_condiciones AS hccu ON hccu.id_historico_contrato = hcu.id_historico_contrato " &
                    "INNER JOIN ( " &
                        "SELECT hcs.cod_empleado, SUBSTRING_INDEX(GROUP_CONCAT(hcs.id_historico_contrato ORDER BY hccs.f_ini_condicion DESC), ',', 1) AS id_historico_contrato, psc.f_picaje, max(hccs.f_ini_condicion) AS max_f_ini_condicion FROM " &
                        "(SELECT IFNULL(hc.cod_empleado, hp.id_empleado) AS cod_empleado, hp.f_picaje, dp.id_tipo_hora, ah.agrupacion_precio FROM historico_picajes AS hp " &
                        "LEFT JOIN historico_contratos AS hc ON hp.id_historico_contrato = hc.id_historico_contrato " &
                        "LEFT JOIN historico_contratos_condiciones AS hcc ON hcc.id_historico_contrato = hp.id_historico_contrato AND hp.f_picaje >= hcc.f_ini_condicion AND (hp.f_picaje <= hcc.f_fin_condicion OR hcc.f_fin_condicion IS NULL) " &
                        "LEFT JOIN desglose_picaje AS dp ON dp.id_historico_picaje = hp.id_hist_picaje " &
                        "LEFT JOIN tipos_horas AS tp ON dp.id_tipo_hora = tp.id_tipo_hora " &
                        "LEFT JOIN agrupacion_tipos_horas AS ah ON tp.id_agrupacion_tipo_hora = ah.id_agrupacion_horas " &
                        "WHERE hp.f_picaje >= " & literalSql(fecha_inicio) & " AND hp.f_picaje <= " & literalSql(fecha_fin) & " AND ((ah.agrupacion_precio = 'Convencionales' AND hcc.coste_hn IS NULL) OR (ah.agrupacion_precio = 'Extras' AND hcc.coste_hen IS NULL) OR (ah.agrupacion_precio = 'Festivas' AND hcc.coste_hef IS NULL))) AS psc INNER JOIN historico_contratos AS hcs ON hcs.cod_empleado = psc.cod_empleado AND hcs.f_alta <= psc.f_picaje INNER JOIN historico_contratos_condiciones AS hccs ON hccs.id_historico_contrato = hcs.id_historico_contrato AND hccs.f_ini_condicion <= psc.f_picaje " &
                        "GROUP BY cod_empleado, psc.f_picaje " &
                    ") AS s ON s.id_historico_contrato = hcu.id_historico_contrato AND hccu.f_ini_condicion = s.max_f_ini_condicion " &
                ") AS hccAnt ON hccAnt.cod_empleado = e_p.cod_empleado AND hccAnt.f_picaje = hp.f_picaje " &
                "LEFT JOIN historico_condicionesPeriodos_defecto As pd ON pd.f_inicio <= hp.f_picaje AND (pd.f_fin IS NULL OR hp.f_picaje <= pd.f_fin) AND pd.G_R = 'R' AND IF(hc.d_i <> 'I' OR hc.d_i IS NULL, pd.d_i = 'D', pd.d_i = 'I') " &
                "WHERE hp.f_picaje >= " & literalSql(fecha_inicio) & " AND hp.f_picaje <= " & literalSql(fecha_fin) & " AND (" & condicional_centro & ") " & condicional_asunto &
            " ) AS s GROUP BY s.id_centro_cotizacion, s.id_centro_trabajo, " & separar_horas & "s.asunto_completo ORDER BY s.centro_cotizacion asc, s.centro_trabajo asc, s.delegacion asc, s.asunto_completo ASC, s.nombre_completo ASC, s.f_picaje ASC"

                ' The inner query prices each hour line by price group: the contract condition
                ' valid on the clocking date (hcc), else the latest earlier condition of the
                ' employee (hccAnt), else the default period rates (pd), else 0; a zero rate
                ' counts as missing. Example: 8 Extras hours with hcc.coste_hen 0 and
                ' hccAnt.coste_hen 15.5 give coste_hora 15.5, coste_picaje ROUND(8*15.5,2)=124.00
                ' and origen_coste 'Cond.Anterior'.
                Dim consultBD As MySqlDataReader = bd.consulta(consulta)
                Dim dt As New DataTable
                ' Loading into a DataTable reads every row up front, so the count used for
                ' progress is known before any sheet is written.
                dt.Load(consultBD)
                Dim nFilas As Integer = dt.Rows.Count
                ' Row counter handed to both sheet-writing methods; it rises by one for each data
                ' row written.
                Dim fila As Long = 0
                ' "0" marks that no key has been seen yet; it decides both whether a previous
                ' sheet must be reselected and which sheet becomes the main one.
                Dim clave_cc_ant As String = "0"
                Dim auxNombreSheet As String = ""
                Dim sheetPrincipal As String = ""
                Dim progreso As Double = 0
                ' Each row adds this share of 100 to the progress; 3 rows give 33.33333. For 0
                ' rows the division yields infinity, but the loop below is then skipped.
                Dim incremento As Double = Math.Round((100 / nFilas), 5, MidpointRounding.AwayFromZero)
                loader.loader.Text = "Generando..."
                If nFilas > 0 Then
                    For Each lect As DataRow In dt.Rows 'Recorro los registros obtenidos en la BBDD
                        ' The key is account and centre joined by "#", for example "12 Norte#5
                        ' Taller"; a missing account leaves only the centre, and a missing centre
                        ' leaves "12 Norte#".
                        Dim clave_cc As String = ""
                        If Not IsDBNull(lect("centro_trabajo")) Then 'Si el centro de trabajo está informado
                            clave_cc = lect("centro_trabajo")
                        End If
                        If Not IsDBNull(lect("cuenta_cotizacion")) Then 'Si la CC está informada
                            clave_cc = lect("cuenta_cotizacion") & "#" & clave_cc
                        End If
                        ' The query orders by account and centre, so rows sharing a key arrive
                        ' together and each key change is met once.
                        If clave_cc <> clave_cc_ant Then
                            If pestaña_por_centro Then 'Si no es la primera inserccion y hay una pestaña por centro selecciono la hoja anterior
                                If clave_cc_ant <> "0" Then
                                    ' Before a new sheet is added, the sheet just filled is made
                                    ' active and its A1 selected, so it is left scrolled to the
                                    ' top.
                                    oLibro.Worksheets(auxNombreSheet).select()
                                    oLibro.Worksheets(auxNombreSheet).Range("a1").Select()
                                End If
                            End If

                            auxNombreSheet = insertar_centro_costes(oLibro, dt, clave_cc, fila, pestaña_por_centro) 'Creo nueva hoja si se lo especifico (estrucutra de la hoja)
                            ' The sheet created for the first key is remembered as the one shown
                            ' when the file is opened.
                            If clave_cc_ant = "0" Then
                                sheetPrincipal = auxNombreSheet
                            End If
                        End If

                        insertar_asuntoCentro(oLibro, lect, fila, auxNombreSheet) 'Relleno los campos de asunto y horas

                        fila = fila + 1
                        clave_cc_ant = clave_cc
                        ' Rounded increments can add up past 100; with 6 rows, 6 x 16.66667 =
                        ' 100.00002, so the value is clamped before it reaches the progress bar.
                        progreso += incremento
                        If progreso > 100 Then
                            DirectCast(loader.loader, ProgressBar).Value = 100
                        Else
                            DirectCast(loader.loader, ProgressBar).Value = CInt(progreso)
                        End If
                        loader.loader.Text = DirectCast(loader.loader, ProgressBar).Value & "%"
                    Next
                    ' Removes the default sheet and activates the first report sheet so the file
                    ' opens there.
                    oLibro.Worksheets("Hoja1").Delete()
                    oLibro.Worksheets(sheetPrincipal).select()
                    oLibro.Worksheets(sheetPrincipal).Range("a1").Select()
                    ' The workbook is saved as .xlsx using the name chosen at the start, and the
                    ' folder is then opened for the user.
                    oLibro.SaveAs(ruta_directorio_documentos & "\" & nombre & ".xlsx")
                    abrirCarpeta(ruta_directorio_documentos)

                    tool.log(_auth_id, "", "Info", "El informe " & nombre & " se ha generado correctamente", "", True)
                    ' Alerts are turned off before closing so Excel does not prompt to save; the
                    ' workbook is released before the application, and both references are set to
                    ' Nothing so the COM objects can be freed.
                    oExcel.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    oExcel.Quit()
                    ReleaseComObject(oExcel)
                    oExcel = Nothing

                    ' The reader is closed only here, after dt.Load has consumed it.
                    consultBD.Close()

                    ' Ends Excel processes that were not in the list taken before the report
                    ' began.
                    cerrarExcelOcultos(excelPrevios)
                Else
                    ' With no rows, the same Excel and reader clean-up runs before the user is
                    ' told there is nothing to show, and no file is written.
                    oExcel.DisplayAlerts = False
                    oLibro.Close()
                    ReleaseComObject(oLibro)
                    oLibro = Nothing
                    oExcel.Quit()
                    ReleaseComObject(oExcel)
                    oExcel = Nothing
                    consultBD.Close()
                    cerrarExcelOcultos(excelPrevios)
                    MsgBox("No hay datos que mostrar", MsgBoxStyle.Information)
                End If
                loader.loader.Text = "Completado."
                bd.cerrarConexion()
                loader.Close()
                Return "0"
            Catch mEx As MySqlException
                ' Shows the database error with its MySQL error number; this branch neither closes
                ' the progress window nor returns a value explicitly.
                MsgBox(err.getError(_auth_id, Nothing, "MySqlException", mEx.Message, "Informe Coste Fases", Nothing, Nothing, mEx.Number), MsgBoxStyle.Critical)
            Catch ex As Exception
                ' For any other exception the progress window is closed and the exception text
                ' becomes the return value.
                loader.Close()
                MsgBox(err.getError(_auth_id, Nothing, "Exception", ex.Message, "Informe Coste Fases", Nothing, Nothing, 0), MsgBoxStyle.Critical)
                Return ex.Message
            End Try
        Else
            Dim mensaje As String = ""
            If nombre = "-1" Then
                mensaje = ""
            Else
                mensaje = "No se ha generado el informe nombre incorrecto"
            End If
            Return mensaje
        End If
    End Function
    ''' <summary>
    ''' Converts the value to text, escapes it with MySqlHelper.EscapeString and wraps it in single
    ''' quotes, so every value spliced into the query is a quoted SQL literal.
    ''' </summary>
    Private Function literalSql(ByVal valor As Object) As String
        Return "'" & MySqlHelper.EscapeString(Convert.ToString(valor)) & "'"
    End Function
    ''' <summary>
    ''' Copies the row's values from index 4 onward into columns starting at A, skipping the three
    ''' ids and the account text; centro_trabajo lands in column A and asunto in column B, followed
    ''' by tipo_hora when option H is on and then total_horas and coste_total. Each cell gets row
    ''' height 18, vertical centring and an autofit of its column.
    ''' </summary>
    Public Sub insertar_asuntoCentro(ByVal oLibro As Excel.Workbook, ByVal lect As DataRow, ByVal fila As Long, ByVal nombreHoja As String)
        For a = 4 To lect.ItemArray.Length - 1
            oLibro.Worksheets(nombreHoja).Cells(fila, a - 3).Value = lect.ItemArray(a)
            oLibro.Worksheets(nombreHoja).Cells(fila, a - 3).RowHeight = 18
            oLibro.Worksheets(nombreHoja).Cells(fila, a - 3).EntireColumn.AutoFit
            oLibro.Worksheets(nombreHoja).Cells(fila, a - 3).VerticalAlignment = Excel.Constants.xlCenter
        Next
    End Sub
End Class
