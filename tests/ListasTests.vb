''' <summary>
''' The two lists, by cycle and by generation, and the rules they rest on. With the test data and a
''' minimum of 8.50 in 2021-2022: 1003 is behind its generation's level, 1005 below the minimum and
''' 1004 exactly at it.
''' </summary>
Public Class ListasTests
    <Fact>
    Public Sub PorCiclo_ListaPorCarreraLosMejoresYLosGuarda()
        Using v As New Ventana
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2021-2022")

            Assert.Equal({"1002 10.00", "1001 9.40", "1004 8.50", "1006 9.10"}, v.Filas())
            Assert.Equal({"1001 101 2019 2021-2022 9.40", "1002 101 2019 2021-2022 10.00",
                          "1004 101 2020 2021-2022 8.50", "1006 102 2020 2021-2022 9.10"}, v.Guardados())
            Assert.Equal(Ventana.ADVERTENCIA, v.Mensajes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PorGeneracion_ListaPorCarreraLosMejoresYLosGuarda()
        Using v As New Ventana
            v.Generar("rb_Licenciatura", "rb_todos_semestres", "2019")

            Assert.Equal({"1002 9.70", "1003 9.50", "1001 9.20"}, v.Filas())
            ' The cycle saved is the one the (hidden) cycle combo shows.
            Assert.Equal({"1001 101 2019 2019-2020 9.20", "1002 101 2019 2019-2020 9.70", "1003 101 2019 2019-2020 9.50"},
                         v.Guardados())
            Assert.Equal(Ventana.ADVERTENCIA, v.Mensajes.Count)

            ' Going back to the first entry, "XXXX", counts as no generation chosen.
            v.Elegir("rb_Licenciatura", "rb_todos_semestres", "XXXX")
            v.Pulsar("b_generar")
            Assert.Equal("Es necesario escribir la Generación", v.Mensajes.Last())
        End Using
    End Sub

    <Fact>
    Public Sub CambiarDeModo_CadaListaSigueLoQueMuestraSuCombo()
        ' Each mode lists what its own combo shows, whatever the other combo picked in between.
        Using v As New Ventana
            v.Elegir("rb_Licenciatura", "rb_1_semestre", "2021-2022")
            v.Elegir("rb_Licenciatura", "rb_todos_semestres", "2019")
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2021-2022")
            Assert.Equal({"1002 10.00", "1001 9.40", "1004 8.50", "1006 9.10"}, v.Filas())

            v.Elegir("rb_Licenciatura", "rb_todos_semestres", "2019")
            v.Pulsar("b_generar")
            Assert.Equal({"1002 9.70", "1003 9.50", "1001 9.20"}, v.Filas())
        End Using
    End Sub

    <Fact>
    Public Sub PorCiclo_PosgradoEncuentraASuAlumno()
        Using v As New Ventana
            v.Generar("rb_Posgrado", "rb_1_semestre", "2021-2022")

            Assert.Equal({"2001 9.60"}, v.Filas())
        End Using
    End Sub

    <Fact>
    Public Sub PorCiclo_UnCicloSinAlumnosLoAvisa()
        Using v As New Ventana
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2020-2021")

            Assert.Equal("No fueron encontrados datos de Alumnos", v.Mensajes.Last())
            Assert.Empty(v.Guardados())
        End Using
    End Sub

    <Fact>
    Public Sub UnGuardadoFallidoDetieneElGuardadoEnEseAlumno()
        ' The list saves 1002, 1001, 1004, 1006 in that order; 1001 already stands in it.
        Using v As New Ventana
            v.Sql("INSERT INTO AlumnosPromedioTOP10 VALUES (1001, '101', 2019, '2021-2022', 9.40)")
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2021-2022")

            Assert.Equal("Ocurrió un error al insertar los datos del alumno 1001en la base.", v.Mensajes.Last())
            Assert.Equal({"1001 101 2019 2021-2022 9.40", "1002 101 2019 2021-2022 10.00"}, v.Guardados())
        End Using

        ' The procedure raises an error: one message, and no further student is tried.
        Using v As New Ventana
            v.Sql("DROP TABLE AlumnosPromedioTOP10")
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2021-2022")

            Assert.Equal(Ventana.ADVERTENCIA + 1, v.Mensajes.Count)
            Assert.Contains("AlumnosPromedioTOP10", v.Mensajes.Last())
            Assert.Equal(4, v.Filas().Length)

            ' The connection is closed after the error, so a second Generar runs the same way.
            v.Pulsar("b_generar")
            Assert.Equal({v.Mensajes(Ventana.ADVERTENCIA)}, v.Mensajes.Skip(Ventana.ADVERTENCIA + 1))
        End Using
    End Sub
End Class
