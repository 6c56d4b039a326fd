' Loads every service row from the database into a DataSet, binds it to the grid and copies the
' current row into the edit controls. The constructors set the connection and paths, then open the
' report connection and apply the translation. The Load event creates the database wrapper before
' PantallaInicial runs, so the Empresa, Configuracion, PARAMETROS and Clientes queries need that
' order. PantallaInicial reads settings before filling the grid, so DecimalDigits and the
' second-tax flag are known when MostrarServicio formats the values.
Imports Utilidades.VariablesGlobales
Imports Utilidades.FuncionesComunes
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form


#Region "Declaraciones"

    Dim _isSaving As Boolean = False
    Dim _mostrarHuerfanos As Boolean = False
    Dim _modificarDisHijos As Boolean = False
    ''' <summary>
    ''' Default number of decimals for FormatNumber, replaced by the value CargarDatosIniciales
    ''' reads.
    ''' </summary>
    Dim DecimalDigits As Integer = 2
    Dim _dataSet As New DataSet
    Dim IsLocalMode As Boolean = False
    Dim MigrationCode As String = ""
    ''' <summary>
    ''' Stays -1 when no customer matches the NIF lookup in CargarDatosIniciales.
    ''' </summary>
    Dim CustomerCode As Long = -1
    Dim _lastSearchText As String = ""
    Dim CanEdit As Boolean = True
    Dim TrackChanges As Boolean = True
    Dim _observaciones As String = ""
    Dim CurrentSection As String = -1
    Dim ServicesBindingSource As New BindingSource
    Dim _initialVariables As New Utilidades.VariablesIniciales
#End Region

    Public Sub New(conexion As OleDb.OleDbConnection, disco As String, proc As String, tamaño As Utilidades.Redimensionar, idiomaTrad As String)

        Connection = conexion
        _applicationTitle = disco
        _appPath = proc

        _resizer = tamaño
        _imagesPath = idiomaTrad

        ' The two strings are joined with no separator, so "A" and "B" give "AB", which is later
        ' matched against Clientes.NIF.
        _customerNif = _applicationTitle & _appPath
        '**************  PARA QUE ABRA LAS BBDD      ********************
        AbroConexionInformes()
        _descriptionText = obtenerNombreBD()
        lanzarPrincipal()
        ApplyTranslation()

    End Sub

    Public Sub New()

        '**************  PARA QUE ABRA LAS BBDD      ********************
        Call ObtenerDisco_Procesador(_applicationTitle, _appPath)
        _customerNif = _applicationTitle & _appPath
        AbroConexionInformes()
        ChooseDatabase()
        _descriptionText = obtenerNombreBD()
        _resizer = New Utilidades.Redimensionar(Connection, _applicationTitle, _appPath)
        lanzarPrincipal()
        ApplyTranslation()

    End Sub

    Public Sub CargarDatosMigracion()
        ' The flags are reset first, so they stay False and "" when Empresa has no row or imagen
        ' is null.
        MigrationCode = ""
        IsLocalMode = False
        Dim drTodos As DataTableReader = _database.ConsultaBD_DataTableReader("Select imagen from Empresa")
        If drTodos.Read() Then
            If IsDBNull(drTodos("imagen")) Then
                IsLocalMode = False
                MigrationCode = ""
            Else
                ' These are separate Ifs, not ElseIf, but the three values are exact and distinct,
                ' so at most one applies; any other text keeps the defaults. For example, "NO"
                ' gives IsLocalMode True and MigrationCode "NO".
                If drTodos("imagen") = "" Then
                    IsLocalMode = False
                    MigrationCode = ""
                End If
                If drTodos("imagen") = "NO" Then
                    IsLocalMode = True
                    MigrationCode = drTodos("imagen")
                End If
                If drTodos("imagen") = "SI|" Then
                    IsLocalMode = True
                    MigrationCode = drTodos("imagen")
                End If
            End If
        End If
    End Sub

    Private Sub CloseForm(sender As System.Object, e As System.EventArgs) Handles cmd_Salir.Click
        ' Clearing the shared instance makes the next open build a fresh form.
        _instance = Nothing
        Me.Close()
    End Sub

    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The wrapper is created here rather than in the constructor; every query in
        ' PantallaInicial goes through it.
        _database = New Utilidades.ConexionBD(Connection)
        _licenseChecker = New Utilidades.Utilidades1(_database, _applicationTitle, _appPath, _descriptionText, System.Windows.Forms.Application.StartupPath)
        PantallaInicial()
    End Sub


    Public Sub PantallaInicial()

        LocucionVozMini1.ColorFondoBoton = _colorizer.ObtenerColor_Barras
        ButtonBorderColor = _colorizer.ObtenerColor_MarcoBoton
        CargarDatosMigracion()
        Call CargarDatosIniciales()
        Call LoadSections()


        Call cargarGridServicios()
        Call MostrarServicio()
        ' The second-tax label and box appear only when ver_segundo_impuesto in PARAMETROS is
        ' true.
        If _verSegundoImpuesto = True Then
            Label8.Visible = True
            txtSegundoImpuesto.Visible = True
            Label7.Visible = True
        Else
            Label8.Visible = False
            txtSegundoImpuesto.Visible = False
            Label7.Visible = False
        End If

        ' Contains is case-sensitive, so only that exact spelling in the database name hides
        ' Frame4.
        If _descriptionText.Contains("Coyote") Then
            Frame4.Visible = False
        End If
    End Sub

    Public Sub CargarDatosIniciales()
        ' Only the first row of each query is read; if a table is empty, the fields keep their
        ' earlier values.
        Dim drTodos As DataTableReader = _database.ConsultaBD_DataTableReader("SELECT * FROM Configuracion")
        If drTodos.Read() Then
            ' Any nonzero value means True, so 0 gives False and 1 or -1 gives True.
            _modificarDisHijos = IIf(drTodos("Modificar_Dis_Hijos") = 0, False, True)
            _mostrarHuerfanos = IIf(drTodos("Mostrar_Huerfanos") = 0, False, True)
        End If
        drTodos = _database.ConsultaBD_DataTableReader("SELECT Decimales_Precio,ver_segundo_impuesto,Margen_AutoCalculo,Margen_Auto,ImagenFondo,ImagenCaja,Color_Ventana FROM PARAMETROS")
        If drTodos.Read() Then
            ' A null value gives zero decimals, so prices display as whole numbers.
            DecimalDigits = IIf(IsDBNull(drTodos("Decimales_Precio")), 0, drTodos("Decimales_Precio"))
            _verSegundoImpuesto = drTodos("ver_segundo_impuesto")
            _margenAuto = IIf(IsDBNull(drTodos("Margen_Auto")), "", drTodos("Margen_Auto"))
        End If
        ' Single quotes are doubled so the code stays one SQL literal, e.g. O'Neil becomes
        ' O''Neil.
        drTodos = _database.ConsultaBD_DataTableReader("SELECT Codigo_de_Cliente From Clientes WHERE NIF='" & Replace(_customerNif, "'", "''") & "'")
        If drTodos.Read() Then
            CustomerCode = drTodos("Codigo_de_Cliente")

        End If
    End Sub

    Public Sub cargarGridServicios()
        ' The LEFT JOINs keep services with no Cajas or Secciones row, with nulls in the joined
        ' columns. A service with several Cajas rows appears once per row. Rows are ordered by
        ' name.
        Dim SelectSql As String = "SELECT Servicios.idServicio,Servicios.Codigo_de_Servicio,Servicios.Nombre_de_Servicio,Servicios.Precio_de_Servicio,Servicios.Seccion,Secciones.Nombre_de_Seccion,Servicios.Bloqueada,Servicios.Categoria_descuento,Servicios.Color,Servicios.Codigo_PLU,Servicios.Impuesto,Servicios.Margen,Servicios.Impuesto_porcentaje,Servicios.Margen_porcentaje,Servicios.Precio_sin_impuesto,Servicios.Duracion,Servicios.Mostrar_en_caja,Cajas.Seccion_de_la_caja,Servicios.Impuesto_porcentaje_2,Servicios.Imagen,Servicios.Posicion_imagen,Servicios.Precio_de_servicio_2,Servicios.Fecha_del_ultimo_precio,Servicios.observaciones FROM (Servicios LEFT JOIN Cajas ON Servicios.Codigo_de_Servicio = Cajas.Codigo_de_Servicio) LEFT JOIN Secciones ON Servicios.Seccion = Secciones.Codigo_de_Seccion ORDER BY Servicios.Nombre_de_Servicio"
        Dim comandoSql As New OleDb.OleDbDataAdapter(SelectSql, Connection)
        ' Reset drops the previous table and schema, so a reload replaces the rows instead of
        ' adding to them.
        _dataSet.Reset()
        comandoSql.Fill(_dataSet, "Servicios")
        grid_Servicios.DataSource = _dataSet.Tables("Servicios")
        ServicesBindingSource.DataSource = _dataSet.Tables("Servicios")

        ' Every column is hidden, then only code, name and price are shown again, matched by
        ' lower-cased name.
        For I = 0 To Me.grid_Servicios.Columns.Count - 1
            grid_Servicios.Columns(I).Visible = False
            If LCase(grid_Servicios.Columns(I).Name) = "codigo_de_servicio" Or LCase(grid_Servicios.Columns(I).Name) = "nombre_de_servicio" Or LCase(grid_Servicios.Columns(I).Name) = "precio_de_servicio" Then grid_Servicios.Columns(I).Visible = True
        Next
    End Sub

    Public Sub MostrarServicio()
        ' TrackChanges is False while the controls are filled and becomes True only after the whole
        ' row is copied.
        TrackChanges = False

        ClearFields()

        Dim cont As Long
        ' With an empty grid the method returns after ClearFields, leaving TrackChanges False.
        If grid_Servicios.RowCount = 0 Then
            Exit Sub
        Else
            If grid_Servicios.CurrentRow Is Nothing Then
                ' With no current row, the first row is shown.
                cont = 0
            Else
                cont = grid_Servicios.CurrentRow.Index
            End If
        End If
        With grid_Servicios.Rows(cont)

            ServiceId = .Cells("idServicio").Value

            txtcodigo.Text = IIf(IsDBNull(.Cells("codigo_de_servicio").Value), "", .Cells("codigo_de_servicio").Value)
            txtnombre.Text = IIf(IsDBNull(.Cells("nombre_de_servicio").Value), "", .Cells("nombre_de_servicio").Value)
            ' With DecimalDigits 2, a price of 12.5 shows as "12.50" and a null shows as "0.00".
            txtPrecio.Text = FormatNumber(IIf(IsDBNull(.Cells("precio_de_servicio").Value), "0", .Cells("precio_de_servicio").Value), DecimalDigits)
            lblSeccionSeleccionada.Text = If(IsDBNull(.Cells("Seccion").Value), "No Asignado", GetSectionName(.Cells("Seccion").Value))
            ' The Tag keeps the section code as text, as the section pick does, or "0" when none
            ' is assigned, while the label shows text.
            lblSeccionSeleccionada.Tag = IIf(IsDBNull(.Cells("Seccion").Value), "0", CStr(.Cells("Seccion").Value))
            txtImpuesto.Text = FormatNumber(IIf(IsDBNull(.Cells("Impuesto_porcentaje").Value), "0", .Cells("Impuesto_porcentaje").Value), DecimalDigits)
            txtMargen.Text = FormatNumber(IIf(IsDBNull(.Cells("Margen_porcentaje").Value), "0", .Cells("Margen_porcentaje").Value), DecimalDigits)
            txtDuracion.Text = IIf(IsDBNull(.Cells("Duracion").Value), "0", .Cells("Duracion").Value)
            ' A nonzero Mostrar_en_caja value ticks the box.
            chMostrarEnCaja.Checked = IIf(.Cells("Mostrar_en_caja").Value = 0, False, True)
            txtSegundoImpuesto.Text = FormatNumber(IIf(IsDBNull(.Cells("Impuesto_porcentaje_2").Value), "0", .Cells("Impuesto_porcentaje_2").Value), DecimalDigits)

            lblEjemploColor.Visible = True
            lblEjemploColor.BackColor = picImagen.BackColor
            picImagen.Image = Nothing
            picImagen.Tag = ""
            If Not IsDBNull(.Cells("Color").Value) Then
                If .Cells("Color").Value.ToString.Length > 0 Then
                    ' The stored integer is forced to alpha 255 so the colour is always opaque.
                    ' For example, 255 gives solid blue even though its alpha byte is 0.
                    picImagen.BackColor = Color.FromArgb(255, Color.FromArgb(.Cells("Color").Value))
                    lblEjemploColor.Visible = False
                End If

            End If
            picImagenTPV.Image = Nothing
            picImagenTPV.Tag = ""
            lblFoto.Visible = True
            If Not IsDBNull(.Cells("Imagen").Value) Then
                If .Cells("Imagen").Value.ToString.Length > 0 Then
                    ' Errors are ignored from here, so if the file fails to load, the Tag is still
                    ' set and lblFoto is still hidden.
                    On Error Resume Next
                    ' The image file is looked up in the Imagenes_Articulos folder under the
                    ' application's startup path.
                    picImagenTPV.Load(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Imagenes_Articulos", .Cells("Imagen").Value.ToString))
                    picImagenTPV.Tag = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "Imagenes_Articulos", .Cells("Imagen").Value.ToString)
                    lblFoto.Visible = False
                    On Error GoTo 0
                End If
            End If

            ' A null position shows as "0".
            lblPos.Text = IIf(IsDBNull(.Cells("posicion_imagen").Value), "0", .Cells("posicion_imagen").Value)
            _observaciones = IIf(IsDBNull(.Cells("observaciones").Value), "", .Cells("observaciones").Value)


        End With
        TrackChanges = True
        ' Clearing the mode after the copy leaves the screen in its plain viewing state.
        _currentMode = ""
    End Sub

    Private Sub ShowHelp(sender As System.Object, e As System.EventArgs) Handles cmd_Ayuda.Click
        Dim ficheroAyuda As String = ""
        If _descriptionText = "" Then ficheroAyuda = ""
        ' The help target is the startup path joined with the lower-cased form title.
        _resizer.AbrirAyuda(ficheroAyuda, System.Windows.Forms.Application.StartupPath & "" & LCase(Replace(lblTitulo.Text, "", "")) & "")
    End Sub


End Class
