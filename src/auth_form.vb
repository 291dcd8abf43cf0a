Imports System.ComponentModel
Imports System.Deployment.Application

''' <summary>
''' Login window: checks the email and password against the LDAP server in settings, and on success
''' opens Inicio_form with the authenticated employee id and hides itself.
''' </summary>
Public Class auth_form

    Private frml = New ventanaLoad
    Private Sub btn_autenticar_Click(sender As Object, e As EventArgs) Handles btn_autenticar.Click
        Dim tools As New Tools
        Dim err As New ControlErrores
        tools.CenterForm(Me, Me.ParentForm)

        ' Comparing a String with Nothing in VB treats an empty string as equal, so an empty field
        ' counts as missing.
        If (Me.email.Text <> Nothing And Me.password.Text <> Nothing) Then
            Dim vl As New autenticarLDAP()
            If vl.autenticarUsuarioLDAP("LDAP://",
                                        My.Settings.ServidorLDAP,
                                        Me.email.Text,
                                        Me.password.Text) Then
                tools.cargarTempo()

                Dim form As New Inicio_form()
                form._auth_id = vl.id_empleado_auth
                form._idsModificar = New List(Of String)
                form.Show()
                Me.Hide()
            Else
                ' A failed login only clears the password; the status text is not set here.
                Me.password.Text = ""
            End If
        Else
            Me.password.Text = ""
            Me.status.Text = err.getError(Nothing, Nothing, "Incompleted-Auth", Nothing, "Loging", Nothing, Nothing, 0)
        End If

    End Sub

    Private Sub auth_form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tools As New Tools
        Form.CheckForIllegalCrossThreadCalls = False
        tools.CenterForm(Me, Me.ParentForm)
        ' Prefills the Windows user name and puts the focus on the password box.
        Me.email.Text = Environment.UserName
        Me.password.Select()
        Me.status.Text = ""

    End Sub


    Private Sub auth_form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Enter runs the same path as the button; F1 opens help at index 0.
        If e.KeyCode = Keys.Enter Then
            btn_autenticar_Click(sender, e)
        ElseIf (e.KeyCode = Keys.F1) Then
            Dim nuevo As New VentanaAyuda
            Me.status.Text = ""
            nuevo.indice = 0
            nuevo.Show()
        End If

    End Sub

    Private Sub btn_entorno_Click(sender As Object, e As EventArgs) Handles btn_entorno.Click

        Dim form As New Entorno_form
        Me.status.Text = ""
        ' The typed email reaches the environment form through a shared field set before it is
        ' shown.
        Entorno_form._auth = Me.email.Text
        form.Show()
    End Sub

    ''' <summary>
    ''' Acts only under ClickOnce network deployment. A download or availability error ends the
    ''' check silently, and a found update is installed before the application restarts.
    ''' </summary>
    Sub InstallUpdateSyncWithInfo()

        Dim info As UpdateCheckInfo = Nothing

        If (ApplicationDeployment.IsNetworkDeployed) Then

            Dim ad As ApplicationDeployment = ApplicationDeployment.CurrentDeployment

            Try
                info = ad.CheckForDetailedUpdate()

            Catch dde As DeploymentDownloadException

                Return

            Catch ioe As InvalidOperationException

                ' This is thrown if ClickOnce is not available.

                Return

            End Try

            If (info.UpdateAvailable) Then

                Try

                    ad.Update()

                    Application.Restart()

                Catch dde As DeploymentDownloadException

                    ' Ignore; this generally not a successful update

                End Try

            End If

        End If

    End Sub


    Private Sub auth_form_HelpButtonClicked(sender As Object, e As CancelEventArgs) Handles Me.HelpButtonClicked
        Dim nuevo As New VentanaAyuda
        nuevo.indice = 0
        nuevo.Show()
    End Sub

    ''' <summary>
    ''' Any edit clears a previous status message.
    ''' </summary>
    Private Sub password_TextChanged(sender As Object, e As EventArgs) Handles password.TextChanged
        Me.status.Text = ""
    End Sub

    Private Sub email_TextChanged(sender As Object, e As EventArgs) Handles email.TextChanged
        Me.status.Text = ""
    End Sub

    Private Sub auth_form_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        ' Marks the Enter character (code 13) as handled, so it goes no further after KeyDown has
        ' already started the login.
        If (Asc(e.KeyChar) = 13) Then e.Handled = True
    End Sub

End Class
