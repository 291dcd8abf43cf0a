' Loads the cotización accounts of one company and exposes lookups between their ids and display
' labels. getCC queries cuentas_cotizacion for the constructor's id_empresa. It keeps only
' accounts whose delegation is linked to the employee code _auth_id, and returns labels "account
' (company)" in ascending order. While reading, it fills ids (id to a Hashtable of id and label)
' and cids (label to id). getIds, getCIds and getI only read these tables, so they hold nothing
' until getCC has run.
Imports System.Data.SqlClient
Imports MySqlConnector

Public Class CuentasCotizacion
    Private todosCC As List(Of String)
    Private ids As New Hashtable()
    Private cids As New Hashtable()

    Private id_empresa As String = ""
    Private _auth_id As String = ""


    Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    Public Function getCC() As List(Of String)

        Dim bd As New BindingSource()
        Dim datas As New Hashtable()

        Me.ids.Clear()

        Dim BaseDatos As BBDD = New BBDD

        If BaseDatos.isOpen = False Then
            BaseDatos.abrirConexion()
        End If

        ' Both values go through MySqlHelper.EscapeString, with Nothing replaced by "", before
        ' they are placed inside quoted SQL literals. The WHERE on emp.id_empresa drops any
        ' account with no matching company row.
        Dim data As MySqlDataReader = BaseDatos.consulta("SELECT
		                            c.id_cuenta_cotizacion,
		                            CONCAT(c.cuenta_cotizacion, ' (', emp.empresa, ')') AS cuenta_cotizacion
                            FROM cuentas_cotizacion AS c
                            LEFT JOIN empresas As emp ON emp.id_empresa = c.id_empresa
                            WHERE emp.id_empresa = '" & MySqlHelper.EscapeString(If(Me.id_empresa, "")) & "' AND c.id_delegacion IN (SELECT id_delegacion FROM relacion_empleado_delegacion WHERE cod_empleado = '" & MySqlHelper.EscapeString(If(Me._auth_id, "")) & "') ORDER BY c.cuenta_cotizacion ASC")

        Me.todosCC = New List(Of String)

        While data.Read()

            Dim tmp As New Hashtable()
            tmp.Add("id_cuenta_cotizacion", data("id_cuenta_cotizacion"))
            tmp.Add("cuenta_cotizacion", data("cuenta_cotizacion"))

            ' A label goes into cids only the first time its id appears, and only if no id holds
            ' it yet. If two ids share a label, getI returns the first id read.
            If Not ids.ContainsKey(data("id_cuenta_cotizacion")) Then
                ids.Add(data("id_cuenta_cotizacion"), tmp)

                If Not cids.ContainsKey(data("cuenta_cotizacion")) Then
                    cids.Add(data("cuenta_cotizacion"), data("id_cuenta_cotizacion"))
                End If
            End If


            Dim escribir As String = ""
            escribir = data("cuenta_cotizacion")
            ' Labels are deduplicated here, so the list can be shorter than ids. ids is cleared on
            ' each call, but cids keeps entries from earlier calls.
            If Not Me.todosCC.Contains(escribir) Then
                Me.todosCC.Add(escribir)
            End If
        End While

        bd.DataSource = datas

        data.Close()
        BaseDatos.cerrarConexion()

        Return Me.todosCC
    End Function

    Public Function getIds() As Hashtable
        Return Me.ids
    End Function
    Public Function getCIds() As Hashtable
        Return Me.cids
    End Function
    ''' <summary>
    ''' Returns Nothing for a label that is not in cids.
    ''' </summary>
    Public Function getI(cc As String) As String
        Return Me.cids(cc)
    End Function
End Class
