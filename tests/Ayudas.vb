' Test helpers: a database made from the shipped script for each test, the form opened as the suite
' opens it with the test's steps run after its Load, and dialogs answered in the order they open.
Imports System.Diagnostics
Imports System.Reflection

Public Module Ayudas
    Public BD As String
    Public ReadOnly Vistos As New List(Of String)
    Private ReadOnly _respuestas As New Queue(Of Action(Of Form))
    Private _reloj As Timer

    Public Function CrearBD() As String
        BD = Path.Combine(Path.GetTempPath(), "servicios_" & Guid.NewGuid().ToString("N") & ".mdb")
        Sqlite(File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "Datos.sql")))
        Return BD
    End Function

    ' Runs SQL on the test's database through the sqlite3 program and gives its output.
    Public Function Sqlite(sql As String) As String
        Dim info As New ProcessStartInfo("sqlite3", """" & BD & """") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(sql & ";" & vbLf)
            p.StandardInput.Close()
            Dim salida As String = p.StandardOutput.ReadToEnd().Trim()
            p.WaitForExit()
            Return salida
        End Using
    End Function

    Public Function Abrir(pasos As Action(Of Servicios.frm_Principal), Optional idioma As String = "", Optional preparar As String = "") As Servicios.frm_Principal
        CrearBD()
        If preparar <> "" Then Sqlite(preparar)
        Iniciar()
        Dim conexion As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & BD)
        Dim formulario = Servicios.frm_Principal.Instance(conexion, "DISCO1", "PROC1", New Utilidades.Redimensionar(conexion, "", ""), idioma)
        Return Mostrar(formulario, pasos)
    End Function

    Public Function Mostrar(formulario As Form, pasos As Action(Of Servicios.frm_Principal)) As Servicios.frm_Principal
        Dim fallo As Exception = Nothing
        AddHandler formulario.Load, Sub()
                                        Try
                                            pasos(formulario)
                                        Catch ex As Exception
                                            fallo = ex
                                        End Try
                                    End Sub
        formulario.Show()
        If Not formulario.IsDisposed Then formulario.Close()
        If fallo IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(fallo).Throw()
        Return formulario
    End Function

    ' Queues the answer for the next dialog that opens; a dialog with no answer queued is closed.
    Public Sub Responder(respuesta As Action(Of Form))
        _respuestas.Enqueue(respuesta)
    End Sub

    Public Sub Iniciar()
        Vistos.Clear()
        _respuestas.Clear()
        If _reloj Is Nothing Then
            _reloj = New Timer With {.Interval = 300}
            AddHandler _reloj.Tick, AddressOf Vigilar
        End If
        _reloj.Start()
    End Sub

    Private Sub Vigilar(sender As Object, e As EventArgs)
        Dim dialogo As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not Vistos.Contains(Huella(f)))
        If dialogo Is Nothing Then Return
        Vistos.Add(Huella(dialogo))
        Try
            If _respuestas.Count > 0 Then _respuestas.Dequeue()(dialogo) Else dialogo.Close()
        Catch ex As Exception
            Vistos.Add(ex.ToString())
            dialogo.Close()
        End Try
    End Sub

    ' The dialog's type and its message (a Mono message box draws its text itself).
    Private Function Huella(f As Form) As String
        Dim campo As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return f.GetType().Name & ":" & If(campo Is Nothing, f.Text, CStr(campo.GetValue(f))) & "#" & f.GetHashCode()
    End Function

    ' Answers Mono's file dialog: the FileDialog its form holds takes the path in its name box, then Open.
    Public Sub ElegirArchivo(d As Form, ruta As String)
        Dim dialogo As FileDialog = d.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Select(Function(c) c.GetValue(d)).OfType(Of FileDialog)().First()
        Dim campo = Function(nombre As String) CType(GetType(FileDialog).GetField(nombre, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogo), Control)
        campo("fileNameComboBox").Text = ruta
        CType(campo("openSaveButton"), Button).PerformClick()
    End Sub

    Public Function Control(f As Form, nombre As String) As Control
        Return f.Controls.Find(nombre, True).Single()
    End Function

    Public Function Texto(f As Form, nombre As String) As String
        Return Control(f, nombre).Text
    End Function

    ' Raises a control's protected On... event method, as a click or a key would.
    Public Sub Lanzar(objeto As Object, metodo As String, argumento As EventArgs)
        objeto.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {argumento.GetType()}, Nothing).Invoke(objeto, New Object() {argumento})
    End Sub

    Public Sub Pulsar(f As Form, nombre As String)
        Lanzar(Control(f, nombre), "OnClick", EventArgs.Empty)
    End Sub

    Public Function Rejilla(f As Form) As DataGridView
        Return CType(Control(f, "grid_Servicios"), DataGridView)
    End Function

    Public Function Nombres(f As Form) As String()
        Return Rejilla(f).Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("Nombre_de_Servicio").Value)).ToArray()
    End Function

    Public Function BotonSeccion(f As Form, panel As String, texto As String) As Control
        Return AllControls(Control(f, panel)).OfType(Of PanelTactil.ObjetoPanel)().First(Function(c) c.Text = texto)
    End Function

    Private Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(h) {h}.Concat(AllControls(h)))
    End Function
End Module
