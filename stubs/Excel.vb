' Plain stand-in for the Excel host program (its interop assembly Microsoft.Office.Interop.Excel); no COM here.
' A workbook keeps its sheets and the values written to their cells in memory. Workbook.SaveAs writes them to a
' real .xlsx file and Workbooks.Open reads one back, both through ClosedXML. Formatting calls are accepted and
' record nothing, except the fill colour of cells (Interior.Color) and a sheet's visibility, which are saved.
' Only the members the program calls are here, with the shapes it calls them with: as in Excel, Sheets.Item and
' Range.Item give Object, so what follows them is bound at run time.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlCenter = -4108
        xlLeft = -4131
    End Enum

    Public Enum XlDirection
        xlToLeft = -4159
        xlUp = -4162
    End Enum

    Public Enum XlSheetVisibility
        xlSheetVisible = -1
        xlSheetHidden = 0
        xlSheetVeryHidden = 2
    End Enum

    Public Class Application
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ' The sheets of the active workbook: the one last added or opened.
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Workbooks.Activo.Worksheets
            End Get
        End Property

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Friend Activo As Workbook

        ' A new workbook holds one sheet, named as the Spanish Excel names it.
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Activo = New Workbook
            Activo.Worksheets.Add()
            Return Activo
        End Function

        Public Function Open(Filename As String) As Workbook
            Activo = New Workbook
            Using origen As New XLWorkbook(Filename)
                For Each hojaOrigen In origen.Worksheets
                    Dim hoja As Worksheet = Activo.Worksheets.Add(After:=Activo.Worksheets.Activa)
                    hoja.Name = hojaOrigen.Name
                    hoja.Visible = If(hojaOrigen.Visibility = XLWorksheetVisibility.Hidden, XlSheetVisibility.xlSheetHidden, If(hojaOrigen.Visibility = XLWorksheetVisibility.VeryHidden, XlSheetVisibility.xlSheetVeryHidden, XlSheetVisibility.xlSheetVisible))
                    For Each celda In hojaOrigen.CellsUsed()
                        Dim valor = celda.Value
                        Select Case valor.Type
                            Case XLDataType.Number : hoja.Poner(celda.Address.RowNumber, celda.Address.ColumnNumber, valor.GetNumber())
                            Case XLDataType.Boolean : hoja.Poner(celda.Address.RowNumber, celda.Address.ColumnNumber, valor.GetBoolean())
                            Case XLDataType.DateTime : hoja.Poner(celda.Address.RowNumber, celda.Address.ColumnNumber, valor.GetDateTime())
                            Case XLDataType.TimeSpan : hoja.Poner(celda.Address.RowNumber, celda.Address.ColumnNumber, valor.GetTimeSpan())
                            Case Else : hoja.Poner(celda.Address.RowNumber, celda.Address.ColumnNumber, valor.ToString())
                        End Select
                    Next
                Next
            End Using
            Return Activo
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Worksheets As New Sheets

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        ' Writes every sheet, in order, with its cell values (a text starting with "=" is a formula, as in
        ' Excel) and fill colours. The path goes to the file system as given.
        Public Sub SaveAs(Filename As String)
            Using destino As New XLWorkbook
                For Each hoja In Worksheets.Lista
                    Dim hojaDestino = destino.Worksheets.Add(hoja.Name)
                    hojaDestino.Visibility = If(hoja.Visible = XlSheetVisibility.xlSheetHidden, XLWorksheetVisibility.Hidden, If(hoja.Visible = XlSheetVisibility.xlSheetVeryHidden, XLWorksheetVisibility.VeryHidden, XLWorksheetVisibility.Visible))
                    If hoja Is Worksheets.Activa Then hojaDestino.SetTabActive()
                    For Each celda In hoja.Valores
                        If TypeOf celda.Value Is String AndAlso CStr(celda.Value).StartsWith("=") Then
                            hojaDestino.Cell(celda.Key.Item1, celda.Key.Item2).FormulaA1 = CStr(celda.Value)
                        Else
                            hojaDestino.Cell(celda.Key.Item1, celda.Key.Item2).Value = XLCellValue.FromObject(celda.Value, CultureInfo.CurrentCulture)
                        End If
                    Next
                    For Each celda In hoja.Colores
                        hojaDestino.Cell(celda.Key.Item1, celda.Key.Item2).Style.Fill.BackgroundColor = XLColor.FromColor(celda.Value)
                    Next
                Next
                destino.SaveAs(Filename)
            End Using
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing, Optional RouteWorkbook As Object = Nothing)
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly Lista As New List(Of Worksheet)
        Friend Activa As Worksheet
        Private creadas As Integer

        ' By position (from 1) or by name, whatever its case.
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim hoja = Buscar(CStr(Index))
                    If hoja Is Nothing Then Throw New COMException("Índice no válido.", &H8002000B)
                    Return hoja
                End If
                Return Lista(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        ' The new sheet goes after After, or before Before, or else before the active sheet; it becomes the active
        ' one and is named "HojaN" with the next number not yet taken.
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            Dim nombre As String
            Do
                creadas += 1
                nombre = "Hoja" & creadas
            Loop While Buscar(nombre) IsNot Nothing
            Dim hoja As New Worksheet(Me, nombre)
            If TypeOf After Is Worksheet Then
                Lista.Insert(Lista.IndexOf(After) + 1, hoja)
            ElseIf TypeOf Before Is Worksheet Then
                Lista.Insert(Lista.IndexOf(Before), hoja)
            Else
                Lista.Insert(If(Activa Is Nothing, 0, Lista.IndexOf(Activa)), hoja)
            End If
            Activa = hoja
            Return hoja
        End Function

        Friend Function Buscar(nombre As String) As Worksheet
            Return Lista.Find(Function(h) String.Equals(h.Name, nombre, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    Public Class Worksheet
        Friend Const FilasMax As Integer = 1048576
        Friend Const ColumnasMax As Integer = 16384
        Friend ReadOnly Valores As New Dictionary(Of (Integer, Integer), Object)
        Friend ReadOnly Colores As New Dictionary(Of (Integer, Integer), Color)
        Private ReadOnly hojas As Sheets
        Private nombre As String

        Friend Sub New(hojas As Sheets, nombre As String)
            Me.hojas = hojas
            Me.nombre = nombre
        End Sub

        ' Excel refuses an empty name, one over 31 characters, one with : \ / ? * [ ] and one another sheet has.
        Public Property Name As String
            Get
                Return nombre
            End Get
            Set(value As String)
                Dim otra = hojas.Buscar(value)
                If value = "" OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 OrElse (otra IsNot Nothing AndAlso otra IsNot Me) Then
                    Throw New COMException("No se puede cambiar el nombre de una hoja a '" & value & "'.", &H800A03EC)
                End If
                nombre = value
            End Set
        End Property

        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, FilasMax, ColumnasMax)
            End Get
        End Property

        ' Every column of the sheet, or the one given by number or letters.
        Public ReadOnly Property Columns(Optional Index As Object = Nothing) As Range
            Get
                If Index Is Nothing Then Return Cells.Columns
                Dim columna = If(TypeOf Index Is String, NumeroColumna(CStr(Index)), CInt(Index))
                Return New Range(Me, 1, columna, FilasMax, columna)
            End Get
        End Property

        ' An A1 address ("b3", "a1:e1", "C:C") or two corners, each an address or a Range. Setting it sets the
        ' range's value (Range("B3") = "..."), as Excel takes it; so it is Object, as an assignment to it is
        ' bound at run time.
        Public Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Object
            Get
                Dim uno = If(TypeOf Cell1 Is Range, CType(Cell1, Range), Rango(CStr(Cell1)))
                If TypeOf Cell2 Is String Then Cell2 = Rango(CStr(Cell2))
                If TypeOf Cell2 Is Range Then uno = uno.Union(CType(Cell2, Range))
                Return uno
            End Get
            Set(value As Object)
                CType(Range(Cell1, Cell2), Range).Value = value
            End Set
        End Property

        Public Sub [Select](Optional Replace As Object = Nothing)
            hojas.Activa = Me
        End Sub

        ' As Excel does, the last sheet of a workbook cannot be deleted.
        Public Sub Delete()
            If hojas.Lista.Count = 1 Then Throw New COMException("No se puede eliminar la única hoja del libro.", &H800A03EC)
            hojas.Lista.Remove(Me)
            If hojas.Activa Is Me Then hojas.Activa = hojas.Lista(0)
        End Sub

        ' An empty value (Nothing, DBNull or "") leaves the cell empty.
        Friend Sub Poner(fila As Integer, columna As Integer, valor As Object)
            If valor Is Nothing OrElse TypeOf valor Is DBNull OrElse "".Equals(valor) Then
                Valores.Remove((fila, columna))
            Else
                Valores((fila, columna)) = valor
            End If
        End Sub

        Friend Function Lleno(fila As Integer, columna As Integer) As Boolean
            Return Valores.ContainsKey((fila, columna))
        End Function

        ' A part without row number spans every row; one without column letters spans every column.
        Private Function Rango(direccion As String) As Range
            Dim partes = direccion.Replace("$", "").Split(":"c)
            Dim letras1 = partes(0).TakeWhile(AddressOf Char.IsLetter).Count()
            Dim letras2 = partes(partes.Length - 1).TakeWhile(AddressOf Char.IsLetter).Count()
            Dim fila1 = If(letras1 < partes(0).Length, CInt(partes(0).Substring(letras1)), 1)
            Dim columna1 = If(letras1 > 0, NumeroColumna(partes(0).Substring(0, letras1)), 1)
            Dim fila2 = If(letras2 < partes(partes.Length - 1).Length, CInt(partes(partes.Length - 1).Substring(letras2)), FilasMax)
            Dim columna2 = If(letras2 > 0, NumeroColumna(partes(partes.Length - 1).Substring(0, letras2)), ColumnasMax)
            Return New Range(Me, fila1, columna1, fila2, columna2)
        End Function

        Friend Shared Function NumeroColumna(letras As String) As Integer
            Dim numero = 0
            For Each letra In letras.ToUpperInvariant()
                numero = numero * 26 + AscW(letra) - 64
            Next
            Return numero
        End Function
    End Class

    Public Class Range
        Private Shared ReadOnly Espanol As New CultureInfo("es-ES")
        Private ReadOnly hoja As Worksheet
        Private ReadOnly fila1, columna1, fila2, columna2 As Integer
        ' What Count counts: "celdas", or "filas" for Rows, "columnas" for Columns.
        Private ReadOnly cuenta As String

        Friend Sub New(hoja As Worksheet, fila1 As Integer, columna1 As Integer, fila2 As Integer, columna2 As Integer, Optional cuenta As String = "celdas")
            Me.hoja = hoja
            Me.fila1 = fila1
            Me.columna1 = columna1
            Me.fila2 = fila2
            Me.columna2 = columna2
            Me.cuenta = cuenta
        End Sub

        ' The cell at the row and column (number or letters) counted from the range's first cell.
        Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Dim columna = If(TypeOf ColumnIndex Is String, Worksheet.NumeroColumna(CStr(ColumnIndex)), CInt(ColumnIndex))
                Return New Range(hoja, fila1 + CInt(RowIndex) - 1, columna1 + columna - 1, fila1 + CInt(RowIndex) - 1, columna1 + columna - 1)
            End Get
            Set(value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        ' Reads the first cell. Writes a two-dimensional array over the range from its first cell, or one value
        ' into every cell.
        Public Property Value As Object
            Get
                Dim valor As Object = Nothing
                hoja.Valores.TryGetValue((fila1, columna1), valor)
                Return valor
            End Get
            Set(value As Object)
                Dim datos = TryCast(value, Array)
                For fila = fila1 To fila2
                    For columna = columna1 To columna2
                        If datos Is Nothing OrElse datos.Rank <> 2 Then
                            hoja.Poner(fila, columna, value)
                        ElseIf fila - fila1 < datos.GetLength(0) AndAlso columna - columna1 < datos.GetLength(1) Then
                            hoja.Poner(fila, columna, datos.GetValue(datos.GetLowerBound(0) + fila - fila1, datos.GetLowerBound(1) + columna - columna1))
                        End If
                    Next
                Next
            End Set
        End Property

        Public Property Value2 As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Public Property Formula As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        ' The first cell as the Spanish Excel shows it: dates as dd/mm/yyyy, numbers with a decimal comma.
        Public ReadOnly Property Text As Object
            Get
                If TypeOf Value Is Date AndAlso CDate(Value).TimeOfDay = TimeSpan.Zero Then Return CDate(Value).ToString("d", Espanol)
                Return Convert.ToString(Value, Espanol)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font
            End Get
        End Property

        Public Property HorizontalAlignment As Object
        Public Property VerticalAlignment As Object
        Public Property NumberFormat As Object
        Public Property RowHeight As Object
        Public Property Name As Object

        Public Sub Merge(Optional Across As Object = Nothing)
        End Sub

        Public Function AutoFit() As Object
            Return True
        End Function

        Public Function [Select]() As Object
            Return True
        End Function

        ' Shifts the cells from the range's first row down by as many rows as the range has, within its columns.
        Public Function Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing) As Object
            Dim filas = fila2 - fila1 + 1
            For Each celda In hoja.Valores.Where(Function(c) c.Key.Item1 >= fila1 AndAlso c.Key.Item2 >= columna1 AndAlso c.Key.Item2 <= columna2).OrderByDescending(Function(c) c.Key.Item1).ToList()
                hoja.Valores.Remove(celda.Key)
                hoja.Valores((celda.Key.Item1 + filas, celda.Key.Item2)) = celda.Value
            Next
            For Each celda In hoja.Colores.Where(Function(c) c.Key.Item1 >= fila1 AndAlso c.Key.Item2 >= columna1 AndAlso c.Key.Item2 <= columna2).OrderByDescending(Function(c) c.Key.Item1).ToList()
                hoja.Colores.Remove(celda.Key)
                hoja.Colores((celda.Key.Item1 + filas, celda.Key.Item2)) = celda.Value
            Next
            Return True
        End Function

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(hoja, 1, columna1, Worksheet.FilasMax, columna2)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(hoja, fila1, 1, fila2, Worksheet.ColumnasMax)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(hoja, fila1, columna1, fila2, columna2, "columnas")
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(hoja, fila1, columna1, fila2, columna2, "filas")
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                If cuenta = "filas" Then Return fila2 - fila1 + 1
                If cuenta = "columnas" Then Return columna2 - columna1 + 1
                Return CInt(CLng(fila2 - fila1 + 1) * (columna2 - columna1 + 1))
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return fila1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return columna1
            End Get
        End Property

        ' "$E$12", or "E12" with both False; "A1:B2" for more than one cell.
        Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
            Get
                Dim fila = If(CBool(RowAbsolute), "$", "")
                Dim columna = If(CBool(ColumnAbsolute), "$", "")
                Dim primera = columna & Letras(columna1) & fila & fila1
                If fila1 = fila2 AndAlso columna1 = columna2 Then Return primera
                Return primera & ":" & columna & Letras(columna2) & fila & fila2
            End Get
        End Property

        ' As Ctrl+arrow in Excel: from a filled cell whose neighbour is filled, to the last filled cell of that
        ' block; otherwise to the next filled cell, or to the edge of the sheet.
        Public ReadOnly Property [End](Direction As XlDirection) As Range
            Get
                Dim paso = If(Direction = XlDirection.xlUp, (-1, 0), (0, -1))
                Dim fila = fila1, columna = columna1
                If hoja.Lleno(fila, columna) AndAlso hoja.Lleno(fila + paso.Item1, columna + paso.Item2) Then
                    Do While hoja.Lleno(fila + paso.Item1, columna + paso.Item2)
                        fila += paso.Item1
                        columna += paso.Item2
                    Loop
                Else
                    Do While fila + paso.Item1 >= 1 AndAlso columna + paso.Item2 >= 1
                        fila += paso.Item1
                        columna += paso.Item2
                        If hoja.Lleno(fila, columna) Then Exit Do
                    Loop
                End If
                Return New Range(hoja, fila, columna, fila, columna)
            End Get
        End Property

        Friend Function Union(otro As Range) As Range
            Return New Range(hoja, Math.Min(fila1, otro.fila1), Math.Min(columna1, otro.columna1), Math.Max(fila2, otro.fila2), Math.Max(columna2, otro.columna2))
        End Function

        Friend Sub Pintar(color As Color)
            For fila = fila1 To fila2
                For columna = columna1 To columna2
                    hoja.Colores((fila, columna)) = color
                Next
            Next
        End Sub

        Private Shared Function Letras(columna As Integer) As String
            Dim texto = ""
            Do While columna > 0
                texto = ChrW(65 + (columna - 1) Mod 26) & texto
                columna = (columna - 1) \ 26
            Loop
            Return texto
        End Function
    End Class

    Public Class Font
        Public Property Bold As Object
        Public Property Name As Object
        Public Property Size As Object
    End Class

    Public Class Interior
        Private ReadOnly rango As Range

        Friend Sub New(rango As Range)
            Me.rango = rango
        End Sub

        ' Takes a System.Drawing.Color and paints the range's cells with it.
        Public WriteOnly Property Color As Object
            Set(value As Object)
                rango.Pintar(CType(value, System.Drawing.Color))
            End Set
        End Property
    End Class

End Namespace
