' The rules the jobs rest on: the proposed code, a new id after a delete, the decimals setting, the
' grid search and the key filters of the numeric fields.
Imports Servicios

<TestFixture>
Public Class Reglas

    <Test>
    Public Sub UnaTablaVaciaProponeElCodigoUno()
        ' The DELETE handed to Abrir empties Servicios before the form loads, so with zero rows in
        ' the grid the proposed code must start at 1.
        Abrir(Sub(f)
                  Assert.AreEqual(0, Rejilla(f).RowCount)
                  Pulsar(f, "cmdNuevo")
                  Assert.AreEqual("1", Texto(f, "txtcodigo"))
              End Sub, , "DELETE FROM Servicios")
    End Sub

    <Test>
    Public Sub TrasEliminarElNuevoServicioNoPisaAOtro()
        Abrir(Sub(f)
                  Pulsar(f, "cmdEliminar")
                  Pulsar(f, "cmdAceptar")
                  Pulsar(f, "cmdNuevo")
                  Control(f, "txtnombre").Text = "Peinado"
                  Control(f, "txtPrecio").Text = "20"
                  Pulsar(f, "cmdAceptar")
                  Assert.AreEqual("Peinado", Texto(f, "txtnombre"))
                  Control(f, "txtPrecio").Text = "22"
                  Pulsar(f, "cmdAceptar")
              End Sub)
        Assert.AreEqual("1|Corte señora|18.5,3|Tinte|35.0,4|Limpieza facial|40.0,5|Depilación piernas|25.75,6|Manicura|15.0,7|Peinado|22.0",
                        Sqlite("SELECT group_concat(idServicio || '|' || Nombre_de_Servicio || '|' || Precio_de_Servicio) FROM (SELECT * FROM Servicios ORDER BY idServicio)"))
    End Sub

    <Test>
    Public Sub SinDecimalesEnParametrosLosPreciosSonEnteros()
        ' With Decimales_Precio set to NULL, a price of 12 must show as "12", not the "12.00" seen
        ' with the shipped settings.
        Abrir(Sub(f) Assert.AreEqual("12", Texto(f, "txtPrecio")), , "UPDATE PARAMETROS SET Decimales_Precio = NULL")
    End Sub

    <Test>
    Public Sub BuscarEnGridPideTextoYBuscaPorElPrincipio()
        Abrir(Sub(f)
                  ' An empty search text gives False even when a second value ("Tinte") is given.
                  ' "lim" then selects "Limpieza facial" by its start, whatever the case, and "zz"
                  ' matches nothing.
                  Assert.IsFalse(f.BuscarEnGrid("", "Tinte", "Nombre_de_Servicio", "", Rejilla(f)))
                  Assert.IsTrue(f.BuscarEnGrid("lim", "", "Nombre_de_Servicio", "", Rejilla(f)))
                  Assert.AreEqual("Limpieza facial", Rejilla(f).CurrentRow.Cells("Nombre_de_Servicio").Value)
                  Assert.IsFalse(f.BuscarEnGrid("zz", "", "Nombre_de_Servicio", "", Rejilla(f)))
              End Sub)
    End Sub

    <Test>
    Public Sub LasTeclasRespetanSeparadorYDecimales()
        ' The separator is taken from the current culture, so the cases below hold under any
        ' regional setting.
        Dim separador As Char = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator(0)
        Abrir(Sub(f)
                  Dim precio = CType(Control(f, "txtPrecio"), TextBox)
                  ' The caret sits at the end of a price that already shows its decimals. There a
                  ' further digit and a second separator are refused (KeyChar becomes Chr(0)),
                  ' backspace goes through unchanged, and the duration box refuses any separator.
                  precio.SelectionStart = precio.Text.Length
                  For Each caso In {New With {.Caja = "txtPrecio", .Tecla = "3"c, .Sale = Chr(0)},
                                    New With {.Caja = "txtPrecio", .Tecla = separador, .Sale = Chr(0)},
                                    New With {.Caja = "txtPrecio", .Tecla = Chr(8), .Sale = Chr(8)},
                                    New With {.Caja = "txtDuracion", .Tecla = separador, .Sale = Chr(0)}}
                      Dim tecla As New KeyPressEventArgs(caso.Tecla)
                      Lanzar(Control(f, caso.Caja), "OnKeyPress", tecla)
                      Assert.AreEqual(caso.Sale, tecla.KeyChar, caso.Caja & " " & caso.Tecla)
                  Next
              End Sub)
    End Sub
End Class
