' Starts the services form as the suite's launcher does: a connection on the database (the first
' argument, or Datos.mdb beside the program; it opens on first use) and an optional language as the
' second argument.
Module Program
    <System.STAThread>
    Sub Main(args As String())
        Dim ruta As String = If(args.Length > 0, args(0), System.IO.Path.Combine(Application.StartupPath, "Datos.mdb"))
        Dim idioma As String = If(args.Length > 1, args(1), "")
        Dim conexion As New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ruta)
        Dim tamaño As New Utilidades.Redimensionar(conexion, "", "")
        Application.Run(Servicios.frm_Principal.Instance(conexion, "", "", tamaño, idioma))
    End Sub
End Module
