' Stand-in for SQL Server, for running and testing the program where SQL Server can't be had.
' ServidorSql.exe [--puerto N] script.sql ...: loads the scripts into an in-memory SQLite database
' and answers SqlClient in TDS on 127.0.0.1, port N (1433 by default; 0 takes a free one). It
' prints the port it listens on, then serves until it is stopped.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Programa
    Sub Main(args As String())
        Dim puerto = 1433
        Dim baseDatos As New BaseDatos
        Dim i = 0
        While i < args.Length
            If args(i) = "--puerto" Then
                i += 1
                puerto = CInt(args(i))
            Else
                baseDatos.EjecutarScript(File.ReadAllText(args(i)))
            End If
            i += 1
        End While

        Dim escucha As New TcpListener(IPAddress.Loopback, puerto)
        escucha.Start()
        Console.WriteLine("ServidorSql escuchando en 127.0.0.1," & CType(escucha.LocalEndpoint, IPEndPoint).Port)
        Do
            Dim cliente = escucha.AcceptTcpClient()
            Dim sesion As New SesionTds(cliente, baseDatos)
            Dim hilo As New Thread(AddressOf sesion.Atender) With {.IsBackground = True}
            hilo.Start()
        Loop
    End Sub
End Module
