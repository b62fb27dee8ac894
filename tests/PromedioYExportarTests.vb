Imports System.IO
Imports ClosedXML.Excel

Public Class PromedioYExportarTests
    <Fact>
    Public Sub ElPromedioMinimo_SoloUnNumeroDeCeroAlDiezPermiteGenerar()
        Using v As New Ventana
            v.Elegir("rb_Licenciatura", "rb_1_semestre", "2021-2022")
            Dim caja = v.Control(Of TextBox)("TextBox1")
            ' The loop expects each of "0", "11" and "abc" to be rejected on Enter: a "Promedio no
            ' válido..." message appears and the box is emptied.
            For Each noValido In {"0", "11", "abc"}
                v.EscribirPromedio(noValido)
                Assert.Equal("Promedio no válido...", v.Mensajes.Last())
                Assert.Equal("", caja.Text)
            Next

            ' Generar with the box still empty must refuse. That is the Shown warning (ADVERTENCIA
            ' = 1) plus three rejections plus this one, so 1 + 4 = 5 messages.
            v.Pulsar("b_generar")
            Assert.Equal(Ventana.ADVERTENCIA + 4, v.Mensajes.Count)
            Assert.Equal("Promedio no válido...", v.Mensajes.Last())
            ' Nothing may be listed or saved while no valid minimum has been accepted.
            Assert.Empty(v.Filas())
            Assert.Empty(v.Guardados())

            v.EscribirPromedio("9.1")
            ' An accepted value is rewritten with two decimals, so "9.1" shows as "9.10".
            Assert.Equal("9.10", caja.Text)
            v.Pulsar("b_generar")
            ' Against the 8.5 list, 1004 (8.50) drops out while 1006 (exactly 9.10) stays, so a
            ' student equal to the minimum is kept.
            Assert.Equal({"1002 10.00", "1001 9.40", "1006 9.10"}, v.Filas())
        End Using
    End Sub

    <Fact>
    Public Sub Exportar_EscribeElLibroConElTituloYLasFilasDeLaLista()
        ' The file name is the sheet title, with ":" swapped for "_" where the platform forbids it
        ' in names. Deleting first means the book read below must come from Exportar.
        Dim ruta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments),
                                "Promedio de Alumnos de LICENCIATURA del Ciclo" & If(Path.GetInvalidFileNameChars().Contains(":"c), "_", ":") & " 2021-2022.xlsx")
        File.Delete(ruta)
        Using v As New Ventana
            v.Generar("rb_Licenciatura", "rb_1_semestre", "2021-2022")
            v.Pulsar("b_exportar")

            Using libro As New XLWorkbook(ruta)
                Dim hoja = libro.Worksheet(1)
                Assert.Equal("Promedio de Alumnos de LICENCIATURA del Ciclo: 2021-2022", hoja.Cell(1, 1).GetString())
                Assert.Equal({"Clave Entidad Académica", "Clave Única", "Nombre de Alumno", "Apellido Paterno", "Apellido Materno",
                              "Nombre de la Carrera", "Promedio", "Generación", "Nombre de la Entidad Académica", "Sexo", "Estatus"},
                             hoja.Row(2).CellsUsed().Select(Function(c) c.GetString()))
                ' Skip(2) passes over the title row and the header row. Each student row is its
                ' used cells joined by spaces, in grid order.
                Assert.Equal({"015 1002 Bruno Díaz Ruiz Ingeniería Civil 10.00 2019 Facultad de Ingeniería M REGULAR",
                              "015 1001 Ana López Pérez Ingeniería Civil 9.40 2019 Facultad de Ingeniería F REGULAR",
                              "015 1004 David Núñez Vega Ingeniería Civil 8.50 2020 Facultad de Ingeniería M REGULAR",
                              "015 1006 Fernando Gil Cano Ingeniería en Sistemas 9.10 2020 Facultad de Ingeniería M REGULAR"},
                             hoja.RowsUsed().Skip(2).Select(Function(r) String.Join(" ", r.CellsUsed().Select(Function(c) c.GetString()))))
            End Using
        End Using
        File.Delete(ruta)
    End Sub

    <Fact>
    Public Sub Exportar_SinDatosLoAvisa()
        Using v As New Ventana
            ' rb_tecnica with generation 2019 yields no students, so the grid stays empty for
            ' Exportar.
            v.Generar("rb_tecnica", "rb_todos_semestres", "2019")
            Assert.Equal("No fueron encontrados datos de Alumnos.", v.Mensajes.Last())

            v.Pulsar("b_exportar")
            Assert.Equal("NO hay datos que Exportar", v.Mensajes.Last())
        End Using
    End Sub
End Class
