' Stand-ins for the suite's shared library Utilidades, with only the members the form calls:
' Utilidades1 (the licence check: it always refuses), Redimensionar (form scaling and help),
' Colorear (colour schemes; the suite's user profiles are not rebuilt, so editing is allowed),
' Idiomas (texts from the database's Traducciones table), Comprobaciones (key filters for numeric
' fields), and the classes the form only imports or creates.
Namespace Utilidades

    Public Class Utilidades1
        Public Sub New(conexion As ConexionBD, disco As String, procesador As String, nombreBD As String, ruta As String)
        End Sub

        ' No licence can be had here: the type is never the one that skips the date check.
        Public Function ObtenerTipoLic() As String
            Return "0"
        End Function

        Public Function ComprobarFechas(tipoLicencia As Integer) As Boolean
            Return False
        End Function
    End Class

    Public Class Redimensionar
        Public Sub New(conexion As Object, disco As String, procesador As String)
        End Sub

        Public Sub ObtenerDimensiones(ByRef ancho As Double, ByRef alto As Double)
            ancho = Screen.PrimaryScreen.WorkingArea.Width
            alto = Screen.PrimaryScreen.WorkingArea.Height
        End Sub

        Public Sub CambiarTamaño(formulario As Form, anchoActual As Double, altoActual As Double, anchoNuevo As Double, altoNuevo As Double, escalarFuentes As Boolean)
            formulario.Scale(New SizeF(CSng(anchoNuevo / anchoActual), CSng(altoNuevo / altoActual)))
        End Sub

        Public Sub ReducirResolucion(formulario As Form)
            formulario.Scale(New SizeF(0.9F, 0.9F))
        End Sub

        ' The suite's help viewer is not rebuilt: the help asked for is named in a message.
        Public Sub AbrirAyuda(fichero As String, ruta As String)
            MessageBox.Show(ruta & fichero, "Ayuda")
        End Sub
    End Class

    Public Class Colorear
        Private Shared ReadOnly Esquemas As Color()() = {
            New Color() {Color.FromArgb(51, 61, 84), Color.Yellow, Color.LightYellow, Color.White},
            New Color() {Color.DarkGreen, Color.Orange, Color.Honeydew, Color.WhiteSmoke},
            New Color() {Color.Maroon, Color.Gold, Color.MistyRose, Color.Linen}}
        Private _indice As Integer

        Public Sub New(conexion As Object, disco As String, procesador As String, clave As String)
        End Sub

        Public Sub ColorearFormulario(control As Control)
            For Each hijo As Control In control.Controls
                If TypeOf hijo Is Panel Then hijo.BackColor = ObtenerColor_Barras()
                If TypeOf hijo Is Button Then CType(hijo, Button).FlatAppearance.BorderColor = ObtenerColor_MarcoBoton()
                ColorearFormulario(hijo)
            Next
        End Sub

        Public Function ObtenerColor_Barras() As Color
            Return Esquemas(_indice)(0)
        End Function

        Public Function ObtenerColor_MarcoBoton() As Color
            Return Esquemas(_indice)(1)
        End Function

        Public Function ObtenerColor_Foco() As Color
            Return Esquemas(_indice)(2)
        End Function

        Public Function ObtenercolorTextBox() As Color
            Return Esquemas(_indice)(3)
        End Function

        Public Sub AumentarIndicecol()
            _indice = (_indice + 1) Mod Esquemas.Length
        End Sub

        Public Function ObtenerRestriccionModificar(nombreFormulario As String) As Boolean
            Return True
        End Function
    End Class

    Public Class Idiomas
        Public Sub TraducirFormulario(conexion As Object, formulario As Form)
            Dim textos As DataTableReader = New ConexionBD(conexion).ConsultaBD_DataTableReader("SELECT Formulario, Control, Texto FROM Traducciones")
            While textos.Read()
                If CStr(textos("Formulario")) <> formulario.Name Then Continue While
                For Each control As Control In formulario.Controls.Find(CStr(textos("Control")), True)
                    control.Text = CStr(textos("Texto"))
                Next
            End While
        End Sub
    End Class

    Public Class Comprobaciones
        ' Digits, one decimal separator and no more decimals than given; editing keys pass. A
        ' refused key comes back as Chr(0), which types nothing.
        Public Function textoNumerico(tecla As Char, caja As TextBox, decimales As Integer) As Char
            Dim separador As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            Dim posicion As Integer = caja.Text.IndexOf(separador)
            If Char.IsControl(tecla) Then Return tecla
            If tecla = separador Then Return If(posicion < 0 AndAlso decimales > 0, tecla, Chr(0))
            If Not Char.IsDigit(tecla) Then Return Chr(0)
            If posicion >= 0 AndAlso caja.SelectionStart > posicion AndAlso caja.Text.Length - posicion - 1 >= decimales Then Return Chr(0)
            Return tecla
        End Function

        Public Function textoSoloNumeros(tecla As Char) As Char
            Return If(Char.IsDigit(tecla) OrElse Char.IsControl(tecla), tecla, Chr(0))
        End Function
    End Class

    Public Class VariablesIniciales
    End Class

    Public Class VariablesGlobales
    End Class

    Public Class FuncionesComunes
    End Class

    Public Class Perfiles
    End Class

End Namespace
