''' <summary>
''' Opens the form against the test data and checks that the cycle combo lists the three cycles, and
''' the generation combo lists "XXXX" and then the generations, each in exactly that order.
''' </summary>
Public Class InicioTests
    <Fact>
    Public Sub AbreLaVentanaConLosCiclosYLasGeneracionesDeLaBase()
        Using v As New Ventana
            Assert.True(v.Formulario.Visible)
            Dim ciclos = v.Control(Of ComboBox)("cb_ciclo_escolar")
            Dim generaciones = v.Control(Of ComboBox)("cb_generacion")
            Assert.Equal({"2019-2020", "2020-2021", "2021-2022"}, ciclos.Items.Cast(Of Object).Select(Function(i) ciclos.GetItemText(i)))
            Assert.Equal({"XXXX", "2019", "2020"}, generaciones.Items.Cast(Of Object).Select(Function(i) generaciones.GetItemText(i)))
        End Using
    End Sub
End Class
