Public Class FileManager

    Private path As String = My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.SpecialDirectories.MyDocuments, My.Settings.CarpetaInformes)
    Private path2 As String = ""
    Private tool As New Tools

    Private Sub FileManager_Load(sender As Object, e As EventArgs) Handles Me.Load
        tool.CenterForm(Me, ParentForm)
        ' The reports create the folder when they save; before the first one it may not exist yet.
        If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)

        For Each file_report As String In My.Computer.FileSystem.GetFiles(path)
            ' Count - 2 is index 0, the excel.png icon, only while ImageList1 holds exactly its
            ' two images in that order.
            ListView1.Items.Add(IO.Path.GetFileName(file_report), ImageList1.Images.Count - 2)
        Next

        For Each folder_report As String In My.Computer.FileSystem.GetDirectories(path)
            ' Count - 1 is index 1, the folder.png icon.
            ListView1.Items.Add(IO.Path.GetFileName(folder_report), ImageList1.Images.Count - 1)
        Next

        BringToFront()
    End Sub


    Private Sub FileManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose(True)
    End Sub

    Private Sub ListView1_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' This also fires on deselection, so path2 holds the last item whose selection changed,
        ' built from the current folder.
        path2 = path + "\" + e.Item.Text
    End Sub

    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDoubleClick
        ' Folders are checked first. An empty path2 matches neither and ends in the last message.
        If My.Computer.FileSystem.DirectoryExists(path2) Then 'Compruebo si es carpeta
            ' The entered folder becomes the base for later selections.
            path = path2
            ListView1.Clear()

            For Each file_report As String In My.Computer.FileSystem.GetFiles(path) 'Recorro los archivos
                ListView1.Items.Add(IO.Path.GetFileName(file_report), ImageList1.Images.Count - 2) 'Recupero solo el nombre del archivo (sin la ruta)
            Next

            For Each folder_report As String In My.Computer.FileSystem.GetDirectories(path) 'Recorro las carpetas
                ListView1.Items.Add(IO.Path.GetFileName(folder_report), ImageList1.Images.Count - 1) 'Recupero solo el nombre de la carpeta (sin la ruta)
            Next

        ElseIf My.Computer.FileSystem.FileExists(path2) Then 'Compruebo si es archivo
            Try
                ' Disposing the process object releases its handle; the opened application keeps
                ' running.
                Using p As New Process
                    Dim psi As New ProcessStartInfo(path2)
                    ' The shell opens the file in the application tied to its extension.
                    psi.UseShellExecute = True
                    psi.WindowStyle = ProcessWindowStyle.Normal
                    p.StartInfo = psi
                    p.Start()
                End Using

            Catch ex As Exception
                MsgBox("Error al abrir fichero" + ex.Message, vbExclamation)
            End Try
        Else
            MsgBox("Error al abrir fichero.")
        End If

    End Sub
End Class
