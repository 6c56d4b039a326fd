' Stand-ins for the forms of the suite's other libraries that this form opens: the expiry notice
' (Avisos.frmModCaducado), the regional settings form (ConfRegional.frm_Principal), and the search
' (Buscar.Servicios) and recover (Recuperar.Servicios) dialogs. Both dialogs answer the code,
' Chr(13) and the name of the chosen service, or "<>" when cancelled.
Imports System.Data.Common

Namespace Avisos
    Public Class frmModCaducado
        Inherits Form

        Public Sub New(conexion As Object, disco As String, procesador As String, tamaño As Utilidades.Redimensionar, idioma As String)
            Text = "Licencia"
            ClientSize = New Size(360, 130)
            StartPosition = FormStartPosition.CenterScreen
            Controls.Add(New Label With {.Name = "lblMensaje", .Text = "La licencia de este programa ha caducado.", .Location = New Point(20, 20), .Size = New Size(320, 40)})
            Dim cerrar As New Button With {.Name = "cmdCerrar", .Text = "Cerrar", .Location = New Point(130, 75), .Size = New Size(100, 35), .DialogResult = DialogResult.OK}
            Controls.Add(cerrar)
            AcceptButton = cerrar
        End Sub
    End Class
End Namespace

Namespace ConfRegional
    Public Class frm_Principal
        Inherits Form

        Public ReadOnly Conexion As Object

        Public Sub New(conexion As Object, disco As String, procesador As String, tamaño As Utilidades.Redimensionar, idioma As String)
            Me.Conexion = conexion
            Name = "frm_ConfRegional"
            Text = "Configuración regional"
            ClientSize = New Size(360, 120)
            Controls.Add(New Label With {.Text = Globalization.CultureInfo.CurrentCulture.DisplayName, .Location = New Point(20, 20), .Size = New Size(320, 40)})
        End Sub
    End Class
End Namespace

Namespace Buscar
    Public Class Servicios
        Public Function Buscar(conexion As Object) As String
            Return New DialogoLista("Buscar servicio", New Utilidades.ConexionBD(conexion).ConsultaBD_DataTableReader("SELECT Codigo_de_Servicio, Nombre_de_Servicio FROM Servicios ORDER BY Nombre_de_Servicio")).Elegir()
        End Function
    End Class
End Namespace

Namespace Recuperar
    Public Class Servicios
        ' The chosen deleted row goes back into Servicios and leaves Servicios_Eliminados.
        Public Function Recuperar(conexion As Object) As String
            Dim bd As New Utilidades.ConexionBD(conexion)
            Dim resultado As String = New DialogoLista("Recuperar servicio", bd.ConsultaBD_DataTableReader("SELECT Codigo_de_Servicio, Nombre_de_Servicio FROM Servicios_Eliminados ORDER BY Nombre_de_Servicio")).Elegir()
            If resultado <> "<>" Then
                Dim codigo As New List(Of String) From {Split(resultado, Chr(13))(0)}
                bd.Ejecutar("INSERT INTO Servicios SELECT * FROM Servicios_Eliminados WHERE Codigo_de_Servicio = @p0", codigo)
                bd.Ejecutar("DELETE FROM Servicios_Eliminados WHERE Codigo_de_Servicio = @p0", codigo)
            End If
            Return resultado
        End Function
    End Class
End Namespace

' The list dialog both stand-ins show: the typed text narrows the list to the services whose code
' or name starts with it.
Friend Class DialogoLista
    Inherits Form

    Private ReadOnly _filas As New List(Of String)
    Private ReadOnly txtFiltro As New TextBox With {.Name = "txtFiltro", .Location = New Point(10, 10), .Size = New Size(360, 24)}
    Private ReadOnly lstResultados As New ListBox With {.Name = "lstResultados", .Location = New Point(10, 40), .Size = New Size(360, 220)}

    Public Sub New(titulo As String, filas As DataTableReader)
        Text = titulo
        ClientSize = New Size(380, 310)
        StartPosition = FormStartPosition.CenterScreen
        While filas.Read()
            _filas.Add(filas(0).ToString() & Chr(13) & filas(1).ToString())
        End While
        Dim aceptar As New Button With {.Name = "cmdAceptar", .Text = "Aceptar", .Location = New Point(190, 270), .Size = New Size(85, 30), .DialogResult = DialogResult.OK}
        Dim cancelar As New Button With {.Name = "cmdCancelar", .Text = "Cancelar", .Location = New Point(285, 270), .Size = New Size(85, 30), .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {txtFiltro, lstResultados, aceptar, cancelar})
        AcceptButton = aceptar
        CancelButton = cancelar
        AddHandler txtFiltro.TextChanged, AddressOf Filtrar
        AddHandler lstResultados.DoubleClick, Sub() aceptar.PerformClick()
        Filtrar(Nothing, EventArgs.Empty)
    End Sub

    Private Sub Filtrar(sender As Object, e As EventArgs)
        lstResultados.Items.Clear()
        For Each fila As String In _filas
            If fila.Split(Chr(13)).Any(Function(parte) parte.StartsWith(txtFiltro.Text, StringComparison.CurrentCultureIgnoreCase)) Then lstResultados.Items.Add(fila.Replace(Chr(13), " - "))
        Next
        If lstResultados.Items.Count > 0 Then lstResultados.SelectedIndex = 0
    End Sub

    Public Function Elegir() As String
        If ShowDialog() = DialogResult.OK AndAlso lstResultados.SelectedIndex >= 0 Then
            Return Replace(CStr(lstResultados.SelectedItem), " - ", Chr(13), 1, 1)
        End If
        Return "<>"
    End Function
End Class
