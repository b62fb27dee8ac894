' Stand-in for the Calcular_Ciclo_Periodo library: the school cycle lookup that the form calls.
Imports System.Data.SqlClient

Namespace Calcular_Ciclo_Periodo
    ''' <summary>
    ''' One period of a school cycle: the cycle as written ("2019-2020"), which period of it (from 1)
    ''' and how many months a period lasts.
    ''' </summary>
    Public Class CicloEscolar
        Public Property Ciclo As String
        Public Property Periodo As Integer
        Public Property MesesPeriodo As Integer

        ''' <summary>
        ''' The year the cycle starts in: 2019 for "2019-2020".
        ''' </summary>
        Public ReadOnly Property AnioInicial As Integer
            Get
                Return CInt(Ciclo.Substring(0, 4))
            End Get
        End Property
    End Class

    Public Class CiclosEscolaresFacade
        Private ReadOnly cadena As String

        Public Sub New(cadena As String)
            Me.cadena = cadena
        End Sub

        ''' <summary>
        ''' The first period, of meses months, of the cycle given by its key (clave_ciclo_escolar) or as
        ''' written (ciclo_escolar). A cycle that is not in CiclosEscolares gives "1900-1901".
        ''' </summary>
        Public Function GetCicloEscolarInicial(ciclo As String, meses As Integer) As CicloEscolar
            Using con As New SqlConnection(cadena)
                Using cmd As New SqlCommand("SELECT ciclo_escolar FROM CiclosEscolares " &
                                            "WHERE CAST(clave_ciclo_escolar AS VARCHAR(10)) = @ciclo OR ciclo_escolar = @ciclo", con)
                    cmd.Parameters.AddWithValue("@ciclo", ciclo)
                    con.Open()
                    Dim encontrado = cmd.ExecuteScalar()
                    Return New CicloEscolar With {
                        .Ciclo = If(encontrado Is Nothing, "1900-1901", CStr(encontrado)),
                        .Periodo = 1,
                        .MesesPeriodo = meses}
                End Using
            End Using
        End Function
    End Class
End Namespace
