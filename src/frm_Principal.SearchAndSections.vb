' Namespace Servicios: code for the services maintenance form. The touch section panels are built
' from Servicios_Familias rows. A click on a main panel filters the services grid through
' ServicesBindingSource by Seccion. A click on a maintenance panel only records the chosen
' section in lblSeccionSeleccionada. Search and recover dialogs return "<>" or a code and
' description, which are then located in the grid before MostrarServicio shows the service. Edit
' handlers share CanEdit and TrackChanges, and call ModoCambios only when both are set.
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False when TextoABuscar is empty or the grid has no rows, even if TextoABuscar2 is
    ''' filled. Otherwise it either matches whole values in the code and name columns, or does a
    ''' case-insensitive prefix match in a named column.
    ''' </summary>
    Public Function BuscarEnGrid(TextoABuscar As String, TextoABuscar2 As String, Columna As String, Columna2 As String, ByRef grid As DataGridView) As Boolean

        Dim existeTexto As Boolean = False

        If TextoABuscar = String.Empty Then
            Return False
        End If

        If grid.RowCount = 0 Then
            Return False
        End If

        grid.ClearSelection()

        'Rutina de búsqueda en el DataGrid.
        'Primero, seleccionamos las filas (Registros) Cuyas celdas (Campos) contengan 
        'El texto en cuestión. Esta línea, además convierte la colección de
        'DataGridViewRow a una IEnumerable(Of DataGridViewRow)
        If Columna = String.Empty Then
            ' The double From pairs each row with each of its cells, so a matching row appears
            ' once per cell. The test only reads the code against TextoABuscar and the name
            ' against TextoABuscar2, upper-cased on both sides.
            Dim Celdas = From R In grid.Rows.Cast(Of DataGridViewRow)(), C In R.Cells.Cast(Of DataGridViewCell)()
                         Where R.Cells("Codigo_de_Servicio").Value.ToString.ToUpper() = TextoABuscar.ToUpper() Or R.Cells("Nombre_de_Servicio").Value.ToString.ToUpper() = TextoABuscar2.ToUpper()

            'La búsqueda puede devolver más de una fila, por lo que agrupamos las filas
            'En una colección IEnumerable(Of DataGridViewRow).
            'Finalmente, si el resultado contiene al método Any estamos ante una búsqueda
            'Positiva. Con seleccionar las filas obtenidas, ya se encargará el DataGrid de hacer
            'Visibles dichos rows.
            Dim Resultado = From celda In Celdas Select celda.R


            ' Only the first matching row is made current. In this branch existeTexto is left
            ' False, so the function returns False whether or not a row was found.
            If Resultado.Any Then
                grid.CurrentCell = grid.Rows(Resultado.FirstOrDefault.Index).Cells("Codigo_de_Servicio")
            End If
        Else

            Dim Resultado As IEnumerable(Of DataGridViewRow)

            ' When Columna2 is given, it is searched with TextoABuscar2 and Columna is not used.
            If Columna2 = String.Empty Then

                ' Like with a trailing "*" gives a prefix match: searching "cor" upper-cases to
                ' "COR", so "CORTE" Like "COR*" is True. Pattern characters such as ? # [ in the
                ' search text keep their Like meaning.
                Resultado = From R In grid.Rows.Cast(Of DataGridViewRow)()
                            Where R.Cells(Columna).Value.ToString.ToUpper Like TextoABuscar.ToUpper() & "*"
                            Select R

            Else

                Resultado = From R In grid.Rows.Cast(Of DataGridViewRow)()
                            Where R.Cells(Columna2).Value.ToString.ToUpper Like TextoABuscar2.ToUpper() & "*"
                            Select R

            End If

            If Resultado.Any Then
                'Limpiamos la selección actual si hubiera.
                grid.ClearSelection()
                'Devolvemos el control al DataGrid
                grid.CurrentCell = grid_Servicios.Rows(Resultado.FirstOrDefault.Index).Cells("Codigo_de_Servicio")

                grid.Refresh()
                existeTexto = True
            End If
        End If

        Return existeTexto

    End Function

    Private Sub OnPickColorClick(sender As Object, e As EventArgs) Handles lblEjemploColor.Click, picImagen.Click
        PickColor()
    End Sub

    Private Sub PickColor()

        Dim Dialogo As New ColorDialog


        If Dialogo.ShowDialog = DialogResult.OK Then
            ' ToArgb returns a signed Integer, which is stored here as its decimal text. For
            ' example, opaque blue is FF0000FF, stored as "-16776961". This is the same form that
            ' CrearObjetoPanel parses from a section's ColorArgb.
            Dim rgb As String = Dialogo.Color.ToArgb()
            If rgb.Length > 0 Then
                picImagen.Tag = rgb
                picImagen.BackColor = Dialogo.Color
                If CanEdit = True Then
                    If TrackChanges Then ModoCambios()
                End If
            End If
        Else
        End If
    End Sub



    Private Sub DeleteCurrentService()
        ' The DELETE text targets the current service (idServicio = ServiceId). It is handed to
        ' Update_BD_Local with the same WHERE clause, which keeps a copy for Recuperar, and the
        ' services grid is reloaded before MostrarServicio so the display matches the stored data.
        Dim sqlClausule As String = "DELETE FROM Servicios WHERE idServicio = " & ServiceId & ";"


        _database.Update_BD_Local("Servicios", sqlClausule, MigrationCode, IsLocalMode, " WHERE idServicio = " & ServiceId, True, 17, "", "", CustomerCode)
        Me.cargarGridServicios()
        MostrarServicio()


    End Sub


    Private Sub SearchButtonClick(sender As Object, e As EventArgs) Handles cmdBuscar.Click

        Dim buscador As Buscar.Servicios = New Buscar.Servicios

        Dim resultado As String

        resultado = buscador.Buscar(Connection)

        ' "<>" is the dialog's no-selection result. Any other result must be the code, a carriage
        ' return (Chr(13)), then the description, or the (1) index below has no element.
        If resultado <> "<>" Then
            ' Clears the section filter first, so the found service is in the grid whatever
            ' section is currently shown.
            Filtrar_DataGridView("<>", ServicesBindingSource, grid_Servicios)

            Dim codigo, descr As String

            codigo = Split(resultado, Chr(13))(0)
            descr = Split(resultado, Chr(13))(1)

            BuscarEnGrid(codigo, descr, String.Empty, String.Empty, grid_Servicios)
            MostrarServicio()
        End If


    End Sub


    Private Sub LoadSections()

        Dim contador As Integer = 0
        Dim secciones As New List(Of Object)
        Dim seccionesMto As New List(Of Object)


        Dim tr As DataTableReader


        ' Only rows with ID > 0 become section buttons.
        tr = _database.ConsultaBD_DataTableReader("SELECT * FROM Servicios_Familias WHERE Servicios_Familias.ID>0")


        'Bucle para obtener los objetos de cada una de las secciones

        Me.objpanel_Secc = New PanelTactil.ObjetoPanel

        Dim c As Integer

        c = contador Mod 4

        ' First main-panel button: its Valor is Nothing, which SectionButtonClick treats as "all
        ' sections". Its colour index is 0 Mod 4 = 0, giving fr_Zoom4.
        objpanel_Secc.VisibleLabel = False
        objpanel_Secc.ColorBoton = GetZoomColor(c)
        objpanel_Secc.ColorMarcoBoton = Me.ButtonBorderColor
        objpanel_Secc.AlineacionTextoLabel = ContentAlignment.MiddleCenter
        objpanel_Secc.ColorLetraLabel = Me.lblTitulo.ForeColor
        objpanel_Secc.ModoTamañoImagenPictureBox = PictureBoxSizeMode.StretchImage
        objpanel_Secc.FuenteTextoBoton = New Font("Century Gothic", 12, FontStyle.Bold)
        objpanel_Secc.TextoBoton = "Artículos"
        objpanel_Secc.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        objpanel_Secc.Valor = Nothing
        AddHandler objpanel_Secc.ClickBoton, AddressOf SectionButtonClick

        secciones.Add(objpanel_Secc)
        contador = contador + 1

        Dim oFila As SectionRecord

        While tr.Read
            ' The reader columns 1, 5, 6, 4 and 2 are passed in that order to the SectionRecord
            ' constructor.
            oFila = New SectionRecord(tr(1).ToString, tr(5).ToString, tr(6).ToString, tr(4).ToString, tr(2).ToString)


            ' The main list starts its counter after the "all" button, but the maintenance list
            ' does not, so its index is one lower. For the first record, the main button gets 1
            ' Mod 4 = 1 (fr_Zoom3) and the maintenance button gets 0 (fr_Zoom4), unless the record
            ' has its own colour.
            objpanel_Secc = CrearObjetoPanel(oFila, contador, 12)
            objpanel_Secc_Mto = CrearObjetoPanel(oFila, contador - 1, 9)

            objpanel_Secc.ColorMarcoBoton = Me.ButtonBorderColor
            objpanel_Secc_Mto.ColorMarcoBoton = Me.ButtonBorderColor

            AddHandler objpanel_Secc.ClickBoton, AddressOf SectionButtonClick
            ' Maintenance panels are built only from records, so each one carries a SectionRecord
            ' in Valor.
            AddHandler objpanel_Secc_Mto.ClickBoton, AddressOf MaintenanceSectionSelected

            secciones.Add(objpanel_Secc)
            seccionesMto.Add(objpanel_Secc_Mto)

            contador = contador + 1

        End While

        Me.panelSecciones.MostrarLista(secciones)
        Me.panelSeccionesMto.MostrarLista(seccionesMto)

    End Sub


    Public Function CrearObjetoPanel(valor As Object, i As Integer, tamLetra As Integer) As PanelTactil.ObjetoPanel
        Dim _Panel As New PanelTactil.ObjetoPanel

        Dim oFila As SectionRecord


        oFila = valor

        Dim c As Integer

        _Panel.VisibleLabel = False

        ' A stored colour is read as an integer ARGB value and forced to alpha 255, so the button
        ' is always opaque. Without a stored colour, the palette below is cycled.
        If oFila.ColorArgb.Length > 0 Then
            _Panel.ColorBoton = System.Drawing.Color.FromArgb(255, System.Drawing.Color.FromArgb(oFila.ColorArgb))
        Else
            c = i Mod 4
            _Panel.ColorBoton = GetZoomColor(c)
        End If

        _Panel.AlineacionTextoLabel = ContentAlignment.MiddleCenter
        _Panel.ColorLetraLabel = Me.lblTitulo.ForeColor
        _Panel.ModoTamañoImagenPictureBox = PictureBoxSizeMode.StretchImage
        _Panel.FuenteTextoBoton = New Font("Century Gothic", tamLetra, FontStyle.Bold)
        _Panel.TextoBoton = oFila.SectionName
        _Panel.Anchor = AnchorStyles.Top + AnchorStyles.Bottom + AnchorStyles.Left + AnchorStyles.Right
        _Panel.Valor = oFila

        Return _Panel

    End Function


    ''' <summary>
    ''' Maps 0→fr_Zoom4, 1→fr_Zoom3, 2→fr_Zoom2 and 3→fr_Zoom1. For example, i = 6 gives 6 Mod 4 =
    ''' 2, so fr_Zoom2. Any other value returns the default, empty Color.
    ''' </summary>
    Private Function GetZoomColor(resto As Object) As System.Drawing.Color

        Dim devolver As System.Drawing.Color

        Select Case resto
            Case 0
                devolver = fr_Zoom4.BackColor
            Case 1
                devolver = fr_Zoom3.BackColor
            Case 2
                devolver = fr_Zoom2.BackColor
            Case 3
                devolver = fr_Zoom1.BackColor
        End Select

        Return devolver


    End Function


    Private Sub SectionButtonClick(ByVal sender As Object, ByVal Valor As Object)

        Dim Panel As PanelTactil.ObjetoPanel
        ' The panel control passes the clicked ObjetoPanel as Valor, and its own Valor holds the
        ' SectionRecord or Nothing.
        Panel = CType(Valor, PanelTactil.ObjetoPanel)

        Dim sqlSeccionSeleccionada As String

        If Panel.Valor Is Nothing Then
            sqlSeccionSeleccionada = "<>"
            Me.lblSeccion.Text = ""
        Else
            Dim oFila As SectionRecord

            oFila = CType(Panel.Valor, SectionRecord)
            ' SectionCode is put directly into the Seccion filter expression, so it must be text
            ' that the filter can compare with that column.
            sqlSeccionSeleccionada = oFila.SectionCode

            Me.lblSeccion.Text = oFila.SectionName
        End If

        Me.CurrentSection = sqlSeccionSeleccionada

        Filtrar_DataGridView(Me.CurrentSection, ServicesBindingSource, grid_Servicios)

    End Sub
    Private Sub MaintenanceSectionSelected(ByVal sender As Object, ByVal Valor As Object)

        Dim Panel As PanelTactil.ObjetoPanel
        Panel = CType(Valor, PanelTactil.ObjetoPanel)

        If Panel.Valor Is Nothing Then
            Me.lblSeccionSeleccionada.Text = ""
            ' "<>" in Tag marks "no section", matching the sentinel used for the main filter.
            Me.lblSeccionSeleccionada.Tag = "<>"
        Else
            Dim oFila As SectionRecord

            oFila = CType(Panel.Valor, SectionRecord)
            Me.lblSeccionSeleccionada.Tag = oFila.SectionCode

            Me.lblSeccionSeleccionada.Text = oFila.SectionName
        End If

    End Sub


    Private Sub RecoverClick(sender As Object, e As EventArgs) Handles cmdRecuperar.Click

        Dim recuperador As Recuperar.Servicios = New Recuperar.Servicios
        Dim resultado As String

        resultado = recuperador.Recuperar(Connection)

        If resultado <> "<>" Then

            ' The grid is reloaded before the search so that the recovered service is present as a
            ' row.
            cargarGridServicios()

            Dim codigo, descr As String

            codigo = Split(resultado, Chr(13))(0)
            descr = Split(resultado, Chr(13))(1)

            BuscarEnGrid(codigo, descr, String.Empty, String.Empty, grid_Servicios)

            MostrarServicio()
        End If
    End Sub


    ''' <summary>
    ''' Returns the number of rows that pass the filter. It returns 0 when ServicesBindingSource has
    ''' no data source, or after an exception has been shown in a message box.
    ''' </summary>
    Public Function Filtrar_DataGridView(seccion As String, ByVal BindingSource As BindingSource, ByVal DataGridView As DataGridView) As Integer

        If ServicesBindingSource.DataSource Is Nothing Then Return 0
        Try
            Dim Filter As String = String.Empty
            If seccion <> "<>" Then
                ' For example, section "3" gives the filter "Seccion=3", while "<>" leaves an
                ' empty filter, which shows all rows.
                Filter = "Seccion=" + seccion
            End If
            BindingSource.Filter = Filter
            DataGridView.DataSource = BindingSource.DataSource
            Return BindingSource.Count
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Shared change handler pattern: a change switches the form into changes mode only while
    ''' editing with TrackChanges already set.
    ''' </summary>
    Private Sub OnServiceValueChanged(sender As Object, e As EventArgs)
        If CanEdit = True Then
            If TrackChanges Then ModoCambios()
        End If
    End Sub

    Private Sub OnShowAtTillChanged(sender As Object, e As EventArgs) Handles chMostrarEnCaja.CheckedChanged
        If CanEdit = True Then
            If TrackChanges Then ModoCambios()
        End If
    End Sub

    Private Sub NextPositionClick(sender As Object, e As EventArgs) Handles bt_botonSig.Click
        ' Val reads the leading number of the label, so empty or non-numeric text counts as 0.
        ' Because lblPos.TextChanged is handled by OnPositionChanged, paging also counts as a change
        ' while editing.
        Me.lblPos.Text = Val(Me.lblPos.Text) + 1
        bt_botonAnt.Visible = True
    End Sub

    Private Sub PreviousPositionClick(sender As Object, e As EventArgs) Handles bt_botonAnt.Click
        Me.lblPos.Text = Val(Me.lblPos.Text) - 1
        ' The Previous button is hidden once the position drops to 0. For example, "1" becomes "0"
        ' and the button is hidden.
        If Val(Me.lblPos.Text) < 1 Then
            bt_botonAnt.Visible = False
        End If
    End Sub


    Private Sub NumericKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtSegundoImpuesto.KeyPress, txtImpuesto.KeyPress, txtPrecio.KeyPress, txtMargen.KeyPress
        Dim c As Utilidades.Comprobaciones = New Utilidades.Comprobaciones

        ' The character returned by textoNumerico replaces the typed key, using the sender's
        ' current text and DecimalDigits.
        e.KeyChar = c.textoNumerico(e.KeyChar, sender, DecimalDigits)
    End Sub

    Private Sub DigitsOnlyKeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDuracion.KeyPress
        Dim c As Utilidades.Comprobaciones = New Utilidades.Comprobaciones

        ' Duration accepts only what textoSoloNumeros returns for each key, with no decimal
        ' handling.
        e.KeyChar = c.textoSoloNumeros(e.KeyChar)
    End Sub

    Private Sub OnDescriptionChanged(sender As Object, e As EventArgs)
        If CanEdit = True Then
            If TrackChanges Then ModoCambios()
        End If
    End Sub

    Private Sub OnPositionChanged(sender As System.Object, e As System.EventArgs) Handles lblPos.TextChanged
        If CanEdit = True Then
            If TrackChanges Then ModoCambios()
        End If
    End Sub

    Private Sub OnOrderChanged(sender As Object, e As EventArgs)
        If CanEdit = True Then
            If TrackChanges Then ModoCambios()
        End If
    End Sub


    Public Function obtenernomServXCodigo(ByVal codigo As String) As String

        Dim nombre As String = ""
        Dim tr As DataTableReader
        Dim codigoNumerico As Long

        ' A non-numeric code returns "" without querying. Parsing into a Long also means only a
        ' number is placed into the SQL text.
        If Not Long.TryParse(codigo, codigoNumerico) Then Return nombre

        tr = _database.ConsultaBD_DataTableReader("SELECT * FROM Servicios WHERE Servicios.Codigo_de_Servicio=" & codigoNumerico)

        ' Only the first row's Nombre_de_Servicio is read. If there is no matching row, the result stays "".
        If tr.Read Then
            nombre = tr("Nombre_de_Servicio")
        End If

        Return nombre

    End Function

End Class
