''' <summary>
''' The start: AlumnosPromedioTop10.exe facultad [cadena de conexión]. facultad is the faculty key
''' (id_dependencia); the connection string defaults to My.Settings.cadena.
''' </summary>
Public Module Inicio
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Application.Run(CrearFormulario(args))
    End Sub

    Public Function CrearFormulario(args As String()) As FPromedios
        Return New FPromedios(If(args.Length > 1, args(1), My.Settings.cadena), args(0))
    End Function
End Module
