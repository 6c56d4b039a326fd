' Runs the main form's startup and shared behaviour. The shared Instance property keeps a single
' form: it creates it once and only activates it after that, and both the Shown license check and
' FormClosing clear the slot so the next call builds a new form. lanzarPrincipal builds the
' controls with change tracking off, then applies colours, size and the edit permission. Picture
' and clear-picture handlers keep the chosen file path in picImagenTPV.Tag and call ModoCambios
' only when CanEdit and TrackChanges are both set.
Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the fields in a fixed order: code, name, price, tax, duration, then the section. The
    ''' first failure shows its message, focuses that box and returns False. The section case
    ''' focuses nothing. Only length is tested, so a box holding just spaces passes.
    ''' </summary>
    Private Function ValidateFields() As Boolean
        If txtcodigo.Text.Length > 0 Then
            If txtnombre.Text.Length > 0 Then
                If txtPrecio.Text.Length > 0 Then
                    If txtImpuesto.Text.Length > 0 Then
                        If txtDuracion.Text.Length > 0 Then
                            ' The section counts as chosen once the label's Tag no longer equals
                            ' this string-table entry.
                            If lblSeccionSeleccionada.Tag <> Resources.StringTable.ReadString(1214) Then
                                Return True
                            Else
                                MsgBox(Resources.StringTable.ReadString(2983), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
                                Return False
                            End If
                        Else
                            MsgBox(Resources.StringTable.ReadString(3075), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
                            txtDuracion.Focus()
                            Return False
                        End If
                    Else
                        MsgBox(Resources.StringTable.ReadString(3142), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
                        txtImpuesto.Focus()
                        Return False
                    End If
                Else
                    MsgBox(Resources.StringTable.ReadString(3201), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
                    txtPrecio.Focus()
                    Return False
                End If
            Else
                MsgBox(Resources.StringTable.ReadString(3256), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
                txtnombre.Focus()
                Return False
            End If
        Else
            MsgBox(Resources.StringTable.ReadString(3311), MsgBoxStyle.Information, Resources.StringTable.ReadString(3050))
            txtcodigo.Focus()
            Return False
        End If
    End Function

    ''' <summary>
    ''' The id is appended to the query text as given. Only the first row is read, and with no row
    ''' the result is an empty string.
    ''' </summary>
    Private Function GetSectionName(ByVal id As String) As Object
        Dim valor As String = ""
        Dim lector As System.Data.DataTableReader = _database.ConsultaBD_DataTableReader(Resources.StringTable.ReadString(3366) & id)
        If lector.Read() Then valor = CStr(lector(Resources.StringTable.ReadString(1142)))
        Return valor
    End Function

    ''' <summary>
    ''' When the license fails, the expiry dialog is shown modally before the form closes. The
    ''' shared slot is cleared so a later Instance call creates a fresh form.
    ''' </summary>
    Private Sub OnFormLoadCheckLicense(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Not IsLicenseValid() Then
            Dim aviso As New Avisos.frmModCaducado(Connection, _applicationTitle, _appPath, _resizer, _imagesPath)
            aviso.ShowDialog()
            _instance = Nothing
            Close()
        End If
    End Sub

    ''' <summary>
    ''' License type 3 skips the date check and counts as valid. Any other type, for example "1", is
    ''' passed as ComprobarFechas(1), and that result is returned.
    ''' </summary>
    Private Function IsLicenseValid() As Boolean
        Dim tipoLic As String = CStr(_licenseChecker.ObtenerTipoLic())
        Dim valida As Boolean = True
        If Not (tipoLic = 3) Then valida = _licenseChecker.ComprobarFechas(CInt(tipoLic))
        Return valida
    End Function

    Private Sub OnPhotoButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFoto.Click, picImagenTPV.Click
        ObtenerFoto()
    End Sub

    ''' <summary>
    ''' The Tag is set before Load, so code reading the Tag sees the new path. The picture loads
    ''' even when CanEdit is False, but the change mode is entered only when editing is allowed and
    ''' tracking is on.
    ''' </summary>
    Public Sub ObtenerFoto()
        Dim dialogo As New System.Windows.Forms.OpenFileDialog()
        dialogo.Title = Resources.StringTable.ReadString(3451)
        dialogo.InitialDirectory = System.Windows.Forms.Application.StartupPath
        dialogo.Filter = Resources.StringTable.ReadString(3514)
        dialogo.FilterIndex = 1
        dialogo.RestoreDirectory = True
        If dialogo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim archivo As String = dialogo.FileName
            If archivo.Length > 0 Then
                picImagenTPV.Tag = archivo
                picImagenTPV.Load(archivo)
                If CanEdit Then
                    If TrackChanges Then ModoCambios()
                End If
            End If
        End If
    End Sub

    Private Sub OnFormClosingResetInstance(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _instance = Nothing
    End Sub

    ''' <summary>
    ''' Clearing needs both flags. Setting the Tag to an empty string marks that no file is chosen,
    ''' matching how ObtenerFoto stores the path there.
    ''' </summary>
    Private Sub OnClearPhotoClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdQuitarImagen.Click
        If CanEdit Then
            If TrackChanges Then
                picImagenTPV.Image = Nothing
                picImagenTPV.Tag = ""
                ModoCambios()
            End If
        End If
    End Sub

    Private Sub ShowAssemblyName(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImagenTitulo.Click
        lblDll.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        lblDll.Visible = True
    End Sub

    ''' <summary>
    ''' The arguments are used only when no form exists. Later calls ignore them, activate the
    ''' existing form and return it.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As System.Data.OleDb.OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As Utilidades.Redimensionar, ByVal idiomaTrad As String) As frm_Principal
        Get
            If _instance Is Nothing Then
                _instance = New frm_Principal(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                _instance.Activate()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Tracking is off while InitializeComponent sets the controls' first values and on again
    ''' afterwards, so only later user edits can reach ModoCambios.
    ''' </summary>
    Public Sub lanzarPrincipal()
        TrackChanges = False
        InitializeComponent()
        TrackChanges = True
        _colorizer = New Utilidades.Colorear(Connection, _applicationTitle, _appPath, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & Resources.StringTable.ReadString(3684) & Me.GetType().ToString())
        _colorizer.ColorearFormulario(Me)
        ' CambiarTamaño scales the form from its current size using _formWidth and _formHeight.
        ' The fields then take the size that results.
        _resizer.ObtenerDimensiones(_formWidth, _formHeight)
        _resizer.CambiarTamaño(Me, Me.Width, Me.Height, _formWidth, _formHeight, True)
        _formWidth = Me.Width
        _formHeight = Me.Height
        ' The edit permission is read last and looked up by this form's Name.
        CanEdit = _colorizer.ObtenerRestriccionModificar(Me.Name)
    End Sub

    ''' <summary>
    ''' The report connection is only created here, not opened.
    ''' </summary>
    Public Sub AbroConexionInformes()
        Dim cadena As String = Resources.StringTable.ReadString(3687) & System.Windows.Forms.Application.StartupPath & Resources.StringTable.ReadString(3780)
        _reportConnection = New System.Data.OleDb.OleDbConnection(cadena)
    End Sub

    Private Sub ChooseDatabase()
        Dim dialogo As New System.Windows.Forms.OpenFileDialog()
        dialogo.Title = Resources.StringTable.ReadString(3811)
        dialogo.InitialDirectory = System.Windows.Forms.Application.StartupPath
        dialogo.Filter = Resources.StringTable.ReadString(3888)
        ' FilterIndex is one-based, so the second filter entry starts selected.
        dialogo.FilterIndex = 2
        dialogo.RestoreDirectory = True
        If dialogo.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Try
                Dim archivo As String = dialogo.FileName
                If archivo.Length > 0 Then
                    Dim cadena As String = Resources.StringTable.ReadString(3687) & archivo
                    ' Connection is replaced before Open. If Open fails, the message shows but the
                    ' new, closed connection stays in place.
                    Connection = New System.Data.OleDb.OleDbConnection(cadena)
                    Try
                        Connection.Open()
                    Catch exApertura As Exception
                        System.Windows.Forms.MessageBox.Show(Resources.StringTable.ReadString(3949) & exApertura.Message)
                    End Try
                End If
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(Resources.StringTable.ReadString(3949) & ex.Message)
            End Try
        End If
    End Sub

    Public Function obtenerNombreBD() As String
        Dim nombre As String = ""
        ' Takes the part of the data source's file name before the first occurrence of the
        ' string-table separator.
        nombre = Split(System.IO.Path.GetFileName(Connection.DataSource), Resources.StringTable.ReadString(4056))(0)
        ' If the lower-cased connection string contains either marker, the connection's Database
        ' property is used instead. The result is upper-cased either way.
        If LCase(Connection.ConnectionString).Contains(Resources.StringTable.ReadString(4059)) Or LCase(Connection.ConnectionString).Contains(Resources.StringTable.ReadString(4068)) Then nombre = Connection.Database
        Return UCase(nombre)
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components container is disposed only on an explicit Dispose call. The base
            ' class is always disposed, even if that step throws.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
