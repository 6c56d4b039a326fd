' Stand-ins for the suite's controls: PanelTactil (a touch panel that lays out ObjetoPanel buttons
' in pages of rows x columns, with arrows to page), LocucionVoz and LocucionVozMini (voice-over
' buttons: audio is a device and is not rebuilt, these keep only the properties the form sets) and
' BotonAyuda (a help button that keeps its help page).
Namespace PanelTactil

    Public Class ObjetoPanel
        Inherits Button

        Public Event ClickBoton(sender As Object, Valor As Object)

        Public Property Valor As Object
        Public Property VisibleLabel As Boolean
        Public Property AlineacionTextoLabel As ContentAlignment
        Public Property ColorLetraLabel As Color
        Public Property ModoTamañoImagenPictureBox As PictureBoxSizeMode

        Public Property ColorBoton As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Property ColorMarcoBoton As Color
            Get
                Return FlatAppearance.BorderColor
            End Get
            Set(value As Color)
                FlatStyle = FlatStyle.Flat
                FlatAppearance.BorderColor = value
            End Set
        End Property

        Public Property FuenteTextoBoton As Font
            Get
                Return Font
            End Get
            Set(value As Font)
                Font = value
            End Set
        End Property

        Public Property TextoBoton As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent ClickBoton(Me, Me)
        End Sub
    End Class

    Public Class PanelTactil
        Inherits Panel

        Private _lista As New List(Of Object)
        Private _pagina As Integer
        Private ReadOnly _izquierda As New Button With {.Name = "FlechaIzq", .Text = "<"}
        Private ReadOnly _derecha As New Button With {.Name = "FlechaDer", .Text = ">"}

        Public Property ColorActivado As Boolean
        Public Property ColorVisible As Boolean
        Public Property MovimientoActivado As Boolean
        Public Property MovimientoVisible As Boolean
        Public Property FlechaIzqVisible As Boolean = True
        Public Property FlechaDerVisible As Boolean = True
        Public Property NumFilasPanelInterno As Integer = 1
        Public Property NumColumnasPanelInterno As Integer = 1

        Public Property ColorFondoPanel As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property

        Public Sub New()
            AddHandler _izquierda.Click, Sub() Paginar(-1)
            AddHandler _derecha.Click, Sub() Paginar(1)
        End Sub

        Private ReadOnly Property PorPagina As Integer
            Get
                Return Math.Max(1, NumFilasPanelInterno * NumColumnasPanelInterno)
            End Get
        End Property

        Public Sub MostrarLista(lista As List(Of Object))
            _lista = lista
            _pagina = 0
            Colocar()
        End Sub

        Private Sub Paginar(paso As Integer)
            Dim paginas As Integer = Math.Max(1, CInt(Math.Ceiling(_lista.Count / PorPagina)))
            _pagina = (_pagina + paso + paginas) Mod paginas
            Colocar()
        End Sub

        Protected Overrides Sub OnResize(eventargs As EventArgs)
            MyBase.OnResize(eventargs)
            If _lista IsNot Nothing Then Colocar()
        End Sub

        ' The arrows take the left and right edges; the page's buttons fill the cells between.
        Private Sub Colocar()
            SuspendLayout()
            Controls.Clear()
            Dim flecha As Integer = 30
            _izquierda.SetBounds(0, 0, flecha, Height)
            _derecha.SetBounds(Width - flecha, 0, flecha, Height)
            _izquierda.Visible = FlechaIzqVisible
            _derecha.Visible = FlechaDerVisible
            Controls.Add(_izquierda)
            Controls.Add(_derecha)
            Dim ancho As Integer = Math.Max(1, (Width - 2 * flecha) \ Math.Max(1, NumColumnasPanelInterno))
            Dim alto As Integer = Math.Max(1, Height \ Math.Max(1, NumFilasPanelInterno))
            For i As Integer = _pagina * PorPagina To Math.Min(_lista.Count, (_pagina + 1) * PorPagina) - 1
                Dim celda As Integer = i - _pagina * PorPagina
                Dim boton As Control = CType(_lista(i), Control)
                boton.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                boton.SetBounds(flecha + (celda Mod NumColumnasPanelInterno) * ancho, (celda \ NumColumnasPanelInterno) * alto, ancho, alto)
                Controls.Add(boton)
            Next
            ResumeLayout()
        End Sub
    End Class

End Namespace

Namespace LocucionVoz

    Public Class LocucionVoz
        Inherits Button

        Public Property AudiosBotonAyuda As String
        Public Property AudiosNomPrograma As String
        Public Property AudiosTipoProgramaAyuda As String
        Public Property CambiarTextoBoton As String
        Public Property IdAudio As String
    End Class

    Public Class LocucionVozMini
        Inherits Button

        Public Property AudiosBotonAyuda As String
        Public Property AudiosNomPrograma As String
        Public Property AudiosTipoProgramaAyuda As String
        Public Property IdAudio As String

        Public Property ColorFondoBoton As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property
    End Class

End Namespace

Namespace BotonAyuda

    Public Class BotonAyuda
        Inherits Button

        Public Property WebAyuda As String
    End Class

End Namespace
