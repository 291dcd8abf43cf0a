Imports System.DirectoryServices

''' <summary>
''' Binds to LDAP with the user's own credentials, then looks the user up in empleados and checks
''' permissions. Only when every check passes does it return True, leaving id_empleado_auth set.
''' </summary>
Public Class autenticarLDAP
    ''' <summary>
    ''' Stays 0 when no employee row matches. If several rows match, the last one read wins.
    ''' </summary>
    Public id_empleado_auth As Long
    ''' <summary>
    ''' Set to True as soon as the LDAP bind succeeds, even if the later permission check denies
    ''' access.
    ''' </summary>
    Public validado As Boolean = False
    Private tool As Tools = New Tools()
    Private err As ControlErrores = New ControlErrores()
    Private permisos As Hashtable = New Hashtable()

    Public Function autenticarUsuarioLDAP(path As String, dominio As String, email As String, contrasena As String) As Boolean
        Dim dc As String = "dc=empresa-ejemplo,dc=example"
        Dim uid_user As String = ""
        Dim dominio_email As String = ""

        ' The part before @ becomes the uid. Only the first two dot-separated labels of the domain
        ' are used, both for the dc path and for the email searched in empleados. Without @, a
        ' fixed default domain is used.
        If email.Contains("@") Then
            Dim separar_email() As String = Split(email, "@")
            Dim separar_email_dominio() As String = Split(separar_email(1), ".")
            dc = "dc=" & separar_email_dominio(0) & "," & "dc=" & separar_email_dominio(1)
            uid_user = separar_email(0)
            dominio_email = separar_email_dominio(0) & "." & separar_email_dominio(1)
        Else
            uid_user = email
            dominio_email = "empresa-ejemplo.example"
        End If

        Dim username As String = "uid=" & uid_user & ",ou=people," & dc
        ' Creating the DirectoryEntry does not contact the server. The bind happens at
        ' RefreshCache.
        Dim ldapConnection As DirectoryEntry = New DirectoryEntry("LDAP://" & dominio, username, contrasena, AuthenticationTypes.None)

        Try
            Dim bbdd As BBDD = New BBDD()
            If Not bbdd.isOpen() Then
                bbdd.abrirConexion()
            End If

            ' Wrong credentials make this throw, and the general Catch reports the error and
            ' returns False.
            ldapConnection.RefreshCache()
            Me.validado = True

            Dim reader As MySqlConnector.MySqlDataReader = bbdd.consulta("SELECT cod_empleado, IFNULL(is_activo_doraemon, 0) AS is_activo_doraemon FROM empleados WHERE email = '" & MySqlConnector.MySqlHelper.EscapeString(uid_user & "@" & dominio_email) & "'")
            Dim is_activo_doraemon As Integer = 0
            While reader.Read
                id_empleado_auth = Long.Parse(reader("cod_empleado"))
                is_activo_doraemon = Integer.Parse(reader("is_activo_doraemon"))
            End While

            permisos = tool.getPermisos(id_empleado_auth)
            ' Access is denied when the permission _acceso_nobita is missing, is_activo_doraemon
            ' is 0, or no employee was found.
            If Not permisos.ContainsValue("_acceso_nobita") Or is_activo_doraemon = 0 Or id_empleado_auth <= 0 Or IsNothing(id_empleado_auth) Then
                MsgBox("no tienes permiso para acceder", MsgBoxStyle.Critical)
                autenticarUsuarioLDAP = False
            Else
                reader.Close()
                bbdd.cerrarConexion()
                tool.log(id_empleado_auth, "", "Info", "El usuario " & uid_user & " ha iniciado sesión", "", True)

                autenticarUsuarioLDAP = True
            End If


        Catch usrEx As MySqlConnector.MySqlException
            MsgBox(err.getError(id_empleado_auth, Nothing, "MySqlException", usrEx.Message, "Loging", Nothing, Nothing, usrEx.Number), MsgBoxStyle.Critical)
            autenticarUsuarioLDAP = False

        Catch ex As Exception
            MsgBox(err.getError(id_empleado_auth, uid_user, "Auth", ex.Message, "Loging", Nothing, Nothing, 0), MsgBoxStyle.Critical)
            autenticarUsuarioLDAP = False
        End Try

    End Function
End Class
