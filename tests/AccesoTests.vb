Imports System.Reflection

''' <summary>
''' Acceso, elección de entorno, ayuda y ventana principal, con el directorio
''' de stubs/ldap y sus usuarios "desarrollo" y "sinpermiso" (contraseña Cambiar123).
''' </summary>
Public Class AccesoTests

    ''' <summary>
    ''' Calls the protected OnKeyDown through reflection. Because the method is virtual, Invoke runs
    ''' any override the form has. This lets a key be pressed on a form that has no keyboard focus.
    ''' </summary>
    Private Shared Sub Pulsar(formulario As Form, tecla As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(formulario, {New KeyEventArgs(tecla)})
    End Sub

    ''' <summary>
    ''' Shows a new login form, fills both fields and presses Enter. It returns the form so the
    ''' caller can read its status text or check whether it is still visible.
    ''' </summary>
    Private Shared Function Entrar(usuario As String, contrasena As String, dialogos As Dialogos) As auth_form
        Dim login As New auth_form
        login.Show()
        login.email.Text = usuario
        login.password.Text = contrasena
        Pulsar(login, Keys.Enter)
        Return login
    End Function

    ''' <summary>
    ''' Returns the last listed open form of type T, or Nothing when none is open. This is how a
    ''' window opened by the code under test is reached.
    ''' </summary>
    Private Shared Function Abierta(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault()
    End Function

    <Fact>
    Public Sub ElegirPreproduccionCambiaLaBaseDeDatosDeBBDD()
        ' Entorno_form.entorno is shared, so the Finally puts Produccion back even when the
        ' assertion fails. Otherwise later tests would run against the Preproduccion database.
        Try
            Dim form As New Entorno_form
            form.Show()
            form.rb_preproduccion.Checked = True
            form.aceptar.PerformClick()
            Assert.Contains("database=Preproduccion;", New BBDD().conectionString)
        Finally
            Entorno_form.entorno = Entorno.Produccion
        End Try
        ' Checks the reset: with Produccion chosen again, a new BBDD builds its connection string
        ' for the intranet database.
        Assert.Contains("database=intranet;", New BBDD().conectionString)
    End Sub

    <Fact>
    Public Sub SinContrasenaAvisaDeCamposVacios()
        Using d As New Dialogos
            Dim login = Entrar("desarrollo", "", d)
            ' With an empty password, the expected message is read from the form's status label.
            Assert.Equal("Error de autenticación, compruebe que todos los campos estan rellenos.", login.status.Text)
            login.Close()
        End Using
    End Sub

    <Fact>
    Public Sub F1AbreLaAyudaDelLogin()
        Dim login As New auth_form
        login.Show()
        Pulsar(login, Keys.F1)
        Dim ayuda = Abierta(Of VentanaAyuda)()
        Assert.Equal("A-Ventana login", ayuda.ventanas.SelectedNode.Text)
        ayuda.Close()
        login.Close()
    End Sub

    <Fact>
    Public Sub UsuarioDelDirectorioEntraYVeLaVentanaPrincipal()
        ' Clears earlier rows with this message, so the poll below can only succeed on the row
        ' this login writes.
        Bd.Ejecutar("DELETE FROM log_picajes WHERE mensaje = 'El usuario desarrollo ha iniciado sesión'")
        Using d As New Dialogos
            Dim login = Entrar("desarrollo", "Cambiar123", d)
            Dim inicio = Abierta(Of Inicio_form)()
            ' A successful login is expected to add nothing to d.Textos, hide the login form and
            ' pass the employee code of the user's email to the main window as _auth_id.
            Assert.Empty(d.Textos)
            Assert.False(login.Visible)
            Assert.Equal(CLng(Bd.Valor("SELECT cod_empleado FROM empleados WHERE email = 'desarrollo@empresa-ejemplo.example'")), inicio._auth_id)
            inicio.Hide()
            login.Dispose()
        End Using
        ' El registro se escribe en otro hilo.
        For i As Integer = 1 To 50
            ' Polls up to 50 times with 100 ms pauses, about five seconds, and returns as soon as
            ' a row appears.
            If CInt(Bd.Valor("SELECT COUNT(*) FROM log_picajes WHERE mensaje = 'El usuario desarrollo ha iniciado sesión'")) > 0 Then Return
            Threading.Thread.Sleep(100)
        Next
        Assert.Fail("No se registró el inicio de sesión en log_picajes")
    End Sub

    <Theory>
    <InlineData("desarrollo", "Mala", "Error de autenticación para desarrollo, usuario o contraseña incorrectos.")>
    <InlineData("sinpermiso", "Cambiar123", "no tienes permiso para acceder")>
    Public Sub AccesoRechazadoMuestraElMensajeDelCodigo(usuario As String, contrasena As String, mensaje As String)
        Using d As New Dialogos
            Dim login = Entrar(usuario, contrasena, d)
            ' Exactly one text, this one, is expected, and the login form stays visible for
            ' another try.
            Assert.Equal({mensaje}, d.Textos)
            Assert.True(login.Visible)
            login.Close()
        End Using
    End Sub

    <Fact>
    Public Sub VentanaPrincipalCargaAlertasYEmpresasDelUsuario()
        Dim inicio As New Inicio_form
        inicio._auth_id = CLng(Bd.Valor("SELECT cod_empleado FROM empleados WHERE email = 'desarrollo@empresa-ejemplo.example'"))
        inicio.getAlertas()
        ' getAlertas fills _miCnf under each alert code; for this user, alert C is expected at
        ' state "3" with the description stored in alertas_picajes.
        Assert.Equal("3", inicio._miCnf("C")("id_estado_alerta"))
        Assert.Equal(Bd.Valor("SELECT descripcion FROM alertas_picajes WHERE cod_alerta = 'C'"), inicio._miCnf("C")("alerta"))
        ' Companies sit in _miCnf under "empresa" followed by the id, so the selected company must
        ' have its own entry whose id_empresa equals empresa_sel.
        Assert.Equal(inicio.empresa_sel, inicio._miCnf("empresa" & inicio.empresa_sel)("id_empresa"))
    End Sub
End Class
