' Stand-in for Utilidades.ConexionBD, the suite's database wrapper. It runs the form's SQL on the
' connection it is given (taken As Object, used as a DbConnection). Insert_BD_Local and
' Update_BD_Local take the quoted value lists that the form builds and bind each value as a
' parameter into the table's columns in order; a whole statement handed to Update_BD_Local runs as
' it is, and a DELETE with keep set first copies the rows it removes into <table>_Eliminados, which
' Recuperar.Servicios reads.
Imports System.Data.Common
Imports System.Text.RegularExpressions

Namespace Utilidades

    Public Class ConexionBD
        Private ReadOnly _conexion As DbConnection

        Public Sub New(conexion As Object)
            _conexion = CType(conexion, DbConnection)
        End Sub

        Public Function ConsultaBD_DataTableReader(sql As String) As DataTableReader
            Dim tabla As New DataTable
            Try
                Using comando As DbCommand = CrearComando(sql, New List(Of String))
                    tabla.Load(comando.ExecuteReader())
                End Using
            Catch ex As DbException
                tabla = New DataTable
            End Try
            Return tabla.CreateDataReader()
        End Function

        Public Sub Insert_BD_Local(tabla As String, valores As String, codigoMigracion As String, local As Boolean, extra As String)
            Dim datos As List(Of String) = LeerValores(valores)
            Dim columnas As List(Of String) = LeerColumnas(tabla, datos.Count)
            Dim marcas As New List(Of String)
            For i As Integer = 0 To datos.Count - 1
                marcas.Add("@p" & i)
            Next
            Ejecutar("INSERT INTO " & tabla & " (" & String.Join(",", columnas) & ") VALUES (" & String.Join(",", marcas) & ")", datos)
        End Sub

        Public Sub Update_BD_Local(tabla As String, valores As String, codigoMigracion As String, local As Boolean, donde As String, guardar As Boolean, numero As Integer, texto1 As String, texto2 As String, codigoCliente As Long)
            Dim sentencia As String = valores.TrimStart()
            If Regex.IsMatch(sentencia, "^(DELETE|UPDATE|INSERT)\s", RegexOptions.IgnoreCase) Then
                If guardar AndAlso sentencia.StartsWith("DELETE", StringComparison.OrdinalIgnoreCase) Then
                    Ejecutar("INSERT INTO " & tabla & "_Eliminados SELECT * " & sentencia.Substring(sentencia.IndexOf("FROM", StringComparison.OrdinalIgnoreCase)), New List(Of String))
                End If
                Ejecutar(sentencia, New List(Of String))
            Else
                Dim datos As List(Of String) = LeerValores(valores)
                Dim columnas As List(Of String) = LeerColumnas(tabla, datos.Count)
                For i As Integer = 0 To columnas.Count - 1
                    columnas(i) = columnas(i) & " = @p" & i
                Next
                Dim filtro As String = Regex.Replace(donde.Trim(), "^WHERE\s+", "", RegexOptions.IgnoreCase)
                Ejecutar("UPDATE " & tabla & " SET " & String.Join(",", columnas) & " WHERE " & filtro, datos)
            End If
        End Sub

        ' The value list is the form's own: 'a','b',... with a quote inside a value doubled.
        Private Shared Function LeerValores(valores As String) As List(Of String)
            Dim datos As New List(Of String)
            For Each m As Match In Regex.Matches(valores, "'((?:[^']|'')*)'")
                datos.Add(m.Groups(1).Value.Replace("''", "'"))
            Next
            Return datos
        End Function

        Private Function LeerColumnas(tabla As String, cuantas As Integer) As List(Of String)
            Dim nombres As New List(Of String)
            Dim esquema As DataTable = ConsultaBD_DataTableReader("SELECT * FROM " & tabla & " WHERE 1 = 0").GetSchemaTable()
            For Each fila As DataRow In esquema.Rows
                If nombres.Count < cuantas Then nombres.Add(CStr(fila("ColumnName")))
            Next
            Return nombres
        End Function

        Private Function CrearComando(sql As String, datos As List(Of String)) As DbCommand
            If _conexion.State <> ConnectionState.Open Then _conexion.Open()
            Dim comando As DbCommand = _conexion.CreateCommand()
            comando.CommandText = sql
            For i As Integer = 0 To datos.Count - 1
                Dim parametro As DbParameter = comando.CreateParameter()
                parametro.ParameterName = "@p" & i
                parametro.Value = datos(i)
                comando.Parameters.Add(parametro)
            Next
            Return comando
        End Function

        Friend Sub Ejecutar(sql As String, datos As List(Of String))
            Using comando As DbCommand = CrearComando(sql, datos)
                comando.ExecuteNonQuery()
            End Using
        End Sub
    End Class

End Namespace
