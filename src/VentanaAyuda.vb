''' <summary>
''' Builds a help window whose left tree lists the application's windows plus a keyboard-shortcut
''' page, and whose rich text box shows the help text for the chosen entry. On load the tree is
''' filled, then the node picked by indice is selected and its text is drawn by calling the click
''' handler directly. The click handler clears the text box, routes on the node's letter prefix to
''' one pintar method, and locks the box again when done. Each pintar method writes its title
''' through insertarTitulo, appends its body and optional pasted images, then reformats the body and
''' bolds key phrases with ponerNegrita.
''' </summary>
Public Class VentanaAyuda
    ''' <summary>
    ''' Chooses which tree node is shown when the form loads. The caller must set it before the form
    ''' is shown, because it is read only in the Load handler.
    ''' </summary>
    Public indice As Integer
    Private Sub VentanaAyuda_Load(sender As Object, e As EventArgs) Handles Me.Load
        CheckForIllegalCrossThreadCalls = False
        Dim tool As New Tools
        tool.CenterForm(Me, Me.ParentForm)
        ' The tree must be filled before the Nodes(...) lookups below, since those index into the
        ' collection built here.
        cargarArbol()
        ' An indice of 2 opens the last node, index 10 ("K-Atajos de teclado"), instead of node 2;
        ' every other value is used directly as a node index.
        If indice = 2 Then
        ventanas.SelectedNode = ventanas.Nodes(10)
        ' Setting SelectedNode only highlights the node and does not raise NodeMouseClick, so the
        ' handler is called by hand to fill the text box. The handler reads only e.Node, so the
        ' Nothing button, click count and coordinates have no effect.
        ventanas_NodeMouseClick(ventanas.Nodes(10), New TreeNodeMouseClickEventArgs(ventanas.Nodes(10), Nothing, Nothing, Nothing, Nothing))
        Else
            ' Any indice outside 0 to 10 has no matching node, and the Nodes lookup throws an
            ' out-of-range exception before anything is drawn.
            ventanas.SelectedNode = ventanas.Nodes(indice)
            ventanas_NodeMouseClick(ventanas.Nodes(indice), New TreeNodeMouseClickEventArgs(ventanas.Nodes(indice), Nothing, Nothing, Nothing, Nothing))
        End If
    End Sub

    ''' <summary>
    ''' Adds the eleven root nodes in a fixed order. Their positions are the indexes used by indice
    ''' in the Load handler, and their letter prefixes are what the click handler matches on, so
    ''' inserting a node shifts every later index and a new letter also needs a branch there. Each
    ''' call adds the nodes again, so calling it twice would duplicate the list.
    ''' </summary>
    Public Sub cargarArbol()
        ventanas.Nodes.Add("A-Ventana login")
        ventanas.Nodes.Add("B-Ventana inicio")
        ventanas.Nodes.Add("C-Ventana picaje de parte individual")
        ventanas.Nodes.Add("D-Ventana picaje de parte múltiple")
        ventanas.Nodes.Add("E-Ventana creación de subasuntos")
        ventanas.Nodes.Add("F-Ventana resumen picajes")
        ventanas.Nodes.Add("G-Ventana creación de calendarios")
        ventanas.Nodes.Add("H-Ventana informes")
        ventanas.Nodes.Add("I-Ventana histórico empleado")
        ventanas.Nodes.Add("J-Ventana configuración de alertas")
        ' This is node index 10, the one opened for indice 2.
        ventanas.Nodes.Add("K-Atajos de teclado")
    End Sub

    ''' <summary>
    ''' Rebuilds the whole help text for the clicked node. The text box is cleared first, so each
    ''' pintar method starts from an empty document, and insertarTitulo relies on that when it
    ''' formats from position 0.
    ''' </summary>
    Private Sub ventanas_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles ventanas.NodeMouseClick
        ' One regular 11-point font is made per click and passed to the chosen pintar method,
        ' which applies it to the body. Bold passages then get a separate bold font through
        ' ponerNegrita.
        Dim fuente As New Font("Times New Roman", 11, FontStyle.Regular)
        texto_informativo.Clear()
        ' The box is made editable while the pintar methods write. Paste in insertarImagen is a
        ' user-style edit and needs a box that is not read-only; the box is locked again at the
        ' end.
        texto_informativo.ReadOnly = False
        ' Nodes are matched by whether the text contains "A-", "B-" and so on, tested in this
        ' order, and the first match wins. No node text contains a second letter-dash pair, so
        ' each node reaches exactly one branch; text matching none leaves the box empty.
        If (e.Node.Text.Contains("A-")) Then
            ' Split at "-" and element 1 give the text after the prefix, for example "A-Ventana
            ' login" becomes "Ventana login", which is then drawn as the title. Node text without
            ' a dash would make element 1 out of range.
            pintar1(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("B-")) Then
            pintar2(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("C-")) Then
            pintar3(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("D-")) Then
            pintar4(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("E-")) Then
            pintar5(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("F-")) Then
            pintar6(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("G-")) Then
            pintar7(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("H-")) Then
            pintar8(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("I-")) Then
            pintar9(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("J-")) Then
            pintar10(e.Node.Text.Split("-")(1), fuente)
        ElseIf (e.Node.Text.Contains("K-")) Then
            pintar11(e.Node.Text.Split("-")(1), fuente)
        End If
        ' Puts the caret at the start with nothing selected. This clears the last selection left
        ' by the formatting or bolding calls, so the reader doesn't see a highlighted phrase.
        texto_informativo.Select(0, 0)
        ' Locks the box so the reader can't edit the help text. The next click unlocks it again
        ' before rebuilding.
        texto_informativo.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Inserts a scaled copy of an image at the caret and sets the alignment of the paragraph it
    ''' lands in. Callers use it right after AppendText, which leaves the caret at the end, so the
    ''' image appears in sequence with the text.
    ''' </summary>
    Private Sub insertarImagen(img As Bitmap, tamañoX As Integer, tamañoY As Integer, aligment As HorizontalAlignment)
        ' The Bitmap(Image, Size) constructor draws the source into a new bitmap of exactly
        ' tamañoX by tamañoY pixels, so the stored image's aspect ratio is not kept. For example,
        ' 300 by 200 is used for the screenshot in pintar2 and 15 by 15 for the icons.
        Dim mybitmap As New Bitmap(img, New Size(tamañoX, tamañoY))
        ' The rich text box has no direct image-insert call here, so the image goes onto the
        ' system clipboard and Paste puts it into the text.
        Clipboard.SetImage(mybitmap)
        texto_informativo.Paste()
        ' Alignment belongs to the whole paragraph holding the caret. An inline icon therefore
        ' shares its line's alignment, and a later block reformat by the caller can override it.
        texto_informativo.SelectionAlignment = aligment
        ' The clipboard is emptied after pasting, so the scaled image does not stay on it.
        Clipboard.Clear()

    End Sub

    ''' <summary>
    ''' Makes one phrase bold by finding it and setting the font of the found selection. With
    ''' RichTextBoxFinds.None the search is not case-sensitive and runs from the start of the text,
    ''' title included, so only the first match is bolded. Callers pick phrases whose first match is
    ''' the one they want.
    ''' </summary>
    Private Sub ponerNegrita(str As String)
        Dim fuente2 As New Font("Times New Roman", 11, FontStyle.Bold)
        ' When the phrase is found, Find selects it, and the next line's font applies to exactly
        ' that span.
        texto_informativo.Find(str, RichTextBoxFinds.None)
        texto_informativo.SelectionFont = fuente2
    End Sub

    ''' <summary>
    ''' Writes the page title as a centred 14-point bold heading at the top of the box, then leaves
    ''' blank lines before the body. It formats from position 0 to the end, which is right only
    ''' because the click handler clears the box just before any pintar method calls it.
    ''' </summary>
    Private Sub insertarTitulo(titulo As String)
        Dim fuente As New Font("Times New Roman", 14, FontStyle.Bold)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        ' The leading line break leaves an empty line above the title.
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(titulo)
        fin = Len(texto_informativo.Text)
        ' Select takes a start and a length, and here they cover the whole text, which at this
        ' point is only the line break and the title.
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Center
        ' SelectionIndent is measured in pixels, so the heading is moved 10 pixels in from the
        ' left edge, the same indent the bodies use.
        texto_informativo.SelectionIndent = 10
        ' These line breaks are appended after formatting, so they inherit the title font. The
        ' body's init is taken after them, so the blank lines keep the title style and the body
        ' reformat does not touch them.
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
    End Sub

    ''' <summary>
    ''' Writes the login help: an intro line, two bulleted entries each starting with an icon, and a
    ''' sentence with an inline button icon. Every pintar method follows the same pattern: record
    ''' init after the title, append the body, then restyle the range from init to the end.
    ''' </summary>
    Private Sub pintar1(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        ' init marks where the body starts, just past the title and its blank lines. Only text
        ' from here on is restyled below.
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana da acceso al programa, en la que debemos escribir: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' BulletIndent is the gap in pixels between the bullet and the text. Turning
        ' SelectionBullet on at the caret makes the next paragraph written a bulleted one.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        ' The icon is pasted first, so it sits right after the bullet and before the label text on
        ' the same line.
        insertarImagen(My.Resources.user, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" Usuario: la primera parte del correo de SOLVIREL. Ejemplo, para 'desarrollo@empresa.example' el usuario sería 'desarrollo'.")
        texto_informativo.AppendText(vbCrLf)
        ' The bullet is switched off after the line break, so the blank line that follows and the
        ' text after it are not bulleted. Every bullet in these methods is closed the same way.
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        insertarImagen(My.Resources.pass, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" Contraseña: la de tu correo de SOLVIREL.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        ' The button icon is pasted mid-sentence, between this text and the closing words, so it
        ' appears inline in the paragraph.
        texto_informativo.AppendText("Además, permite seleccionar el entorno en el que vas a usar la aplicación. Entorno de pruebas 'Preproduccion' y entorno de producción 'Produccion'. Pulsando el boton ")
        insertarImagen(My.Resources.entorno, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" y eligiendo una de las opciones.")
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        ' With init = 40 and fin = 400, for example, Select(40, 400) asks for 400 characters from
        ' position 40 and stops at the end of the text, so the range covers exactly the body and
        ' leaves the title alone.
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        ' Left alignment is set on every body paragraph, so it replaces whatever alignment the
        ' icon pastes gave their lines.
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
        ' The quotes are part of the search text. They stop "'Produccion'" from matching inside
        ' "Preproduccion", so each environment name bolds its own occurrence.
        ponerNegrita("'Preproduccion'")
        ponerNegrita("'Produccion'")
        ' The first case-insensitive match of "Usuario" is the bulleted label, so only that label
        ' becomes bold, not later mentions.
        ponerNegrita("Usuario")
        ponerNegrita("Contraseña")

    End Sub

    ''' <summary>
    ''' Writes a one-sentence description and then a centred screenshot under it.
    ''' </summary>
    Private Sub pintar2(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite al usuario elegir que es lo que va hacer dentro de la aplicación, para ello pulsar el botón deseado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
        ' The caret is moved to the end of the text. The start is fin and the length runs past the
        ' end, so nothing is selected. This clears the body selection, so the paste below adds the
        ' image instead of replacing the body.
        texto_informativo.Select(fin, fin)
        ' The image is pasted after the body was restyled. Its paragraph therefore keeps the
        ' centre alignment passed here and is not forced left with the rest of the body.
        insertarImagen(My.Resources.inicio_form, 300, 200, HorizontalAlignment.Center)
    End Sub

    ''' <summary>
    ''' Writes the individual-entry help as six plain paragraphs, each followed by a blank line, all
    ''' styled left-aligned in the body font and with no bold or images.
    ''' </summary>
    Private Sub pintar3(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite realizar un picaje individual, rellenando los distintos campos necesarios para realizar un picaje.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("La fecha se inicializará con la fecha en la que el usuario realizó su última picada, esta podrá ser modificada a no ser que el usuario la tenga bloqueada mediante los respectivos botones de bloqueo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador de empleados permite buscar a un empleado por su código de empleado o por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente al empleado. Este también tiene un botón a través del cual podemos bloquearlo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador de asuntos permite buscar un asunto por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente el asunto. Además, se cargara un listado con los distintos subasuntos para poder alternar entre ellos y cambiar de subasunto rápidamente. Este también tiene un botón a través del cual podemos bloquearlo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Dependiendo del tipo de asunto seleccionado y de la fecha nos dejará editar unos determinados tipos de horas. Si el asunto estuviera mal ti`pificado existe un botén para desbloquear todas las horas y permitir su edición.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para guardar el picaje podemos usar el botón o bien pulsar F12. Si se generara alguna alerta dependiendo de nuestra configuración de alertas se avisa o no al usuario.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Esta ventana ofrece también la posibilidad de ver/editar que picajes tiene ya ese día el empleado seleccionado. Al igual que poder ver/editar el último picaje que ha realizado el usuario.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' fin is the full text length after the last paragraph. It is used as the selection
        ' length, which reaches the end of the text from init.
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the multi-entry help as four plain paragraphs, styled the same way as pintar3.
    ''' </summary>
    Private Sub pintar4(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite seleccionar varios empleados y varias fechas a los que junto con los datos del asunto y las horas indicados en la ventana de picaje individual generaremos picajes múltiples. Es decir, se le pondrán las mismas horas y mismo asunto a todos los empleados seleccionados en las fechas seleccionadas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para seleccionar los empleados podemos usar los buscadores de centro y empleado que nos irán acotando los posibles empleados, una vez encontrados los deseados chequear los que queramos hacendo click o bien con la barra espaciadora. Estos se irán añadiendo a una lista de donde podremos quitarlos individualmente haciendo doble click sobre cada uno.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para seleccionar las fechas hay que usar el calendario donde seleccionaremos las fechas o rango de fechas deseado, una vez seleccionadas las que queramos se habrán añadido a una lista de donde podremos quitarlas individualmente haciendo doble click sobre cada una.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Desde esta ventana támbien tenemos la posibilidad de crear nuevos calendarios.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the short sub-item creation help as two plain paragraphs.
    ''' </summary>
    Private Sub pintar5(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite crear nuevos subasuntos.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para crear un nuevo subasunto indicar la mayor información posible de este y darle a crear. Se creará un nuevo subasunto del asunto padre seleccionado en la ventana anterior.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the entry-summary help as three plain paragraphs with no bold or images.
    ''' </summary>
    Private Sub pintar6(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana muestra el detalle de los partes de horas filtrados por la ventana de picaje individual y permite seleccionar cuales vamos a modificar o eliminar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Los filtros que se pueden aplicar en la ventana de picaje individual pueden ser por fechas indicando una fecha concreta o un mes si borramos el campo día o un año si borramos el mes y el día, podemos filtrar un empleado en concreto o todos dejandolo vacío el campo, al igual pasa con los asuntos y también podemos filtrar los pendientes de revisar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Otra funcionalidad de esta ventana es poder ver todos los partes que han sido eliminados.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the calendar help as three plain paragraphs with no bold or images.
    ''' </summary>
    Private Sub pintar7(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite crear y modificar los calendarios que definen las horas que un empleado debe justificar para los distintos centros.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para crear un calendario hay que marcar los días festivos sobre el calendario (estos se pondrán en rojo), una vez seleccionados los días festivos hay que definir en la tabla las horas máximas y mínimas por tipo de día y hora. Una vez definido todo esto guardamos en calendario creado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("También podemos ver o modificar los calendarios creados previamente seleccionándolo de la lista, al seleccionarlo este se cargará.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the reports help as seven bulleted report descriptions between an intro and closing
    ''' paragraphs. Each report name and the output folder path are then bolded.
    ''' </summary>
    Private Sub pintar8(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite generar distintos tipos de informes sobre los partes de horas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' Each report uses the same bullet on, text, line break, bullet off, blank line sequence.
        ' A new entry needs all five steps, or the bullet runs on into the next paragraph.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Total horas operarios por centro: este informe muestra el detalle de los picajes de horas que han tenido uno o varios empleados en una o varias fases agrupados por centro, de manera que cada pestaña del excel exportado contiene la información de un centro.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Nóminas y finiquitos: este informe muestra el total de horas agrupadas por tipo de hora de los picajes que han tenido todos los empleados en una o varias fases agrupados por centro, de manera que cada pestaña del excel exportado contiene la información de un centro. Además, en este informe se indica si el empleado está validado, es decir cumple con todas las horas definidas por su calendario, si no lo cumple o si las horas han sido finiquitadas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Horas operarios por días: este informe muestra el detalle de los picajes de horas que han tenido uno o varios empleados en un determinado rango de fechas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Resumen de coste por asunto: este informe muestra el coste de las horas que se han cargado contra las distintas asunto en un determinado rango de fechas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Partes con alertas: este informe muestra los picajes que generan cualquier tipo de alerta y que están sin resolver.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Partes pdte revisión: este informe muestra los picajes que han sido marcados para ser revisados.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Ficha empleado: este informe muestra la ficha de uno o varios empleados seleccionados, contiene información del empleado y contratos que ha tenido.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        ' This and the following paragraphs come after a bullet has been switched off, so they are
        ' written as plain paragraphs.
        texto_informativo.AppendText("Cada tipo de informe tiene habilitadas una serie de opciones que permiten configurar el informe como el usuario quiera, es decir se permiten elegir fechas, empleados, asuntos y centros.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para generar un informe hay que seleccionar de la lista el tipo de informe deseado, seleccionar las opciones que el ususario quiera y pulsar sobre generar. El resultado será un fichero en formato Excel que se guardara en la siguiente ruta: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("'C:\Users\[USUARIO]\Documents\Nobita\Informes'.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
        ' Each call bolds only the first match of its phrase, and here that is the bulleted report
        ' name. A later plain-text mention of the same name would stay regular.
        ponerNegrita("Total horas operarios por centro")
        ponerNegrita("Nóminas y finiquitos")
        ponerNegrita("Horas operarios por días")
        ponerNegrita("Resumen de coste por asunto")
        ponerNegrita("Partes con alertas")
        ponerNegrita("Partes pdte revisión")
        ponerNegrita("Ficha empleado")
        ' The search includes the surrounding quotes, so the bold covers the quoted path exactly
        ' as written in the text above.
        ponerNegrita("'C:\Users\[USUARIO]\Documents\Nobita\Informes'")
    End Sub

    ''' <summary>
    ''' Writes the employee-history help as two plain paragraphs. It ends with a single line break
    ''' instead of the blank line the other pages leave.
    ''' </summary>
    Private Sub pintar9(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana muestra el histórico de contratos que ha tenido el empleado buscado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador permite buscar a un empleado por su código de empleado o por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente al empleado.")
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
    End Sub

    ''' <summary>
    ''' Writes the alert-configuration help: an intro, four bulleted alert levels with their names
    ''' bolded, and a closing paragraph about the default level.
    ''' </summary>
    Private Sub pintar10(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        texto_informativo.AppendText("Esta ventana permite configurar al usuario un perfil de alertas según se quiera. Los niveles de configuración permitidos están definidos por el responsable del departamento. Los distintos niveles definidos son: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Nada: en este nivel no hay avisos de alertas de ningún tipo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Alerta visual: en este nivel se sombreará en rojo los elementos de la interfaz que definen la alerta.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Mensaje de alerta: en este nivel se muestra una ventana que muestra la alerta producida y espera contestacion del usuario. Para continuar con el proceso o no hacer nada.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Bloqueo: en este nivel no se permite continual al usuario si se ha producido una alerta. Se muestra una ventana con la alerta producida y que en usuario debe aceptar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        ' This closing paragraph names 'Mensaje de alerta' again, which affects which occurrence
        ' the bolding below finds.
        texto_informativo.AppendText("Por defecto las alertas son configuradas con el nivel 'Mensaje de alerta', si el usuario quiere cambiarlo tiene que elegir el nivel deseado de los desplegables de la tabla.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
        ' Each level name first appears at the start of its bullet. The intro above contains none
        ' of the four names, even ignoring case, so the bullet labels are the ones bolded.
        ponerNegrita("Nada")
        ponerNegrita("Alerta visual")
        ' Only the bullet label is bolded. The later quoted mention in the closing paragraph stays
        ' regular, because ponerNegrita stops at the first match.
        ponerNegrita("Mensaje de alerta")
        ponerNegrita("Bloqueo")
    End Sub

    ''' <summary>
    ''' Writes the keyboard-shortcut page as eleven bulleted lines with no intro paragraph.
    ''' Afterwards the key names and short action phrases in them are bolded.
    ''' </summary>
    Private Sub pintar11(titulo As String, fuente As Font)
        Dim init As Integer = 0
        Dim fin As Integer = 0
        insertarTitulo(titulo)
        init = Len(texto_informativo.Text)
        ' There is no intro, so the first bullet begins right at init, just after the title's
        ' blank lines.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F1) Tecla de ayuda en toda la aplicación.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F2) Tecla para bloquear/desbloquear día en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F3) Tecla para bloquear/desbloquear mes en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F4) Tecla para bloquear/desbloquear año en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F5) Tecla para bloquear/desbloquear responsable en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F6) Tecla para bloquear/desbloquear empleado en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F7) Tecla para bloquear/desbloquear asunto en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F12) Tecla para guardar picaje.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(ENTER y TAB) Teclas para pasar al siguiente campo en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(ESC) Tecla para resetear vista en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(UP) Tecla para incrementar valor en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(DOWN) Tecla para disminuir valor en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        ' The last bullet is closed without a trailing blank line, so the page ends right after
        ' the final shortcut.
        texto_informativo.SelectionBullet = False
        fin = Len(texto_informativo.Text)
        texto_informativo.Select(init, fin)
        texto_informativo.SelectionFont = fuente
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10
        ' Calls run in pairs of a key and its action phrase. Since only the first match counts,
        ' "F1" catches "(F1)" and not "(F12)", which comes later in the text and gets its own
        ' call.
        ponerNegrita("F1")
        ponerNegrita("ayuda")
        ponerNegrita("F2")
        ponerNegrita("bloquear/desbloquear día")
        ponerNegrita("F3")
        ponerNegrita("bloquear/desbloquear mes")
        ponerNegrita("F4")
        ponerNegrita("bloquear/desbloquear año")
        ponerNegrita("F5")
        ' The first match of "empleado" is in the F6 line, and the F5 line has no match. The
        ' action is bolded next to the F6 key, not F5.
        ponerNegrita("empleado")
        ponerNegrita("F6")
        ' The first match of "asunto" is in the F7 line, so that line's action is bolded. The "F7"
        ' key itself has no call here and stays regular.
        ponerNegrita("asunto")
        ponerNegrita("F12")
        ponerNegrita("guardar")
        ponerNegrita("ENTER")
        ponerNegrita("TAB")
        ponerNegrita("siguiente campo")
        ponerNegrita("UP")
        ponerNegrita("incrementar valor")
        ponerNegrita("DOWN")
        ponerNegrita("disminuir valor")
        ponerNegrita("ESC")
        ponerNegrita("resetear vista")
    End Sub
End Class
