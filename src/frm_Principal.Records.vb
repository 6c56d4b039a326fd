' Keeps a catalogue of services on a form with a grid and edit fields. The navigation buttons and
' grid clicks move the grid's current cell to a row's Codigo_de_Servicio cell, then call MostrarServicio to
' show that record. While CanEdit and TrackChanges are both set, a text change in a tracked field
' calls ModoCambios, which shows the fm_boton panel and picks "Update" when no mode is set.
' NewRecord and PrepareDelete set the mode to "Insert" or "Delete" instead. SaveCurrentRecord
' branches on _currentMode: for Insert and Update it first checks through FindIdByCode that no
' other record uses the code, then guardar_datos writes the row, reloads the grid and reselects
' the saved row by ServiceId.
Imports Utilidades.ConexionBD
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports Utilidades.Perfiles
Imports PanelTactil
Imports LocucionVoz
Imports Utilidades.Redimensionar
Imports Buscar
Imports ConfRegional
Imports Utilidades.Colorear
Imports Resources


Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Opens the regional settings form without blocking this one, so it works against the same
    ''' connection and paths.
    ''' </summary>
    Private Sub OpenRegionalConfig(sender As Object, e As EventArgs) Handles Bandera.Click
        Dim cRC As New ConfRegional.frm_Principal(Connection, _applicationTitle, _appPath, _resizer, _imagesPath)
        cRC.Show()

    End Sub


    ''' <summary>
    ''' Moves down one row and stops at the last row. With 5 rows and index 4 current, 5 is not less
    ''' than 5, so the index stays 4. With no current row it targets row 1, which is clamped to 0
    ''' when there is only one row.
    ''' </summary>
    Private Sub GoToNextRecord(sender As Object, e As EventArgs) Handles cmdSiguiente.Click
        If grid_Servicios.RowCount > 0 Then
            Dim indice As Long

            If grid_Servicios.CurrentRow Is Nothing Then
                indice = 1
            Else
                indice = grid_Servicios.CurrentRow.Index + 1
            End If

            If indice >= grid_Servicios.Rows.Count Then
                indice = grid_Servicios.Rows.Count - 1
            End If

            ' MostrarServicio runs only after the current cell has moved, so the fields follow the
            ' new row.
            grid_Servicios.ClearSelection()
            grid_Servicios.CurrentCell = grid_Servicios.Rows(CInt(indice)).Cells("Codigo_de_Servicio")
            grid_Servicios.Refresh()

            MostrarServicio()

        End If
    End Sub

    Private Sub GoToLastRecord(sender As Object, e As EventArgs) Handles cmdUltimo.Click
        If grid_Servicios.RowCount > 0 Then

            grid_Servicios.ClearSelection()
            grid_Servicios.CurrentCell = grid_Servicios.Rows(grid_Servicios.RowCount - 1).Cells("Codigo_de_Servicio")
            grid_Servicios.Refresh()

            MostrarServicio()
        End If
    End Sub

    ''' <summary>
    ''' Moves up one row and stops at row 0. With no current row it goes to the first row.
    ''' </summary>
    Private Sub GoToPreviousRecord(sender As Object, e As EventArgs) Handles cmdAnterior.Click
        If grid_Servicios.RowCount > 0 Then
            Dim indice As Long

            If grid_Servicios.CurrentRow Is Nothing Then
                indice = 0
            Else
                indice = grid_Servicios.CurrentRow.Index - 1
                If indice < 0 Then
                    indice = 0
                End If
            End If

            grid_Servicios.ClearSelection()
            grid_Servicios.CurrentCell = grid_Servicios.Rows(CInt(indice)).Cells("Codigo_de_Servicio")
            grid_Servicios.Refresh()

            MostrarServicio()

        End If
    End Sub


    Private Sub GoToFirstRecord(sender As Object, e As EventArgs) Handles cmdPrimero.Click
        If grid_Servicios.RowCount > 0 Then

            grid_Servicios.ClearSelection()
            grid_Servicios.CurrentCell = grid_Servicios.Rows(0).Cells("Codigo_de_Servicio")
            grid_Servicios.Refresh()

            MostrarServicio()
        End If
    End Sub

    ''' <summary>
    ''' A click on the column header gives RowIndex -1, and that is mapped to row 0. With no rows
    ''' the click does nothing.
    ''' </summary>
    Private Sub GridCellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid_Servicios.CellClick
        If grid_Servicios.RowCount = 0 Then Exit Sub
        Dim i As Long
        i = e.RowIndex

        If i < 0 Or i >= grid_Servicios.Rows.Count Then
            i = 0
        End If


        grid_Servicios.ClearSelection()
        grid_Servicios.CurrentCell = grid_Servicios.Rows(CInt(i)).Cells("Codigo_de_Servicio")
        grid_Servicios.Refresh()

        MostrarServicio()
    End Sub

    ''' <summary>
    ''' ClearFields runs before ComputeNextCode so that the computed code replaces the "0" default.
    ''' </summary>
    Private Sub NewRecord(sender As Object, e As EventArgs) Handles cmdNuevo.Click
        CanEdit = True
        lblMensajeEliminar.Visible = False
        ClearFields()

        ComputeNextCode()

        txtnombre.Focus()
        _currentMode = "Insert"
    End Sub
    ''' <summary>
    ''' Sets ServiceId to the highest idServicio plus one (1 on an empty table). It proposes MAX(Codigo_de_Servicio)+1 as
    ''' the code. If that code is already taken, the text becomes the idServicio holding it, and if
    ''' that value is taken too, it counts upward until FindIdByCode returns -1.
    ''' </summary>
    Private Sub ComputeNextCode()
        Dim sql As String
        Dim dtr As DataTableReader

        sql = "SELECT MAX(idServicio) AS Cant FROM Servicios"
        dtr = _database.ConsultaBD_DataTableReader(sql)

        If dtr.Read Then
            ServiceId = Long.Parse(IIf(IsDBNull(dtr("Cant")), 0, dtr("Cant"))) + 1
        Else
            ServiceId = 1
        End If

        sql = "SELECT MAX(Codigo_de_Servicio) AS Cod FROM Servicios"
        dtr = _database.ConsultaBD_DataTableReader(sql)

        If dtr.Read Then
            ' On an empty table MAX gives NULL, IsNumeric of NULL is False, and the blank text
            ' then becomes "1".
            If Not IsNumeric(dtr("Cod")) Then
                txtcodigo.Text = ""
            Else
                txtcodigo.Text = CStr(dtr("Cod") + 1)
            End If
        Else
            txtcodigo.Text = CStr(1)
        End If

        If txtcodigo.Text = "" Then
            txtcodigo.Text = "1"
        End If

        Dim contadorAdiccional As Long = FindIdByCode(txtcodigo.Text)
        If contadorAdiccional > -1 Then
            txtcodigo.Text = CStr(contadorAdiccional)
            If (FindIdByCode(txtcodigo.Text)) > -1 Then
                Dim temporal As Long
                temporal = contadorAdiccional + 1
                txtcodigo.Text = CStr(temporal)
                Do While FindIdByCode(txtcodigo.Text) > -1
                    temporal = temporal + 1
                    txtcodigo.Text = CStr(temporal)
                Loop
            End If
        End If



    End Sub
    ''' <summary>
    ''' Returns the idServicio of a row whose Codigo_de_Servicio equals the numeric value of cod, leaving out
    ''' the ServiceId row, or -1 if none matches. Val("12x") gives 12, and Str(12) gives " 12" with
    ''' a leading space that the SQL tolerates. String-table text 2027 is appended after the WHERE
    ''' conditions.
    ''' </summary>
    Private Function FindIdByCode(ByVal cod As String) As Long
        Dim dtr As DataTableReader
        Dim sql As String
        Dim cant As Long

        cant = -1

        sql = "SELECT idServicio FROM Servicios WHERE Codigo_de_Servicio = " & Str(Val(cod)) & " AND idServicio <> " & ServiceId & StringTable.ReadString(2027)

        dtr = _database.ConsultaBD_DataTableReader(sql)

        If dtr.Read Then
            cant = CLng(dtr("idServicio"))

        End If

        dtr.Close()

        Return cant


    End Function

    ''' <summary>
    ''' Resets the fields to new-record defaults: zeros, show at the till checked, position 0, and
    ''' no colour or till image.
    ''' </summary>
    Private Sub ClearFields()
        txtnombre.Text = ""
        txtcodigo.Text = "0"
        txtMargen.Text = "0"
        txtPrecio.Text = "0"
        txtDuracion.Text = "0"
        txtImpuesto.Text = "0"
        txtSegundoImpuesto.Text = "0"
        picImagen.BackColor = Color.Transparent
        picImagen.Tag = ""
        picImagenTPV.Image = Nothing
        picImagenTPV.Tag = ""
        chMostrarEnCaja.Checked = True
        lblPos.Text = 0


    End Sub


    ''' <summary>
    ''' Focus colours come from the colorizer. sender is late-bound, so this only works for controls
    ''' that have BackColor.
    ''' </summary>
    Private Sub ApplyFocusColor(sender As Object, e As EventArgs) Handles txtDuracion.GotFocus, txtSegundoImpuesto.GotFocus, txtImpuesto.GotFocus, txtPrecio.GotFocus, txtnombre.GotFocus, txtcodigo.GotFocus, txtMargen.GotFocus
        sender.BackColor = _colorizer.ObtenerColor_Foco
    End Sub

    Private Sub ApplyTextBoxColor(ByVal sender As Object, ByVal e As EventArgs) Handles txtDuracion.LostFocus, txtSegundoImpuesto.LostFocus, txtImpuesto.LostFocus, txtPrecio.LostFocus, txtnombre.LostFocus, txtcodigo.LostFocus, txtMargen.LostFocus
        sender.BackColor = _colorizer.ObtenercolorTextBox
    End Sub

    ''' <summary>
    ''' Edit mode starts only when both flags are true. The section label is in the list, so
    ''' choosing a new section also counts as a change.
    ''' </summary>
    Private Sub EnterEditModeOnTextChanged(sender As Object, e As EventArgs) Handles txtnombre.TextChanged, txtcodigo.TextChanged, txtMargen.TextChanged, txtPrecio.TextChanged, txtImpuesto.TextChanged, txtDuracion.TextChanged, lblSeccionSeleccionada.TextChanged, txtSegundoImpuesto.TextChanged
        If CanEdit Then
            If TrackChanges Then
                ModoCambios()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Places the accept and cancel panel at the top, aligned with cmdPrimero. It sets "Update"
    ''' only when the mode is empty, so an Insert or Delete already under way is kept.
    ''' </summary>
    Sub ModoCambios()
        fm_boton.Top = 0
        fm_boton.Left = cmdPrimero.Left
        fm_boton.Visible = True
        lblMensajeEliminar.Visible = False
        If _currentMode = "" Then
            _currentMode = "Update"
        End If
    End Sub

    ''' <summary>
    ''' Cancel goes back to browse mode and shows the current grid row again. CanEdit is then
    ''' reloaded from the colorizer's edit restriction for this form's name.
    ''' </summary>
    Private Sub CancelEdit(sender As Object, e As EventArgs) Handles cmdCancelar.Click
        ShowBrowseMode()

        CanEdit = _colorizer.ObtenerRestriccionModificar(Me.Name)
    End Sub
    Private Sub ShowBrowseMode()
        fm_boton.Visible = False
        Label5.Visible = True
        lblMensajeEliminar.Visible = False
        MostrarServicio()
    End Sub

    ''' <summary>
    ''' Same gate as EnterEditModeOnTextChanged, but no Handles clause is attached here.
    ''' </summary>
    Private Sub EnterEditModeOnLeave(sender As Object, e As EventArgs)
        If CanEdit Then
            If TrackChanges Then
                ModoCambios()
            End If
        End If
    End Sub


    Private Sub EnterEditModeOnClick(sender As Object, e As EventArgs)
        If CanEdit Then
            If TrackChanges Then
                ModoCambios()
            End If
        End If
    End Sub

    Private Sub EnterEditModeOnChange(sender As Object, e As EventArgs)
        If CanEdit Then
            If TrackChanges Then
                ModoCambios()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The duplicate check runs for every mode. Insert and Update go ahead only when no other
    ''' record has this code. Only a successful insert reloads CanEdit.
    ''' </summary>
    Private Sub SaveCurrentRecord(sender As Object, e As EventArgs) Handles cmdAceptar.Click
        Dim idServicio As Long
        idServicio = FindIdByCode(txtcodigo.Text)

        Select Case _currentMode
            Case "Insert"
                If idServicio = -1 Then
                    If guardar_datos() Then
                        ShowBrowseMode()

                        CanEdit = _colorizer.ObtenerRestriccionModificar(Me.Name)
                    End If
                Else
                    ' Names the service that already holds the typed code.
                    MsgBox("El código " & obtenernomServXCodigo(txtcodigo.Text), MsgBoxStyle.Information, "Servicio con código repetido")

                End If


            Case "Update"
                If idServicio = -1 Then
                    If guardar_datos() Then
                        ShowBrowseMode()
                    End If


                Else
                    MsgBox("El código " & obtenernomServXCodigo(txtcodigo.Text), MsgBoxStyle.Information, "Servicio con código repetido")

                End If


            ' Delete does not look at the duplicate result. It calls DeleteCurrentService and then
            ' returns to browse mode.
            Case "Delete"
                DeleteCurrentService()


                ShowBrowseMode()
        End Select

    End Sub

    ''' <summary>
    ''' ModoCambios runs first because it hides the delete message and may set "Update". The mode
    ''' and message are set after it so they win.
    ''' </summary>
    Private Sub PrepareDelete(sender As Object, e As EventArgs) Handles cmdEliminar.Click
        ModoCambios()
        _currentMode = "Delete"
        lblMensajeEliminar.Visible = True
    End Sub

    ''' <summary>
    ''' Runs only when ValidateFields passes. Both images are copied into "Imagenes_Articulos" under the
    ''' startup folder. On Error Resume Next lets the save go on if a copy fails, for example on an
    ''' empty Tag.
    ''' </summary>
    Public Function guardar_datos() As Boolean
        Dim sSQL As String = ""
        Dim creado As Boolean = False

        If ValidateFields() Then
            On Error Resume Next
            Dim rutaImagen As String = CStr(picImagen.Tag)
            Dim nombArchivo As String = Path.GetFileName(rutaImagen)
            FileCopy(rutaImagen, Path.Combine(Application.StartupPath, "Imagenes_Articulos", nombArchivo))
            On Error GoTo 0

            On Error Resume Next
            Dim rutaImagen1 As String = CStr(picImagenTPV.Tag)
            Dim nombArchivo1 As String = Path.GetFileName(rutaImagen1)
            FileCopy(rutaImagen1, Path.Combine(Application.StartupPath, "Imagenes_Articulos", nombArchivo1))
            On Error GoTo 0

            ' Builds the values as a comma-separated list of single-quoted items in a fixed column
            ' order. Apostrophes in the code, name and image path are doubled.
            sSQL = sSQL & "'" & ServiceId & "',"
            sSQL = sSQL & "'" & Replace(txtcodigo.Text, "'", "''") & "',"
            sSQL = sSQL & "'" & Replace(txtnombre.Text, "'", "''") & "',"
            sSQL = sSQL & "'" & lblSeccionSeleccionada.Tag & "',"
            ' Empty numeric fields become 0. Non-empty text goes through CDbl, so it must parse as
            ' a number.
            sSQL = sSQL & "'" & CDbl(IIf(txtMargen.Text.Length > 0, txtMargen.Text, 0)) & "',"
            sSQL = sSQL & "'" & CDbl(IIf(txtPrecio.Text.Length > 0, txtPrecio.Text, 0)) & "',"
            sSQL = sSQL & "'" & CDbl(IIf(txtImpuesto.Text.Length > 0, txtImpuesto.Text, 0)) & "',"
            sSQL = sSQL & "'" & CDbl(IIf(txtSegundoImpuesto.Text.Length > 0, txtSegundoImpuesto.Text, 0)) & "',"
            ' Val reads leading digits only, so "90 min" is stored as 90.
            sSQL = sSQL & "'" & Val(txtDuracion.Text) & "',"
            ' CInt(True) is -1 in Visual Basic and CInt(False) is 0.
            If chMostrarEnCaja.Checked Then
                sSQL = sSQL & "'" & CInt(True) & "',"
            Else
                sSQL = sSQL & "'" & CInt(False) & "',"
            End If
            sSQL = sSQL & "'" & lblPos.Text & "',"
            ' The main image is stored as its full Tag path, while the till image is stored as its
            ' file name only.
            sSQL = sSQL & "'" & Replace(CStr(picImagen.Tag), "'", "''") & "',"
            sSQL = sSQL & "'" & Replace(nombArchivo1, "'", "''") & "'"

            If _currentMode = "Insert" Then
                _database.Insert_BD_Local("Servicios", sSQL, MigrationCode, IsLocalMode, "")
            Else
                If _currentMode = "Update" Then
                    ' The update targets idServicio = ServiceId. In local mode it also requires
                    ' Desarrollo to match _observaciones.
                    _database.Update_BD_Local("Servicios", sSQL, MigrationCode, IsLocalMode, "idServicio = " & ServiceId & IIf(IsLocalMode, " AND Desarrollo = '" & _observaciones & "'", ""), True, 16, StringTable.ReadString(2571), "", CustomerCode)
                End If
            End If

            ' Reloads the grid, selects the row whose idServicio is ServiceId, and shows it.
            ' creado stays False only when ValidateFields rejects the input.
            cargarGridServicios()

            Call BuscarEnGrid(ServiceId, "", "idServicio", "", grid_Servicios)
            MostrarServicio()
            creado = True
        End If

        Return creado

    End Function


End Class
