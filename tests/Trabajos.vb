' One test for each job of the services form, run on a database made from the shipped script.
Imports Servicios

<TestFixture>
Public Class Trabajos

    <Test>
    Public Sub AbrirMuestraLaRejillaYElPrimerServicio()
        ' With the shipped data the grid holds six services, and the first one is loaded into the
        ' fields with its price at two decimals.
        Abrir(Sub(f)
                  Assert.AreEqual(6, Rejilla(f).RowCount)
                  Assert.AreEqual("Corte caballero", Texto(f, "txtnombre"))
                  Assert.AreEqual("12.00", Texto(f, "txtPrecio"))
                  Assert.IsTrue(Control(f, "txtSegundoImpuesto").Visible)
              End Sub)
    End Sub

    <Test>
    Public Sub AbrirSoloLeeDatosYPideLaBase()
        ' A full database is copied beside the executable as Datos.mdb, and a second one is built
        ' for the file dialog to return. The DELETE keeps only id 4, so the single expected name
        ' means the rows come from the chosen database and not from Datos.mdb.
        Dim datos As String = Path.Combine(Application.StartupPath, "Datos.mdb")
        Try
            File.Copy(CrearBD(), datos, True)
            Dim elegida As String = CrearBD()
            Sqlite("DELETE FROM Servicios WHERE idServicio <> 4")
            Iniciar()
            Responder(Sub(d) ElegirArchivo(d, elegida))
            Mostrar(New frm_Principal(), Sub(f) CollectionAssert.AreEqual({"Limpieza facial"}, Nombres(f)))
        Finally
            ' The copy is removed in Finally so a leftover Datos.mdb cannot change what later
            ' tests open.
            File.Delete(datos)
        End Try
    End Sub

    <Test>
    Public Sub LaLicenciaRechazadaAvisaYCierra()
        ' The expired-licence window must appear among the shown windows, the form must end
        ' disposed, and a second Abrir must build a new instance rather than hand back the
        ' disposed one.
        Dim f = Abrir(Sub(x)
                      End Sub)
        Assert.That(Vistos, Has.Some.StartsWith("frmModCaducado"))
        Assert.IsTrue(f.IsDisposed)
        Assert.AreNotSame(f, Abrir(Sub(x)
                                   End Sub))
    End Sub

    <Test>
    Public Sub SalirCierraElFormulario()
        Abrir(Sub(f)
                  Dim cerrado As Boolean = False
                  ' The flag set in FormClosing shows that cmd_Salir closes through the normal
                  ' closing path.
                  AddHandler f.FormClosing, Sub() cerrado = True
                  Pulsar(f, "cmd_Salir")
                  Assert.IsTrue(cerrado)
              End Sub)
    End Sub

    <Test>
    Public Sub NavegarMuestraCadaServicio()
        Abrir(Sub(f)
                  ' Navigation follows the grid's order, where Tinte is last and Manicura just
                  ' before it, not the order of ids.
                  Pulsar(f, "cmdUltimo")
                  Assert.AreEqual("Tinte", Texto(f, "txtnombre"))
                  Pulsar(f, "cmdAnterior")
                  Assert.AreEqual("Manicura", Texto(f, "txtnombre"))
                  Pulsar(f, "cmdPrimero")
                  Pulsar(f, "cmdSiguiente")
                  Assert.AreEqual("Corte señora", Texto(f, "txtnombre"))
                  ' A click on row index 3 loads "Limpieza facial" into the fields, with its price
                  ' formatted to two decimals.
                  Lanzar(Rejilla(f), "OnCellClick", New DataGridViewCellEventArgs(0, 3))
                  Assert.AreEqual("Limpieza facial", Texto(f, "txtnombre"))
                  Assert.AreEqual("40.00", Texto(f, "txtPrecio"))
              End Sub)
    End Sub

    <Test>
    Public Sub LasSeccionesFiltranYAsignan()
        Abrir(Sub(f)
                  ' Estética narrows the grid to its two services and Artículos brings all six
                  ' back. Uñas, on the maintenance panel, assigns its section to the current
                  ' service (code 2), and Aceptar stores it as Seccion 3.
                  Lanzar(BotonSeccion(f, "panelSecciones", "Estética"), "OnClick", EventArgs.Empty)
                  CollectionAssert.AreEqual({"Depilación piernas", "Limpieza facial"}, Nombres(f))
                  Lanzar(BotonSeccion(f, "panelSecciones", "Artículos"), "OnClick", EventArgs.Empty)
                  Assert.AreEqual(6, Rejilla(f).RowCount)
                  Lanzar(BotonSeccion(f, "panelSeccionesMto", "Uñas"), "OnClick", EventArgs.Empty)
                  Pulsar(f, "cmdAceptar")
              End Sub)
        Assert.AreEqual("3", Sqlite("SELECT Seccion FROM Servicios WHERE Codigo_de_Servicio = 2"))
    End Sub

    <Test>
    Public Sub NuevoYGuardarInserta()
        ' The setup gives service 2 an image, yet the new row must be saved with an empty Imagen
        ' rather than take the one on screen. fm_boton stays visible only while the new service is
        ' being edited.
        Abrir(Sub(f)
                  Pulsar(f, "cmdNuevo")
                  Assert.AreEqual("7", Texto(f, "txtcodigo"))
                  Assert.AreEqual("", Texto(f, "txtnombre"))
                  Assert.IsTrue(Control(f, "fm_boton").Visible)
                  Control(f, "txtnombre").Text = "Peinado"
                  Control(f, "txtPrecio").Text = "20"
                  Pulsar(f, "cmdAceptar")
                  Assert.AreEqual(7, Rejilla(f).RowCount)
                  Assert.AreEqual("Peinado", Texto(f, "txtnombre"))
                  Assert.IsFalse(Control(f, "fm_boton").Visible)
              End Sub, , "UPDATE Servicios SET Imagen = 'corte.png' WHERE idServicio = 2")
        Assert.AreEqual("7|Peinado|20.0|", Sqlite("SELECT idServicio, Nombre_de_Servicio, Precio_de_Servicio, Imagen FROM Servicios WHERE Codigo_de_Servicio = 7"))
    End Sub

    <Test>
    Public Sub GuardarCambiosActualizaYMantieneLaFila()
        ' Saving an edit keeps the form on the same service, shows 37.5 as 37.50 and leaves its
        ' section as it was.
        Abrir(Sub(f)
                  Pulsar(f, "cmdUltimo")
                  Control(f, "txtPrecio").Text = "37.5"
                  Pulsar(f, "cmdAceptar")
                  Assert.AreEqual("Tinte", Texto(f, "txtnombre"))
                  Assert.AreEqual("37.50", Texto(f, "txtPrecio"))
              End Sub)
        Assert.AreEqual("37.5|Tinte|1", Sqlite("SELECT Precio_de_Servicio, Nombre_de_Servicio, Seccion FROM Servicios WHERE idServicio = 3"))
    End Sub

    <Test>
    Public Sub CodigoRepetidoOCampoVacioSeRechazan()
        ' Giving the current service code 3, which Tinte already owns, is refused with a message
        ' naming Tinte. A new service with an empty name is refused too, so exactly two message
        ' boxes appear and no row is added.
        Abrir(Sub(f)
                  Control(f, "txtcodigo").Text = "3"
                  Pulsar(f, "cmdAceptar")
                  Assert.That(Vistos, Has.Some.Contains(":El código Tinte#"))
                  Pulsar(f, "cmdNuevo")
                  Pulsar(f, "cmdAceptar")
                  Assert.AreEqual(6, Rejilla(f).RowCount)
              End Sub)
        Assert.AreEqual("1", Sqlite("SELECT COUNT(*) FROM Servicios WHERE Codigo_de_Servicio = 3"))
        Assert.AreEqual(2, Vistos.Where(Function(v) v.StartsWith("MessageBoxForm")).Count())
    End Sub

    <Test>
    Public Sub EliminarBorraElServicioActual()
        ' Deleting first shows the lblMensajeEliminar confirmation. After Aceptar the row leaves
        ' the grid and its name is found in Servicios_Eliminados.
        Abrir(Sub(f)
                  Pulsar(f, "cmdEliminar")
                  Assert.IsTrue(Control(f, "lblMensajeEliminar").Visible)
                  Pulsar(f, "cmdAceptar")
                  Assert.AreEqual(5, Rejilla(f).RowCount)
                  CollectionAssert.DoesNotContain(Nombres(f), "Corte caballero")
              End Sub)
        Assert.AreEqual("Corte caballero", Sqlite("SELECT Nombre_de_Servicio FROM Servicios_Eliminados"))
    End Sub

    <Test>
    Public Sub CancelarDevuelveElServicio()
        Abrir(Sub(f)
                  ' Cancelar discards the typed name, reloads the stored one and leaves edit mode.
                  Control(f, "txtnombre").Text = "Otro"
                  Pulsar(f, "cmdCancelar")
                  Assert.AreEqual("Corte caballero", Texto(f, "txtnombre"))
                  Assert.IsFalse(Control(f, "fm_boton").Visible)
              End Sub)
    End Sub

    <Test>
    Public Sub ColorFotoYPosicion()
        Abrir(Sub(f)
                  ' Responder answers the next dialog with OK, so the click on picImagen takes a
                  ' color. The box's Tag must then hold that color's ARGB value as text.
                  Responder(Sub(d) d.DialogResult = DialogResult.OK)
                  Pulsar(f, "picImagen")
                  Dim pic = CType(Control(f, "picImagen"), PictureBox)
                  Assert.AreEqual(pic.BackColor.ToArgb().ToString(), CStr(pic.Tag))
                  ' One step forward shows position 2; two steps back leave bt_botonAnt hidden.
                  Pulsar(f, "bt_botonSig")
                  Assert.AreEqual("2", Texto(f, "lblPos"))
                  Pulsar(f, "bt_botonAnt")
                  Pulsar(f, "bt_botonAnt")
                  Assert.IsFalse(Control(f, "bt_botonAnt").Visible)
                  f.ObtenerFoto()
                  Pulsar(f, "cmdAceptar")
                  ' Removing the image clears picImagenTPV's Tag, and the row ends with
                  ' Posicion_imagen 0 and an empty Imagen.
                  Pulsar(f, "cmdQuitarImagen")
                  Assert.AreEqual("", CStr(Control(f, "picImagenTPV").Tag))
              End Sub)
        Assert.AreEqual("0|", Sqlite("SELECT Posicion_imagen, Imagen FROM Servicios WHERE idServicio = 2"))
    End Sub

    <Test>
    Public Sub LosCamposNumericosSoloAdmitenCifras()
        Abrir(Sub(f)
                  ' A letter typed into the price is dropped (KeyChar set to Chr(0)), while a
                  ' digit passes into the duration unchanged.
                  Dim tecla As New KeyPressEventArgs("a"c)
                  Lanzar(Control(f, "txtPrecio"), "OnKeyPress", tecla)
                  Assert.AreEqual(Chr(0), tecla.KeyChar)
                  tecla = New KeyPressEventArgs("5"c)
                  Lanzar(Control(f, "txtDuracion"), "OnKeyPress", tecla)
                  Assert.AreEqual("5"c, tecla.KeyChar)
              End Sub)
    End Sub

    <Test>
    Public Sub BuscarYRecuperar()
        Abrir(Sub(f)
                  ' The scripted search dialog filters on "Mani" and accepts, which must land on
                  ' Manicura. After it is deleted, accepting the recover dialog returns it to the
                  ' grid and leaves Servicios_Eliminados empty.
                  Responder(Sub(d)
                                Control(d, "txtFiltro").Text = "Mani"
                                CType(Control(d, "cmdAceptar"), Button).PerformClick()
                            End Sub)
                  Pulsar(f, "cmdBuscar")
                  Assert.AreEqual("Manicura", Texto(f, "txtnombre"))
                  Pulsar(f, "cmdEliminar")
                  Pulsar(f, "cmdAceptar")
                  Responder(Sub(d) CType(Control(d, "cmdAceptar"), Button).PerformClick())
                  Pulsar(f, "cmdRecuperar")
                  Assert.AreEqual("Manicura", Texto(f, "txtnombre"))
                  Assert.AreEqual(6, Rejilla(f).RowCount)
              End Sub)
        Assert.AreEqual("0", Sqlite("SELECT COUNT(*) FROM Servicios_Eliminados"))
    End Sub

    <Test>
    Public Sub BotonesDeCabeceraYTraduccion()
        ' Opened with "EN", the captions are in English. The flag opens frm_ConfRegional, help
        ' shows a message box, Zoom1 narrows the form and Zoom2 changes the button panel's color.
        Abrir(Sub(f)
                  Assert.AreEqual("New", Texto(f, "cmdNuevo"))
                  Pulsar(f, "Bandera")
                  Assert.IsTrue(Application.OpenForms.Cast(Of Form).Any(Function(x) x.Name = "frm_ConfRegional"))
                  Pulsar(f, "cmd_Ayuda")
                  Assert.That(Vistos, Has.Some.StartsWith("MessageBoxForm"))
                  Dim ancho As Integer = f.Width
                  Pulsar(f, "fr_Zoom1")
                  Assert.Less(f.Width, ancho)
                  Dim color As Color = Control(f, "fr_botones").BackColor
                  Pulsar(f, "fr_Zoom2")
                  Assert.AreNotEqual(color, Control(f, "fr_botones").BackColor)
              End Sub, "EN")
    End Sub
End Class
