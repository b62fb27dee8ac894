Imports System.Data.SqlClient

''' <summary>
''' The form's dataset in its plainest form: the two tables behind the selection combos. Table 0
''' lists the school cycles, table 1 the generations (as text, so the form can put "XXXX" first).
''' </summary>
Public Class escolarDataSet
    Inherits DataSet

    Public ReadOnly Property CiclosEscolares As DataTable
    Public ReadOnly Property AlumnosCarreras As DataTable

    Public Sub New()
        DataSetName = "escolarDataSet"
        CiclosEscolares = Tables.Add("CiclosEscolares")
        CiclosEscolares.Columns.Add("ciclo_escolar", GetType(String))
        CiclosEscolares.Columns.Add("clave_ciclo_escolar", GetType(Integer))
        AlumnosCarreras = Tables.Add("AlumnosCarreras")
        AlumnosCarreras.Columns.Add("generacion", GetType(String))
    End Sub
End Class

Namespace escolarDataSetTableAdapters
    ''' <summary>
    ''' Fills a table from its query, over the connection string that My.Settings.cadena holds when
    ''' Fill runs.
    ''' </summary>
    Public MustInherit Class ConsultaTableAdapter
        Private ReadOnly consulta As String

        Public Property ClearBeforeFill As Boolean = True

        Protected Sub New(consulta As String)
            Me.consulta = consulta
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            If ClearBeforeFill Then dataTable.Clear()
            Using adaptador As New SqlDataAdapter(consulta, My.Settings.cadena)
                Return adaptador.Fill(dataTable)
            End Using
        End Function
    End Class

    Public Class CiclosEscolaresTableAdapter
        Inherits ConsultaTableAdapter

        Public Sub New()
            MyBase.New("SELECT ciclo_escolar, clave_ciclo_escolar FROM CiclosEscolares ORDER BY ciclo_escolar")
        End Sub
    End Class

    Public Class AlumnosCarrerasTableAdapter
        Inherits ConsultaTableAdapter

        Public Sub New()
            MyBase.New("SELECT DISTINCT generacion FROM AlumnosCarreras ORDER BY generacion")
        End Sub
    End Class
End Namespace
