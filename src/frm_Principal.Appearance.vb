' Handles this form's resize scaling, toolbar hint labels, colour cycling and interface
' translation. The three resize handlers share _formWidth and _formHeight as a baseline.
' ResizeBegin records the baseline. ResizeEnd, and a resize that leaves the window maximized, put
' the form back to the baseline, pass the baseline and the new size to _resizer.CambiarTamaño, and
' then store the form's resulting size as the next baseline. Each hint label is shown while the
' pointer moves over its toolbar control and hidden when the pointer leaves.
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Captures the size before a drag starts, so ScaleOnResize compares against this size and not
    ''' against the size left by the previous scaling.
    ''' </summary>
    Private Sub RememberSize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        _formWidth = Me.Width
        _formHeight = Me.Height
    End Sub

    ''' <summary>
    ''' Example: the baseline is 800x600 and the user drags to 1000x750. Then anc=1000 and alt=750,
    ''' the form snaps back to 800x600, and CambiarTamaño receives 800, 600, 1000 and 750.
    ''' </summary>
    Private Sub ScaleOnResize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim anc, alt As Double

        anc = Me.Width
        alt = Me.Height
        ' The form is put back to the baseline so the call starts from the dimensions that
        ' _formWidth and _formHeight describe.
        Me.Width = CInt(_formWidth)
        Me.Height = CInt(_formHeight)
        Call _resizer.CambiarTamaño(Me, _formWidth, _formHeight, anc, alt, True)
        ' The baseline is read back from the form instead of being copied from anc and alt, so it
        ' matches whatever size the call actually leaves.
        _formWidth = Me.Width
        _formHeight = Me.Height
    End Sub

    ''' <summary>
    ''' Resize fires for every size change, but only the maximized state is scaled here, because
    ''' maximizing does not raise ResizeBegin or ResizeEnd. This handler reuses the baseline from
    ''' the last scaling.
    ''' </summary>
    Private Sub ScaleWhenMaximized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim anc, alt As Double

        If Me.WindowState = FormWindowState.Maximized Then
            anc = Me.Width
            alt = Me.Height
            Me.Width = CInt(_formWidth)
            Me.Height = CInt(_formHeight)
            Call _resizer.CambiarTamaño(Me, _formWidth, _formHeight, anc, alt, True)
            _formWidth = Me.Width
            _formHeight = Me.Height
        End If
    End Sub

    ''' <summary>
    ''' Delegates to _resizer with the whole form; the baseline fields are not updated here.
    ''' </summary>
    Private Sub ApplyReducedResolution(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom1.Click

        _resizer.ReducirResolucion(Me)


    End Sub

#Region "Mensajes de Información Nuevos"
    ''' <summary>
    ''' Each hint is shown on MouseMove rather than MouseEnter, so it reappears whenever the pointer
    ''' moves over the control, even after something else has hidden it.
    ''' </summary>
    Private Sub ShowZoom1Info(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fr_Zoom1.MouseMove

        LblInfo_Zoom1.Visible = True
    End Sub

    Private Sub HideZoom1Info(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom1.MouseLeave
        LblInfo_Zoom1.Visible = False
    End Sub

    Private Sub ShowZoom2Info(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fr_Zoom2.MouseMove
        LblInfo_Zoom2.Visible = True

    End Sub

    Private Sub HideZoom2Info(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom2.MouseLeave
        LblInfo_Zoom2.Visible = False
    End Sub

    Private Sub ShowZoom3Info(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fr_Zoom3.MouseMove
        LblInfo_Zoom3.Visible = True
    End Sub

    Private Sub HideZoom3Info(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom3.MouseLeave
        LblInfo_Zoom3.Visible = False
    End Sub

    Private Sub ShowZoom4Info(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fr_Zoom4.MouseMove
        LblInfo_Zoom4.Visible = True
    End Sub

    Private Sub HideZoom4Info(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom4.MouseLeave
        LblInfo_Zoom4.Visible = False
    End Sub

    Private Sub OnZoom4Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fr_Zoom4.Click

    End Sub

    Private Sub ShowFlagInfo(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Bandera.MouseMove
        lblInfo_bandera.Visible = True
    End Sub

    Private Sub HideFlagInfo(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bandera.MouseLeave
        lblInfo_bandera.Visible = False
    End Sub

    ''' <summary>
    ''' The index is advanced before painting, so each click colours the form with the next scheme
    ''' instead of repainting the current one.
    ''' </summary>
    Private Sub ApplyColorScheme(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fr_Zoom2.Click
        _colorizer.AumentarIndicecol()
        _colorizer.ColorearFormulario(Me)
    End Sub

    Private Sub OnZoom3Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fr_Zoom3.Click


    End Sub
#End Region

    ''' <summary>
    ''' Nothing is translated while _imagesPath is empty.
    ''' </summary>
    Private Sub ApplyTranslation()
        If _imagesPath <> "" Then


            ' TrackChanges is cleared while texts are replaced and set to True afterwards, whatever
            ' its value was before the call.
            TrackChanges = False
            ' A new Idiomas instance is created on every call.
            _languages = New Utilidades.Idiomas
            _languages.TraducirFormulario(Connection, Me)
            TrackChanges = True

        End If
    End Sub

    ''' <summary>
    ''' The timer acts once, because it disables itself on its first tick.
    ''' </summary>
    Private Sub OnLanguageTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrIdiomas.Tick
        tmrIdiomas.Enabled = False


        ' Frame4 is made to end one pixel above lbIdiomas.
        Frame4.Height = lbIdiomas.Top - 1
    End Sub
End Class
