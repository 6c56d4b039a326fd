' One helper that opens the local Access database Datos.mdb, reads the stored disk and processor
' identifiers, and hands them back through ByRef parameters.
Partial Class frm_Principal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both outputs are reset to empty strings first, so a caller gets empty strings when the salud
    ''' table has no rows. When there are rows, only the first one is read.
    ''' </summary>
    Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""

        ' The path is built from Application.StartupPath, so Datos.mdb must sit in the
        ' executable's folder. The Jet 4.0 OLE DB provider only loads in a 32-bit process.
        Dim ConnectionString As String = "Provider=Microsoft.Jet.Oledb.4.0;Data Source= " & Application.StartupPath & "\Datos.mdb"
        Dim conexion As New System.Data.OleDb.OleDbConnection(ConnectionString)
        conexion.Open()
        Dim objConexionBD As New Utilidades.ConexionBD(conexion)
        Dim Rs As System.Data.DataTableReader

        Try
            Rs = objConexionBD.ConsultaBD_DataTableReader("SELECT disco,procesador from salud ")
            If Rs.Read Then
                ' CStr on a DBNull column value throws an InvalidCastException, so a null disco or
                ' procesador makes the call fail, after the connection is closed.
                disco = CStr(Rs("disco"))
                procesador = CStr(Rs("procesador"))
            End If
        Finally
            conexion.Close()
        End Try
    End Sub

End Class
