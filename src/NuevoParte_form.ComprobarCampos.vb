Partial Public Class NuevoParte_form
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks a new hours record and returns False at the first failing check. Alerts whose state
    ''' is not handled in a Select Case never stop the save. When segundoPlano is True, the
    ''' required-field checks run without messages and every configurable alert is skipped.
    ''' </summary>
    Private Function comprobarCampos(mult As Boolean, empleadosApicar As List(Of String), fechasApicar As List(Of String), horas As Hashtable, asuntoS As String, segundoPlano As Boolean, responsableSelect As String) As Boolean
        ' The checks run in a fixed order: employees, dates, date validity, responsible, subject
        ' and hours, then the configurable alerts. Each required-field failure shows its message
        ' only in the foreground and returns False at once.
        If empleadosApicar.Count = 0 Then
            If Not segundoPlano Then
                MsgBox("No hay empleados seleccionados", MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        If fechasApicar.Count = 0 Then
            If Not segundoPlano Then
                MsgBox("No se han añadido fechas", MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        ' Every date string must pass IsDate, or the record is rejected.
        For Each fecha In fechasApicar
            ' IsDate reads each string with the current culture, so whether a given text passes
            ' depends on the machine's date settings.
            If Not (IsDate(fecha)) Then
                If Not segundoPlano Then
                    MsgBox("Fecha inválida", MsgBoxStyle.Critical)
                End If
                Return False
            End If
        Next

        ' The responsableSelect parameter shadows the form field of the same name, so the caller's
        ' value is what gets checked here.
        If responsableSelect = "" Then
            If Not segundoPlano Then
                MsgBox("No se ha añadido un responsable", MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        ' Also rejects a subject whose first hyphen is its last character, such as "12-", because
        ' nothing follows the prefix.
        If asuntoS = "" OrElse asuntoS = Nothing OrElse asuntoS.IndexOf("-") = asuntoS.Length - 1 Then
            If Not segundoPlano Then
                MsgBox("Falta el asunto", MsgBoxStyle.Exclamation)
            End If
            Return False
        End If

        ' checkHoras is set to True and never changed, so the hours alerts below depend only on
        ' segundoPlano.
        Dim checkHoras As Boolean = True
        ' An empty horas table is a required-field failure, so it is rejected even in background
        ' mode.
        If horas.Count = 0 Then
            If Not segundoPlano Then
                MsgBox("No hay horas imputadas", MsgBoxStyle.Exclamation)
            End If
            Return False
        Else
            ' In background mode this whole block and the later alert block are skipped. Once the
            ' required fields pass, the function returns True without running any alert.
            If checkHoras And Not segundoPlano Then
                ' Both totals start at 0 on every call, so hours from an earlier attempt are not
                ' carried over.
                Dim horasNormales, horasExtras As Double
                horasNormales = 0.0
                horasExtras = 0.0

                Dim superadoLimite As Integer
                Dim horasFest As Boolean

                ' Each horas entry is a DictionaryEntry whose Value is indexed by "grupo" and
                ' "valor". The hour fields in camposHoras are indexed by "id_grupo" and "campo"
                ' instead.
                Dim _enumerator As IEnumerator = horas.GetEnumerator()
                Dim row As DictionaryEntry
                While _enumerator.MoveNext()
                    row = CType(_enumerator.Current, DictionaryEntry)

                    ' Only groups 1, 5 and 6 are summed; other groups are ignored. An empty value
                    ' counts as 0.
                    If row.Value("grupo") = 1 Then
                        ' Double.Parse uses the current culture, so "." is swapped for ",". For
                        ' example, "7.5" becomes "7,5" and reads as 7.5 where comma is the decimal
                        ' separator.
                        horasNormales += Double.Parse(IIf(row.Value("valor") = "", 0, row.Value("valor").Replace(".", ",")))
                    ElseIf row.Value("grupo") = 5 Or row.Value("grupo") = 6 Then
                        ' For example, "8" in group 1, "2.5" in group 5 and "1" in group 6 give
                        ' horasNormales 8 and horasExtras 3.5.
                        horasExtras += Double.Parse(IIf(row.Value("valor") = "", 0, row.Value("valor").Replace(".", ",")))
                    End If
                End While


                ' The normal-hours total is passed as text formatted by the current culture. Only
                ' a result of 1 raises alert "C"; 2 does nothing.
                superadoLimite = comprobarHorasNormalesMax(empleadosApicar, fechasApicar, horasNormales.ToString)
                If superadoLimite = 1 Then
                    If Not segundoPlano Then
                        ' Each alert reads its state from _miCnf by letter. State "4" shows a
                        ' critical message and blocks. State "3" asks and blocks unless the answer
                        ' is Yes. State "2" highlights fields and blocks only the first attempt.
                        Select Case _miCnf("C")("id_estado_alerta")
                            Case "4"
                                MsgBox(_miCnf("C")("alerta"), MsgBoxStyle.Critical)
                                ' A blocking result ends the call here, so the holiday, subject,
                                ' employee and calendar alerts are not reached on this attempt.
                                Return False

                            Case "3"
                                Dim continuar As MsgBoxResult = MsgBox(_miCnf("C")("alerta") & " ¿Quieres continuar?", MsgBoxStyle.YesNo)

                                ' Any answer other than Yes blocks; Yes continues with the holiday
                                ' check.
                                If continuar <> MsgBoxResult.Yes Then
                                    Return False
                                End If

                            Case "2"
                                ' Marks every group-1 hour field in light red as the state "2"
                                ' warning.
                                Dim _enumeratorx As IEnumerator = Me.camposHoras.GetEnumerator()
                                Dim rowx As DictionaryEntry
                                While _enumeratorx.MoveNext()
                                    rowx = CType(_enumeratorx.Current, DictionaryEntry)
                                    If rowx.Value("id_grupo") = 1 Then
                                        rowx.Value("campo").BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                End While

                                ' Second attempt under state "2". These fields go back to the
                                ' fixed grey used here, while the other alerts reset to
                                ' Color.Empty.
                                If Me.alertaActiva Then
                                    Dim _enumeratorz As IEnumerator = Me.camposHoras.GetEnumerator()
                                    Dim rowz As DictionaryEntry
                                    While _enumeratorz.MoveNext()
                                        rowz = CType(_enumeratorz.Current, DictionaryEntry)
                                        If rowz.Value("id_grupo") = 1 Then
                                            rowz.Value("campo").BackColor = Color.FromArgb(231, 227, 226)
                                        End If
                                    End While
                                    Me.alertaActiva = False
                                Else
                                    ' alertaActiva is one form-level flag shared by every state
                                    ' "2" alert. The first time this alert fires, it sets the flag
                                    ' and stops the save; on the next attempt the flag is found
                                    ' set, the highlight is cleared and the save goes on. Because
                                    ' the flag is shared, a flag left set by one alert lets the
                                    ' next state "2" alert reached pass on its first hit.
                                    Me.alertaActiva = True
                                    Return False
                                End If
                        End Select
                    Else
                        Return False
                    End If

                ElseIf superadoLimite = 2 Then
                End If

                ' The holiday check uses Me.emplPick, not the empleadosApicar list.
                horasFest = comprobarFechaFestiva2(fechasApicar, Me.emplPick)

                ' Alert "A" applies only when normal hours fall on a holiday.
                If horasFest And horasNormales > 0 Then
                    If Not segundoPlano Then
                        Select Case _miCnf("A")("id_estado_alerta")
                            Case "4"
                                MsgBox(_miCnf("A")("alerta"), MsgBoxStyle.Critical)
                                Return False

                            Case "3"
                                Dim continuar As MsgBoxResult = MsgBox(_miCnf("A")("alerta") & " ¿Quieres continuar?", MsgBoxStyle.YesNo)

                                If continuar <> MsgBoxResult.Yes Then
                                    Return False
                                End If

                            ' State "2" for this alert marks both the group-1 hour fields and the
                            ' date, since the alert concerns normal hours on a holiday date.
                            Case "2"
                                Dim _enumeratorx As IEnumerator = Me.camposHoras.GetEnumerator()
                                Dim rowx As DictionaryEntry
                                While _enumeratorx.MoveNext()
                                    rowx = CType(_enumeratorx.Current, DictionaryEntry)
                                    If rowx.Value("id_grupo") = 1 Then
                                        rowx.Value("campo").BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                End While

                                ' With several dates the date summary label is highlighted; with a
                                ' single date, the day field is highlighted.
                                If mult Then
                                    Me.info_fechas.BackColor = Color.FromArgb(255, 204, 204)
                                Else
                                    Me.dia.BackColor = Color.FromArgb(255, 204, 204)
                                End If


                                If Me.alertaActiva Then
                                    Dim _enumeratorz As IEnumerator = Me.camposHoras.GetEnumerator()
                                    Dim rowz As DictionaryEntry
                                    While _enumeratorz.MoveNext()
                                        rowz = CType(_enumeratorz.Current, DictionaryEntry)
                                        If rowz.Value("id_grupo") = 1 Then
                                            rowz.Value("campo").BackColor = Color.Empty
                                        End If
                                    End While

                                    If mult Then
                                        Me.info_fechas.BackColor = Color.Empty
                                    Else
                                        Me.dia.BackColor = Color.Empty
                                    End If
                                    Me.alertaActiva = False
                                Else
                                    ' As with alert "C", a first hit stops the save, and the next
                                    ' attempt clears the red highlight and continues.
                                    Me.alertaActiva = True
                                    Return False
                                End If
                        End Select
                    Else
                        Return False
                    End If
                End If

                ' Alert "F" needs holiday dates with extra hours, plus existing holiday hours for
                ' the sub-subject of Me.AsuntoSel, rather than the asuntoS parameter.
                If horasFest And horasExtras > 0 Then
                    ' Looks for existing holiday hours of the selected employees on these dates.
                    ' The sub-subject id comes from asuntos_ids, so Me.AsuntoSel must be a key
                    ' there when this line runs.
                    Dim hayhorasFest As Boolean = comprobarSiTengoHorasFestivas(empleadosApicar, fechasApicar, Me.asuntos_ids(Me.AsuntoSel)("id_subasunto"))

                    ' Without such existing hours, extra hours on a holiday raise no alert.
                    If hayhorasFest Then
                        If Not segundoPlano Then
                            Select Case _miCnf("F")("id_estado_alerta")
                                Case "4"
                                    MsgBox(_miCnf("F")("alerta"), MsgBoxStyle.Critical)
                                    Return False

                                Case "3"
                                    Dim continuar As MsgBoxResult = MsgBox(_miCnf("F")("alerta") & " ¿Quieres continuar?", MsgBoxStyle.YesNo)

                                    If continuar <> MsgBoxResult.Yes Then
                                        Return False
                                    End If

                                Case "2"

                                    Dim _enumerator3 As IEnumerator = Me.camposHoras.GetEnumerator()
                                    Dim row3 As DictionaryEntry
                                    While _enumerator3.MoveNext()
                                        row3 = CType(_enumerator3.Current, DictionaryEntry)
                                        ' Only enabled extra-hour fields are highlighted and later
                                        ' cleared.
                                        If row3.Value("campo").Enabled Then
                                            ' Groups 5 and 6 are the same groups summed into
                                            ' horasExtras above.
                                            If row3.Value("id_grupo") = 5 Or row3.Value("id_grupo") = 6 Then
                                                row3.Value("campo").BackColor = Color.FromArgb(255, 204, 204)
                                            End If
                                        End If
                                    End While

                                    ' The date highlight follows the same single-date or
                                    ' multiple-date rule as alert "A".
                                    If mult Then
                                        Me.info_fechas.BackColor = Color.FromArgb(255, 204, 204)
                                    Else
                                        Me.dia.BackColor = Color.FromArgb(255, 204, 204)
                                    End If


                                    If Me.alertaActiva Then
                                        Dim _enumerator2 As IEnumerator = Me.camposHoras.GetEnumerator()
                                        Dim row2 As DictionaryEntry
                                        While _enumerator2.MoveNext()
                                            row2 = CType(_enumerator2.Current, DictionaryEntry)
                                            If row2.Value("campo").Enabled Then
                                                If row2.Value("id_grupo") = 5 Or row2.Value("id_grupo") = 6 Then
                                                    row2.Value("campo").BackColor = Color.Empty
                                                End If
                                            End If
                                        End While

                                        If mult Then
                                            Me.info_fechas.BackColor = Color.Empty
                                        Else
                                            Me.dia.BackColor = Color.Empty
                                        End If

                                        Me.alertaActiva = False
                                    Else
                                        Me.alertaActiva = True
                                        Return False
                                    End If
                            End Select
                        Else
                            Return False
                        End If
                    End If
                End If
            End If


            ' The closed-subject, employee-conflict and calendar alerts run only after the hours
            ' alerts have passed.
            If Not segundoPlano Then
                ' Looks up the subject by the asuntoS text, so that key must exist in asuntos_ids.
                If Me.asuntos_ids(asuntoS)("estado_asunto_libro") = "Cerrado" Then
                    ' A subject whose estado_asunto_libro is "Cerrado" raises alert "B"; any other
                    ' state passes without a message.
                    Select Case _miCnf("B")("id_estado_alerta")
                        Case "4"
                            MsgBox(_miCnf("B")("alerta"), MsgBoxStyle.Critical)
                            ' A closed subject blocks the save here, before the employee-state and
                            ' calendar checks run.
                            Return False

                        Case "3"
                            Dim continuar As MsgBoxResult = MsgBox(_miCnf("B")("alerta") & " ¿Quieres continuar?", MsgBoxStyle.YesNo)

                            If continuar <> MsgBoxResult.Yes Then
                                Return False
                            End If

                        Case "2"
                            ' State "2" for this alert marks the h_normales box and the subject
                            ' box, not the hour fields from camposHoras.
                            h_normales.BackColor = Color.FromArgb(255, 204, 204)
                            asunto.BackColor = Color.FromArgb(255, 204, 204)


                            If Me.alertaActiva Then
                                h_normales.BackColor = Color.Empty
                                asunto.BackColor = Color.Empty

                                Me.alertaActiva = False
                            Else
                                Me.alertaActiva = True
                                Return False
                            End If
                    End Select
                End If

                ' "-1" means no conflict. Any other value is conflict text, shown in the
                ' confirmation message.
                Dim infoConflictos As String = comprobarEstadoEmpleados(empleadosApicar)
                ' Any text other than "-1", including an empty string, is treated as a conflict.
                If infoConflictos <> "-1" Then
                    Select Case _miCnf("E")("id_estado_alerta")
                        Case "4"
                            MsgBox(_miCnf("E")("alerta"), MsgBoxStyle.Critical)
                            Return False

                        Case "3"
                            ' Unlike the other alerts, this confirmation includes the conflict
                            ' text after the configured message.
                            Dim continuar As MsgBoxResult = MsgBox(_miCnf("E")("alerta") & ", conflicto con : " & infoConflictos & " ¿Quieres continuar?", MsgBoxStyle.YesNo)

                            If continuar <> MsgBoxResult.Yes Then
                                Return False
                            End If

                        Case "2"
                            ' Only the employee box is highlighted. With state "2", the next
                            ' attempt clears it and goes on.
                            Me.empleados.BackColor = Color.FromArgb(255, 204, 204)

                            If Me.alertaActiva Then
                                Me.empleados.BackColor = Color.Empty
                                Me.alertaActiva = False
                            Else
                                Me.alertaActiva = True
                                Return False
                            End If
                    End Select
                End If

                ' "1" means the calendar matches. Any other value is shown in brackets in the
                ' message.
                Dim infoCalendario As String = comprobarHorasCalendario(empleadosApicar)
                ' Any text other than "1", including an empty string, raises alert "J".
                If infoCalendario <> "1" Then
                    ' Alert "J" has no state "2" branch, so a highlight setting lets the record
                    ' through.
                    Select Case _miCnf("J")("id_estado_alerta")
                        Case "4"
                            MsgBox(_miCnf("J")("alerta") & " (" & infoCalendario & ")", MsgBoxStyle.Critical)
                            Return False

                        Case "3"
                            ' A Yes here is the last confirmation, after which the function
                            ' reaches Return True.
                            Dim continuar As MsgBoxResult = MsgBox(_miCnf("J")("alerta") & " (" & infoCalendario & "), ¿Quieres continuar?", MsgBoxStyle.YesNo)

                            If continuar <> MsgBoxResult.Yes Then
                                Return False
                            End If
                    End Select
                End If
            End If
            ' Reached only when every check passed or the user confirmed each alert.
            Return True
        End If

    End Function

End Class
