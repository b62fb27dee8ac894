' Stand-in for the Generar_Nivel_Actual library: the expected level that the form compares each
' student's level with.
Imports System.Data.SqlClient
Imports Calcular_Ciclo_Periodo

Namespace Generar_Nivel_Actual
    Public Class NivelesFacade
        Private ReadOnly cadena As String
        Private ReadOnly facultad As String

        Public Sub New(cadena As String, facultad As String)
            Me.cadena = cadena
            Me.facultad = facultad
        End Sub

        ''' <summary>
        ''' The level a student of the generation is expected to have reached by the given period: 1
        ''' in the generation's first period, one more for each further period of the cycle's months,
        ''' and never more than the levels of the faculty's study plan (career, plan, area) in
        ''' PlanesEstudio.
        ''' </summary>
        Public Function GetNivelGeneracion(clave_carrera As String, plan As Short, area As Short, generacion As Short,
                                           cicloEscolar As CicloEscolar) As Short
            Dim nivel = 1 + (cicloEscolar.AnioInicial - generacion) * (12 \ cicloEscolar.MesesPeriodo) + cicloEscolar.Periodo - 1
            Using con As New SqlConnection(cadena)
                Using cmd As New SqlCommand("SELECT niveles FROM PlanesEstudio WHERE id_dependencia = @facultad AND clave_carrera = @carrera " &
                                            "AND clave_plan_estudios = @plan AND clave_area_especializacion = @area", con)
                    cmd.Parameters.AddWithValue("@facultad", facultad)
                    cmd.Parameters.AddWithValue("@carrera", clave_carrera)
                    cmd.Parameters.AddWithValue("@plan", plan)
                    cmd.Parameters.AddWithValue("@area", area)
                    con.Open()
                    Dim niveles = cmd.ExecuteScalar()
                    If niveles IsNot Nothing Then nivel = Math.Min(nivel, CInt(niveles))
                End Using
            End Using
            Return CShort(nivel)
        End Function
    End Class
End Namespace
