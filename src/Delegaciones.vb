' Loads the delegations of one company that are allowed to create asuntos, and exposes lookups
' between their ids and names. getDelegaciones queries delegaciones for the constructor's
' id_empresa where is_permitido_crear_asuntos = 1, sorted by name. It returns labels shaped "(id)
' name", and fills ids (id to a Hashtable of id and name) and dids (bare name to id). The getters
' only read these tables, so getDelegaciones must run first.
Imports System.Data.SqlClient
Imports MySqlConnector

Public Class Delegaciones
    Private todosDelegaciones As List(Of String)
    Private ids As New Hashtable()
    Private dids As New Hashtable()

    Private id_empresa As String = ""
    Private _auth_id As String = ""


    Sub New(id_empresa As String, _auth_id As String)
        Me.id_empresa = id_empresa
        Me._auth_id = _auth_id
    End Sub

    Public Function getDelegaciones() As List(Of String)

        Dim bd As New BindingSource()
        Dim datas As New Hashtable()

        Me.ids.Clear()

        Dim BaseDatos As BBDD = New BBDD

        If BaseDatos.isOpen = False Then
            BaseDatos.abrirConexion()
        End If

        ' id_empresa is escaped and defaulted to "" before it is placed inside the quoted literal.
        ' The WHERE on emp.id_empresa keeps only delegations with a matching company.
        Dim data As MySqlDataReader = BaseDatos.consulta("SELECT 
		                            d.delegacion,
		                            d.id_delegacion
                            FROM delegaciones AS d
                            LEFT JOIN empresas As emp ON emp.id_empresa = d.id_empresa
                            WHERE emp.id_empresa = '" & MySqlHelper.EscapeString(If(Me.id_empresa, "")) & "' AND d.is_permitido_crear_asuntos = 1 ORDER BY d.delegacion ASC")

        Me.todosDelegaciones = New List(Of String)

        While data.Read()

            Dim tmp As New Hashtable()
            tmp.Add("id_delegacion", data("id_delegacion"))
            tmp.Add("delegacion", data("delegacion"))

            If Not ids.ContainsKey(data("id_delegacion")) Then
                ids.Add(data("id_delegacion"), tmp)

                ' dids is keyed by the bare name, not by the "(id) name" label, so getI needs the
                ' name without its prefix. When names repeat, the first id read wins.
                If Not dids.ContainsKey(data("delegacion")) Then
                    dids.Add(data("delegacion"), data("id_delegacion"))
                End If
            End If


            Dim escribir As String = ""
            ' Because the label includes the id, the same name under two ids gives two list
            ' entries, for example "(3) Norte" and "(7) Norte".
            escribir = "(" & data("id_delegacion") & ") " & data("delegacion")
            If Not Me.todosDelegaciones.Contains(escribir) Then
                Me.todosDelegaciones.Add(escribir)
            End If
        End While

        bd.DataSource = datas

        data.Close()
        BaseDatos.cerrarConexion()

        Return Me.todosDelegaciones
    End Function

    Public Function getIds() As Hashtable
        Return Me.ids
    End Function
    Public Function getDIds() As Hashtable
        Return Me.dids
    End Function
    ''' <summary>
    ''' Returns Nothing for a name that is not in dids. dids is never cleared between calls.
    ''' </summary>
    Public Function getI(delegacion As String) As String
        Return Me.dids(delegacion)
    End Function
End Class
