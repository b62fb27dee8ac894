' Lists the students of one grade whose average reaches a typed minimum, either for one school
' cycle or for one generation, and shows them in a grid, records each row through a stored
' procedure, and exports the grid to Excel. The grade radio buttons set clave_grado, the mode
' radio buttons choose which combo is shown, and each combo change asks the cycle facade for
' _cicloEscolar. Validating TextBox1 sets promedio_valido and enables the generate button.
' b_generar_Click then runs an existence check, fetches the averages, filters them in
' Configura_DataGridView by average and by level, binds the result, and inserts each row.
' iniciaValidacion stays False until the form is shown, so handlers raised during setup do
' nothing.
Option Strict Off
Imports System.Windows.Forms
Imports System
Imports System.Data
Imports System.Data.SqlClient

Imports System.Linq

Public Class FPromedios
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Created in Load from My.Settings.cadena and kept for the form's life.
    ''' Insertar_AlumnosTOP10_BD opens and closes it on each call, and the cycle existence check
    ''' receives it as an argument, so each user must leave it closed for the next.
    ''' </summary>
    Dim sqlconection As SqlClient.SqlConnection
    Dim clave_grado As String = ""
    ''' <summary>
    ''' False while the form loads and True from Shown on. The combo and radio handlers test it, so
    ''' the events raised while the form binds and selects its first items run no facade call and
    ''' change no styling.
    ''' </summary>
    Dim iniciaValidacion As Boolean
    ''' <summary>
    ''' Generation chosen in generation mode, read later by the Excel title. Switching to cycle mode
    ''' does not clear it.
    ''' </summary>
    Dim generacionTMP As String = ""

    Private Property _facultad As String
    ''' <summary>
    ''' Set from the combo of the mode chosen, when it or its selection changes; both modes read it.
    ''' </summary>
    Private Property _cicloEscolar As Calcular_Ciclo_Periodo.CicloEscolar
    ''' <summary>
    ''' Both facades are built in the constructor from the same connection string. The cycle facade
    ''' turns a combo value into _cicloEscolar, and the levels facade gives the level that each
    ''' career, plan, area and generation is compared against.
    ''' </summary>
    Private Property _ciclosEscolaresFacade As Calcular_Ciclo_Periodo.CiclosEscolaresFacade
    Private Property _nivelesFacade As Generar_Nivel_Actual.NivelesFacade

    ''' <summary>
    ''' Set only by the Leave and Enter validation of TextBox1. b_generar_Click refuses to run while
    ''' it is False.
    ''' </summary>
    Dim promedio_valido As Boolean = False

    ''' <summary>
    ''' The connection string is stored in the settings and also handed to both facades. The faculty
    ''' is passed only to the levels facade and kept in _facultad.
    ''' </summary>
    Public Sub New(cadena_conexion As String, facultad As String)
        InitializeComponent()

        My.Settings.ChangeConnectionString = cadena_conexion
        _facultad = facultad
        _ciclosEscolaresFacade = New Calcular_Ciclo_Periodo.CiclosEscolaresFacade(cadena_conexion)
        _nivelesFacade = New Generar_Nivel_Actual.NivelesFacade(cadena_conexion, facultad)
    End Sub

    Private Sub FPromedios_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        iniciaValidacion = False

        ' Both tables are filled before the combos are set up below, because both combos draw
        ' their items from EscolarDataSet.
        Me.CiclosEscolaresTableAdapter.Fill(Me.EscolarDataSet.CiclosEscolares)
        Me.AlumnosCarrerasTableAdapter.Fill(Me.EscolarDataSet.AlumnosCarreras)

        ' The connection is created here but not opened. Each method that uses it opens and closes
        ' it around its own call.
        sqlconection = New SqlConnection(My.Settings.cadena)

        ' Puts the "XXXX" placeholder first in the generation combo and selects it. Because
        ' iniciaValidacion is still False, that selection computes no cycle.
        Agregar_Datos_Combobox_Generacion(Me.cb_generacion)
        Agregar_Datos_Combobox_CicloEscolar()
    End Sub

    ''' <summary>
    ''' Scans from row i for the next row that starts a new group: either another career, or the
    ''' same career with another generation. It then updates carrera and generacion2 by reference
    ''' and returns True. Example: with rows (A,10),(A,10),(A,11), i=0, carrera A and generacion2
    ''' 10, row 2 is found, generacion2 becomes 11, i becomes 1 and the result is True. If no row
    ''' differs, or i is past the last row, it returns False and leaves the arguments unchanged.
    ''' </summary>
    Private Function Busca_Siguiente_Generacion(ByRef i As Integer, ByRef generacion2 As Short, ByRef carrera As String, ByVal dt As DataTable) As Boolean
        Busca_Siguiente_Generacion = False
        If i <= dt.Rows.Count - 1 Then
            For j As Integer = i To dt.Rows.Count - 1
                'Si es la misma carrera pero diferente generación, re-inicia el promedio
                If carrera = dt.Rows(j)("clave_carrera") Then
                    If dt.Rows(j)("generacion") <> generacion2 Then
                        generacion2 = dt.Rows(j)("generacion")
                        ' j - 1 is written so that a caller whose loop increments i afterwards
                        ' lands on row j, the first row of the new group.
                        i = j - 1
                        Busca_Siguiente_Generacion = True
                        Exit For
                    End If
                Else 'si es diferente de carrera, vuelve a iniciar el promedio
                    carrera = dt.Rows(j)("clave_carrera")
                    generacion2 = dt.Rows(j)("generacion")
                    i = j - 1
                    Busca_Siguiente_Generacion = True
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Copies the twelve grid columns by name from a source row into a new row of the grid table.
    ''' The source must contain every one of these columns. Each value is converted to its column's
    ''' type on assignment, so a clave_unica or promedio that cannot be converted throws here.
    ''' </summary>
    Private Function Inserta_Renglones_DataTablexCodigo(ByVal participante As DataRow, ByVal DT_gridview As DataTable) As DataTable
        Dim row As DataRow = DT_gridview.NewRow
        row("id_dependencia") = participante("id_dependencia")
        row("clave_unica") = participante("clave_unica")
        row("nombre") = participante("nombre")
        row("apellido_paterno") = participante("apellido_paterno")
        row("apellido_materno") = participante("apellido_materno")
        row("clave_carrera") = participante("clave_carrera")
        row("carrera") = participante("carrera")
        row("promedio") = participante("promedio")
        row("generacion") = participante("generacion")
        row("entidad") = participante("entidad")
        row("sexo") = participante("sexo")
        row("status") = participante("status")

        ' The same table instance is returned, so the caller's reassignment only keeps the
        ' reference.
        DT_gridview.Rows.Add(row)
        Return DT_gridview
    End Function

    Private Function Prepara_Columnas_DataGridView(ByVal dgv_promedio As DataGridView) As DataGridView

        dgv_promedio = Configura_Columna(dgv_promedio, "id_dependencia", "Clave Entidad Académica", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.LightGray, 1)

        dgv_promedio = Configura_Columna(dgv_promedio, "clave_unica", "Clave Única", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter,
                                Color.LightGray, 1)

        dgv_promedio = Configura_Columna(dgv_promedio, "nombre", "Nombre de Alumno", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.White, 0)

        dgv_promedio = Configura_Columna(dgv_promedio, "apellido_paterno", "Apellido Paterno", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.White, 0)

        dgv_promedio = Configura_Columna(dgv_promedio, "apellido_materno", "Apellido Materno", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.White, 0)

        ' clave_carrera stays bound, so the table can still sort by it, but it is hidden in the
        ' grid.
        dgv_promedio = Configura_Columna(dgv_promedio, "clave_carrera", "clave_carrera", False, True, False,
                        DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                        Color.White, 3)

        dgv_promedio = Configura_Columna(dgv_promedio, "carrera", "Nombre de la Carrera", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.White, 3)

        dgv_promedio = Configura_Columna(dgv_promedio, "promedio", "Promedio", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter,
                                Color.White, 3)

        dgv_promedio = Configura_Columna(dgv_promedio, "generacion", "Generación", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter,
                                Color.LightGray, 1)

        dgv_promedio = Configura_Columna(dgv_promedio, "entidad", "Nombre de la Entidad Académica", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleLeft,
                                Color.White, 3)

        dgv_promedio = Configura_Columna(dgv_promedio, "sexo", "Sexo", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter,
                                Color.White, 3)

        dgv_promedio = Configura_Columna(dgv_promedio, "status", "Estatus", True, True, False,
                                DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleCenter,
                                Color.White, 3)

        Return dgv_promedio
    End Function

    ''' <summary>
    ''' Applies the alignment, sort mode, visibility and header text to the named column. Setting
    ''' every column to NotSortable keeps the order given by the table's sorted view.
    ''' </summary>
    Private Function Configura_Columna(ByVal dgv_promedio As DataGridView, ByVal col_nombre As String, ByVal encabezado As String, ByVal visible As Boolean, ByVal solo_lectura As Boolean,
                                       ByVal agregada As Boolean, ByVal align_header As DataGridViewContentAlignment, ByVal align_cell As DataGridViewContentAlignment,
                                       ByVal color_columna As Color, Optional ByVal ancho As Short = 0) As DataGridView

        ' The grid font is reassigned on every column call. The last call leaves the same value as
        ' the first.
        dgv_promedio.Font = New Font("ARIAL", 9)

        ' Columns(name) returns Nothing for an unknown name, so a misspelt column throws a
        ' NullReferenceException on the next line.
        Dim columna As DataGridViewColumn = dgv_promedio.Columns(col_nombre)
        columna.HeaderCell.Style.Alignment = align_header
        columna.DefaultCellStyle.Alignment = align_cell

        columna.SortMode = DataGridViewColumnSortMode.NotSortable
        columna.Visible = visible
        columna.HeaderText = encabezado

        Return dgv_promedio
    End Function

    ''' <summary>
    ''' Builds the table behind the grid. The first five columns reject nulls, so adding a source
    ''' row with a missing key or name throws. The names are written as Prepara_Columnas_DataGridView
    ''' looks them up, since the grid's lookup by column name may be case-sensitive.
    ''' </summary>
    Private Function Crea_Columnas_DataTablexCodigo() As DataTable
        ' Columns are added in this order, which is the order the grid generates them.
        ' Prepara_Columnas_DataGridView only changes their style, not their position.
        Dim DT As DataTable = New DataTable("Datos")
        Dim col As DataColumn = Nothing

        'ID_dependencia
        col = New DataColumn("id_dependencia")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = False
        col.ReadOnly = False
        DT.Columns.Add(col)
        'clave única
        col = New DataColumn("clave_unica")
        ' Typed as Int64. A source clave_unica that is not numeric fails when
        ' Inserta_Renglones_DataTablexCodigo assigns it.
        col.DataType = System.Type.GetType("System.Int64")
        col.AllowDBNull = False
        col.ReadOnly = False
        DT.Columns.Add(col)
        'Nombre
        col = New DataColumn("nombre")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = False
        col.ReadOnly = False
        DT.Columns.Add(col)
        'Apellido Paterno
        col = New DataColumn("apellido_paterno")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = False
        col.ReadOnly = False
        DT.Columns.Add(col)
        'Apellido Materno
        col = New DataColumn("apellido_materno")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = False
        col.ReadOnly = False
        DT.Columns.Add(col)
        'Carrera
        col = New DataColumn("carrera")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'clave_carrera
        col = New DataColumn("clave_carrera")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'promedio
        col = New DataColumn("promedio")
        ' Numeric, so that the view's "promedio desc" puts 10.00 before 9.50.
        col.DataType = System.Type.GetType("System.Decimal")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'generacion
        col = New DataColumn("generacion")
        ' Kept as text. Insertar_Resultados converts it back with CDec before sending it as
        ' @generacion.
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'entidad
        col = New DataColumn("entidad")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'sexo
        col = New DataColumn("sexo")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)
        'status
        col = New DataColumn("status")
        col.DataType = System.Type.GetType("System.String")
        col.AllowDBNull = True
        col.ReadOnly = False
        DT.Columns.Add(col)

        Return DT
    End Function

    ''' <summary>
    ''' Runs the chosen mode only after a valid minimum average has been entered. The status label
    ''' is shown during the work and hidden afterwards, whatever the mode did.
    ''' </summary>
    Private Sub b_generar_Click(sender As System.Object, e As System.EventArgs) Handles b_generar.Click
        If Me.promedio_valido = True Then
            Me.lab_estado.Text = "Cargando listado de alumnos, por favor espere un momento..."
            Me.lab_estado.Visible = True
            ' Refresh forces the label to paint now, because the queries below run on the UI
            ' thread and would otherwise block the paint until they finish.
            Me.lab_estado.Refresh()

            If rb_1_semestre.Checked = True Then
                Me.MostrarInformacionPorCiclo()

            ElseIf rb_todos_semestres.Checked = True Then
                Me.MostrarInformacionPorGeneracion()

            Else 'ninguno está marcado
                MessageBox.Show("Es necesario que seleccione los datos necesarios",
                            "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            End If

            Me.lab_estado.Visible = False
            Me.lab_estado.Refresh()

        Else
            MessageBox.Show("Promedio no válido...", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Cycle mode makes two queries: Regresa_DatosAlumnosxCiclo_BD only checks that the cycle has
    ''' students, and PromedioAlumnosxCicloEscolar_BD then returns the averages that are shown. Any
    ''' exception raised here, in the grid setup or in the inserts is shown in full by the catch.
    ''' </summary>
    Private Sub MostrarInformacionPorCiclo()
        Try
            ' "1900-1901" and "[Elige]" are treated like no selection. Which value _cicloEscolar
            ' holds depends on the last combo or mode change that set it.
            If Me.cb_ciclo_escolar.SelectedIndex <> -1 _
                AndAlso Me._cicloEscolar.Ciclo <> "1900-1901" _
                AndAlso Me._cicloEscolar.Ciclo <> "[Elige]" Then
                Dim dt As DataTable

                'Contruye un datatable temporal para verificar si hay datos para el ciclo
                dt = Regresa_DatosAlumnosxCiclo_BD(sqlconection, _cicloEscolar.Ciclo, clave_grado)

                ' Nothing means the check found no rows or hit a SqlException. The table itself is
                ' not used beyond this test.
                If Not dt Is Nothing Then
                    Dim dt2 As DataTable
                    ' In this mode the minimum is sent to the server as @promedioMin, and
                    ' Configura_DataGridView applies it again to the rows that come back. Under
                    ' Option Strict Off, TextBox1.Text is converted to Double when passed.
                    dt2 = Me.PromedioAlumnosxCicloEscolar_BD(
                        _cicloEscolar.Ciclo,
                        clave_grado,
                        Me.TextBox1.Text)

                    'Configura los datos en el DataGridView
                    Me.Configura_DataGridView(dt2, Me.TextBox1.Text)
                    ' Export is enabled once a query has run, even if the grid ended up empty.
                    ' b_exportar_Click checks the row count itself.
                    Me.b_exportar.Enabled = True

                Else
                    MessageBox.Show("No fueron encontrados datos de Alumnos",
                                    "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("Debe seleccionar el Ciclo Escolar",
                                        "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Generation mode stores the generation for the export title, checks for students, then
    ''' fetches the averages without a minimum. The minimum is applied only on the client, in
    ''' Configura_DataGridView.
    ''' </summary>
    Private Sub MostrarInformacionPorGeneracion()
        Try
            ' SelectedValue is compared late-bound with the "XXXX" placeholder inserted by
            ' Agregar_Datos_Combobox_Generacion.
            If Me.cb_generacion.SelectedValue IsNot Nothing AndAlso Me.cb_generacion.SelectedIndex <> -1 _
                AndAlso Me.cb_generacion.SelectedValue <> "XXXX" Then

                'asigna generación a variable global, ya que se necesita para guardar los datos

                generacionTMP = CStr(Me.cb_generacion.SelectedValue)
                Dim dt As DataTable

                'Contruye un datatable temporal para verificar si hay datos para la generación
                dt = RegresaDatos_BD(CStr(Me.cb_generacion.SelectedValue), clave_grado)

                ' RegresaDatos_BD returns a table even when it is empty or the query failed, so an
                ' empty result goes on to Configura_DataGridView, which shows its own no-data
                ' message.
                If Not dt Is Nothing Then
                    Dim dt2 As DataTable
                    dt2 = Me.PromedioAlumnosxGeneracion_BD(
                        CStr(Me.cb_generacion.SelectedValue),
                        clave_grado)

                    'Configura los datos en el DataGridView
                    Me.Configura_DataGridView(dt2, Me.TextBox1.Text)
                    Me.b_exportar.Enabled = True

                Else
                    MessageBox.Show("No fueron encontrados datos de Alumnos",
                                    "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("Es necesario escribir la Generación",
                                "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' Clears the status label as well. b_generar_Click hides it again afterwards.
            Me.lab_estado.Text = ""
            Me.lab_estado.Visible = False
            Me.lab_estado.Refresh()

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Existence check for generation mode. It returns a new DataTable in every case: the rows
    ''' found, an empty table when there are none, or an empty table after an error has been shown.
    ''' </summary>
    Private Function RegresaDatos_BD(ByVal generacion As String, ByVal clave_grado As String) As DataTable
        Dim sqlconexion As New SqlConnection(My.Settings.cadena)
        Dim data As New DataTable
        Dim coman As New SqlDataAdapter("Regresa_DatosAlumnosxGeneracion_TOP10", sqlconexion)
        coman.SelectCommand.CommandType = CommandType.StoredProcedure
        coman.SelectCommand.Parameters.Add(New SqlParameter("@generacion", generacion))
        coman.SelectCommand.Parameters.Add(New SqlParameter("@claveGrado", clave_grado))

        Try
            sqlconexion.Open()
            coman.Fill(data)
            sqlconexion.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        ' Closes the connection when Fill threw after Open succeeded, because the catch above does
        ' not close it.
        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If
        Return data
    End Function

    ''' <summary>
    ''' Fetches the averages of one cycle for a grade, with the minimum applied by the stored
    ''' procedure. Errors are shown and an empty table is returned, so the caller sees them as no
    ''' data.
    ''' </summary>
    Private Function PromedioAlumnosxCicloEscolar_BD(ByVal ciclo As String,
                                                       ByVal grado As String,
                                                        ByVal promedio As Double) As DataTable
        Dim dt As New DataTable
        Try
            Using con As New SqlConnection(My.Settings.cadena)
                Using cmd As New SqlCommand("PromedioAlumnosxCicloEscolar", con)
                    cmd.CommandType = CommandType.StoredProcedure
                    ' Allows the procedure 60 seconds instead of the ADO.NET default of 30.
                    cmd.CommandTimeout = 60

                    'el código del grado
                    cmd.Parameters.Add("@claveGrado", SqlDbType.VarChar, 2).Value = grado

                    'el código del ciclo escolar
                    cmd.Parameters.Add("@ciclo", SqlDbType.VarChar, 9).Value = ciclo

                    'el promedio
                    cmd.Parameters.Add("@promedioMin", SqlDbType.Float).Value = promedio

                    'Adapter
                    Using adapter As New SqlDataAdapter(cmd)
                        ' The Using blocks close the connection and dispose the command and
                        ' adapter whether or not Fill throws.
                        con.Open()
                        adapter.Fill(dt)
                    End Using
                End Using
            End Using

        Catch ex As SqlException
            MessageBox.Show("Error SQL al consultar PromedioAlumnosxCicloEscolar:" & Environment.NewLine & Environment.NewLine &
                            ex.Message, "Error SQL", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Catch ex As Exception
            MessageBox.Show("Error al consultar PromedioAlumnosxCicloEscolar:" & Environment.NewLine & Environment.NewLine &
                            ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Fetches every average of one generation for a grade. On error it shows the exception and
    ''' returns an empty table.
    ''' </summary>
    Private Function PromedioAlumnosxGeneracion_BD(ByVal generacion As String, ByVal grado As String) As DataTable
        Dim sqlconexion As New SqlConnection(My.Settings.cadena)
        Dim data As New DataTable
        Dim coman As New SqlDataAdapter("PromedioAlumnos", sqlconexion)
        coman.SelectCommand.CommandType = CommandType.StoredProcedure
        coman.SelectCommand.Parameters.Add(New SqlParameter("@claveGrado", grado))
        coman.SelectCommand.Parameters.Add(New SqlParameter("@generacion", generacion))

        Try
            sqlconexion.Open()
            coman.Fill(data)
            sqlconexion.Close()
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

        If sqlconexion.State = ConnectionState.Open Then
            sqlconexion.Close()
        End If
        Return data
    End Function

    ''' <summary>
    ''' Builds the shown list: it keeps the source rows whose average is at least promedio and whose
    ''' level reaches the level looked up for their group. It copies them into a fresh grid table,
    ''' sorts the view, binds it and records every kept row in the database. Each call replaces the
    ''' previous grid contents.
    ''' </summary>
    Private Sub Configura_DataGridView(dt As DataTable, promedio As Double)
        Dim dtPromedios As DataTable
        'Obtiene la estructura para el datatable
        dtPromedios = Me.Crea_Columnas_DataTablexCodigo

        Dim diccionario = New Dictionary(Of String, Short)

        ' Unbinding first makes the grid drop the columns of the previous table before it
        ' generates them for the new one.
        Me.dgv_promedio.DataSource = Nothing
        Me.dgv_promedio.DataSource = dtPromedios
        Me.dgv_promedio = Me.Prepara_Columnas_DataGridView(Me.dgv_promedio)

        ' No source rows leaves the grid bound to the empty new table and inserts nothing.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            MessageBox.Show("No fueron encontrados datos de Alumnos.", "SIN ALUMNOS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            ' A row is kept only if its promedio text parses as a Double and is at least the
            ' minimum. Example with minimum 9.5: "9.50" is kept, "9.49" is dropped, and a DBNull,
            ' whose text is empty, fails TryParse and is dropped.
            Dim filtrados = dt.AsEnumerable().
                Where(Function(row) Double.TryParse(row("promedio").ToString(), Nothing) AndAlso Double.Parse(row("promedio").ToString()) >= promedio).
                Where(Function(a)
                          Dim clave_carrera = a("clave_carrera").ToString()
                          ' The source must have clave_plan_estudios, clave_area_especializacion,
                          ' generacion and nivel. A DBNull or non-numeric value makes CShort
                          ' throw, and the exception ends the whole call.
                          Dim plan As Short = CShort(a("clave_plan_estudios"))
                          Dim area As Short = CShort(a("clave_area_especializacion"))
                          Dim generacion As Short = CShort(a("generacion"))

                          Dim nivelActual As Short = CShort(a("nivel"))

                          ' Example: career "0123", plan 3, area 0 and generation 7 give the key
                          ' "0123|3|0|7". Every row with these four values shares one level
                          ' lookup.
                          Dim clave = $"{clave_carrera}|{plan}|{area}|{generacion}"
                          Dim nivelGeneracion As Short
                          ' The cache lives only for this call, so the facade is asked once per
                          ' distinct key on each Generate.
                          If Not diccionario.TryGetValue(clave, nivelGeneracion) Then
                              nivelGeneracion = Me._nivelesFacade.GetNivelGeneracion(clave_carrera, plan, area, generacion, Me._cicloEscolar)
                              diccionario.Add(clave, nivelGeneracion)
                          End If
                          ' Example: with a looked-up level of 6, a student at level 6 or higher
                          ' is kept and one at level 5 is dropped.
                          Return nivelActual >= nivelGeneracion
                      End Function).ToList()

            ' ToList has already run both filters, so a conversion error is raised before any row
            ' is added or inserted.
            For Each participante In filtrados
                dtPromedios = Inserta_Renglones_DataTablexCodigo(participante, dtPromedios)
            Next

            ' The grid shows the table through DefaultView, so this sort orders the display: by
            ' career, then highest average first. The table's Rows collection keeps insertion
            ' order.
            dtPromedios.DefaultView.Sort = "clave_carrera asc,promedio desc "

            ' Every click on Generate inserts all the shown rows again.
            Me.Insertar_Resultados(dtPromedios)

            Me.dgv_promedio.Refresh()
            Me.dgv_promedio.ClearSelection()
        End If
    End Sub

    ''' <summary>
    ''' Walks the rows in the table's insertion order, not the view's sort, and stops at the first
    ''' insert that reports failure. Rows inserted before the failure stay in the database.
    ''' </summary>
    Private Sub Insertar_Resultados(DT As DataTable)
        'Insertar los datos obtenidos
        For Each row As DataRow In DT.Rows
            ' clave_unica and generacion are converted to Decimal here because the procedure's
            ' parameters are built from Decimal values.
            If Insertar_AlumnosTOP10_BD(
                    CDec(row("clave_unica")),
                    CStr(row("clave_carrera")),
                    CDec(row("generacion")),
                    Me.cb_ciclo_escolar.Text,
                    CDec(row("promedio"))) = False Then
                Exit For
            End If
        Next row
    End Sub

    ''' <summary>
    ''' Has no declared return type, so under Option Strict Off it returns an Object holding True or
    ''' False, and the caller compares it with False. Errors that are not SqlException are not
    ''' caught here and reach the Try of the calling mode method.
    ''' </summary>
    Private Function Insertar_AlumnosTOP10_BD(ByVal clave_unica As Decimal,
                                              ByVal carrera As String,
                                              ByVal generacion As Decimal,
                                              ByVal ciclo As String,
                                              ByVal promedio As Decimal)
        Dim sqldata As SqlDataAdapter
        ' Uses the form-wide connection, so it must be closed when this starts. Each path below
        ' closes it again.
        sqldata = New SqlDataAdapter("Inserta_AlumnosPromedioTOP10", sqlconection)
        Dim data As New DataTable

        sqldata.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim sqlclave_unica As SqlParameter = New SqlParameter("@clave_unica", clave_unica)
        sqldata.SelectCommand.Parameters.Add(sqlclave_unica)
        Dim sqlparam_carrera As SqlParameter = New SqlParameter("@carrera", carrera)
        sqldata.SelectCommand.Parameters.Add(sqlparam_carrera)
        Dim sqlparam_generacion As SqlParameter = New SqlParameter("@generacion", generacion)
        sqldata.SelectCommand.Parameters.Add(sqlparam_generacion)
        Dim sqlparam_ciclo As SqlParameter = New SqlParameter("@ciclo", ciclo)
        sqldata.SelectCommand.Parameters.Add(sqlparam_ciclo)
        Dim sqlparam_promedio As SqlParameter = New SqlParameter("@promedio", promedio)
        sqldata.SelectCommand.Parameters.Add(sqlparam_promedio)

        Try
            sqlconection.Open()
            sqldata.Fill(data)
            sqldata.Dispose()

            'cerrar conexión
            sqlconection.Close()

            ' The procedure signals a failed insert with a negative number in the first cell. An
            ' empty result or a value of zero or more counts as success.
            If data.Rows.Count > 0 Then
                If data.Rows(0)(0) < 0 Then
                    MessageBox.Show("Ocurrió un error al insertar los datos del alumno " &
                                    clave_unica.ToString() & "en la base.", "ERROR",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            End If

        Catch ex As SqlException
            ' On a SQL error the message is shown, the connection is closed and False stops
            ' Insertar_Resultados.
            MessageBox.Show(ex.Message, "ERROR",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            sqlconection.Close()
            If Not data Is Nothing Then
                data.Dispose()
                data = Nothing
            End If
            Return False
        End Try

        sqldata.Dispose()
        If sqlconection.State = ConnectionState.Open Then
            sqlconection.Close()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Exports whatever the grid holds, titled by RegresarTextoTituloExcel from the current radio
    ''' choices and the last stored generation.
    ''' </summary>
    Private Sub b_exportar_Click(sender As System.Object, e As System.EventArgs) Handles b_exportar.Click
        If dgv_promedio IsNot Nothing AndAlso dgv_promedio.Rows.Count > 0 Then
            Me.lab_estado.Text = "Realizando Exportación, ESPERE . . . "
            Me.lab_estado.Visible = True
            Me.lab_estado.Refresh()
            MandarGridAExcel.ExportadorUltra.ExportarDatosExcelUltra(Me.dgv_promedio, Me.RegresarTextoTituloExcel(generacionTMP))
            Me.lab_estado.Visible = False
            Me.lab_estado.Refresh()
        Else
            MessageBox.Show("NO hay datos que Exportar", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Switches to cycle mode: it clears the generation button, relabels the group box and the
    ''' form, shows the cycle combo in place of the generation combo, and marks this button bold and
    ''' blue. When the button is unchecked it only drops the bold font.
    ''' </summary>
    Private Sub rb_1_semestre_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_1_semestre.CheckedChanged
        If iniciaValidacion = True Then

            If CType(sender, RadioButton).Checked Then
                Me.rb_todos_semestres.Checked = False
                Me.rb_todos_semestres.Refresh()

                Me.GroupBox2.Text = "Seleccionar el Ciclo Escolar del cual desea calcular el Promedio"
                Me.GroupBox2.Enabled = True
                Me.GroupBox2.Refresh()
                Me.Text = "Promedios de 1 Ciclo Escolar"

                ' The generation combo may have set _cicloEscolar since; take the cycle shown again.
                If Me.cb_ciclo_escolar.SelectedIndex <> -1 Then _cicloEscolar = _ciclosEscolaresFacade.GetCicloEscolarInicial(Me.cb_ciclo_escolar.SelectedValue.ToString, 6)
                ' Both combos are placed at the same spot in GroupBox2. Only one of them is
                ' visible at a time.
                Me.cb_ciclo_escolar.Location = New Point(61, 50)
                Me.cb_ciclo_escolar.Visible = True
                Me.cb_ciclo_escolar.Refresh()

                Me.cb_generacion.Visible = False
                Me.cb_generacion.Refresh()

                Me.cb_ciclo_escolar.Focus()
                Me.cb_ciclo_escolar.SelectAll()

                Me.rb_1_semestre.Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                Me.rb_1_semestre.ForeColor = Color.Blue
                Me.rb_1_semestre.Refresh()

                Me.rb_todos_semestres.ForeColor = Color.Black
                Me.rb_todos_semestres.Refresh()
            Else
                Me.rb_1_semestre.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Switches to generation mode in the same way as rb_1_semestre_CheckedChanged, showing the
    ''' generation combo and marking this button.
    ''' </summary>
    Private Sub rb_todos_semestres_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_todos_semestres.CheckedChanged
        If iniciaValidacion = True Then

            If CType(sender, RadioButton).Checked Then
                Me.rb_1_semestre.Checked = False
                Me.rb_1_semestre.Refresh()

                Me.GroupBox2.Text = "Seleccionar la Generación a partir de la cual serán generados los Promedios"
                Me.GroupBox2.Enabled = True
                Me.GroupBox2.Refresh()
                Me.Text = "Promedios de Todos los Semestres"

                ' The cycle combo may have set _cicloEscolar since; take the generation shown again.
                cb_generacion_SelectedIndexChanged(Me.cb_generacion, EventArgs.Empty)
                Me.cb_generacion.Location = New Point(69, 50)
                Me.cb_generacion.Visible = True
                Me.cb_generacion.Refresh()

                Me.cb_ciclo_escolar.Visible = False
                Me.cb_ciclo_escolar.Refresh()

                Me.cb_generacion.Focus()
                Me.cb_generacion.SelectAll()

                Me.rb_todos_semestres.Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                Me.rb_1_semestre.ForeColor = Color.Black
                Me.rb_1_semestre.Refresh()
                Me.rb_todos_semestres.ForeColor = Color.Blue
                Me.rb_todos_semestres.Refresh()
            Else
                Me.rb_todos_semestres.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that a cycle has students for a grade. It returns the rows when there are some and
    ''' Nothing when there are none or a SqlException occurs, which is how
    ''' MostrarInformacionPorCiclo decides to stop.
    ''' </summary>
    Friend Function Regresa_DatosAlumnosxCiclo_BD(ByVal sqlconection As SqlConnection,
                                                    ByVal ciclo As String,
                                                    ByVal clave_grado As String) As DataTable
        Dim data As New DataTable
        Dim sqldata As SqlDataAdapter
        ' The adapter uses the connection passed in, which MostrarInformacionPorCiclo gives as the
        ' form-wide one. It is opened and closed within this call.
        sqldata = New SqlDataAdapter("Regresa_DatosAlumnosxCiclo_TOP10", sqlconection)
        sqldata.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim sqlparam_clavegrado As SqlParameter = New SqlParameter("@claveGrado", clave_grado)
        sqldata.SelectCommand.Parameters.Add(sqlparam_clavegrado)
        Dim sqlparam_ciclo As SqlParameter = New SqlParameter("@ciclo", ciclo)
        sqldata.SelectCommand.Parameters.Add(sqlparam_ciclo)

        Try
            sqlconection.Open()
            sqldata.Fill(data)
            sqldata.Dispose()

            'cerrar conexión
            sqlconection.Close()

            If data.Rows.Count > 0 Then
                Return data
            Else
                If Not data Is Nothing Then
                    data.Dispose()
                    data = Nothing
                End If
            End If

        Catch ex As SqlException
            MessageBox.Show(ex.ToString, "ERROR",
                            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            If Not data Is Nothing Then
                data.Dispose()
                data = Nothing
            End If
        End Try

        sqldata.Dispose()
        If sqlconection.State = ConnectionState.Open Then
            sqlconection.Close()
        End If

        ' Reached only after an empty result or a SqlException. A non-empty result has already
        ' returned at the line above.
        Return Nothing
    End Function

    ''' <summary>
    ''' The combo's DataSource must be a BindingSource whose DataSource is a DataSet. The
    ''' placeholder row is added to that DataSet's second table, whose first column must accept the
    ''' "XXXX" text.
    ''' </summary>
    Private Sub Agregar_Datos_Combobox_Generacion(ByRef combo_box As System.Windows.Forms.ComboBox)
        Dim origen_datos As BindingSource = CType(combo_box.DataSource, BindingSource)

        Dim datos As DataSet = CType(origen_datos.DataSource, DataSet)

        Dim row As DataRow
        row = datos.Tables(1).NewRow
        row(0) = "XXXX"
        datos.Tables(1).Rows.InsertAt(row, 0)

        ' Re-assigning the same BindingSource and then the member names makes the combo list the
        ' new row first.
        combo_box.DataSource = origen_datos

        combo_box.Refresh()
        combo_box.DisplayMember = "generacion"
        combo_box.ValueMember = "generacion"
        combo_box.SelectionStart = 0
        ' Selecting index 0 shows the placeholder. The SelectedIndexChanged handler ignores it
        ' because of the "XXXX" test and because iniciaValidacion is False during Load.
        combo_box.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The combo shows ciclo_escolar, while SelectedValue gives clave_ciclo_escolar, the value sent
    ''' to GetCicloEscolarInicial.
    ''' </summary>
    Private Sub Agregar_Datos_Combobox_CicloEscolar()
        With Me.cb_ciclo_escolar
            .DataSource = Me.EscolarDataSet.CiclosEscolares
            .DisplayMember = "ciclo_escolar"
            .ValueMember = "clave_ciclo_escolar"
        End With
    End Sub

    ''' <summary>
    ''' Runs the update procedure on its own connection built from cadena. It returns True only when
    ''' ExecuteNonQuery reports at least one affected row, and False for zero rows or a
    ''' SqlException; other exceptions propagate.
    ''' </summary>
    Private Function Actualiza_PromedioCicloAnteriorxClave_BD(ByVal cadena As String, ByVal clave_unica As String, ByVal clave_carrera As String, ByVal clave_plan_estudioS As Short,
                                                       ByVal generacion As Short, ByVal promedio As String)
        Dim sqlconection As SqlConnection = New SqlConnection(cadena)
        Dim sqldata As SqlDataAdapter
        sqldata = New SqlDataAdapter("Actualiza_Prom_Ciclo_Anterior_AlumnosDatosFacultad", sqlconection)
        sqldata.SelectCommand.CommandType = CommandType.StoredProcedure
        Dim sqlparam_generacion As SqlParameter = New SqlParameter("@generacion", generacion)
        sqldata.SelectCommand.Parameters.Add(sqlparam_generacion)
        Dim sqlparam_clave As SqlParameter = New SqlParameter("@clave", clave_unica)
        sqldata.SelectCommand.Parameters.Add(sqlparam_clave)
        Dim sqlparam_plan_estudio As SqlParameter = New SqlParameter("@plan", clave_plan_estudioS)
        sqldata.SelectCommand.Parameters.Add(sqlparam_plan_estudio)
        Dim sqlparam_cve_carrera As SqlParameter = New SqlParameter("@carrera", clave_carrera)
        sqldata.SelectCommand.Parameters.Add(sqlparam_cve_carrera)
        Dim sqlparam_promedio As SqlParameter = New SqlParameter("@promedio", promedio)
        sqldata.SelectCommand.Parameters.Add(sqlparam_promedio)

        Try
            sqlconection.Open()
            Dim res As Integer = sqldata.SelectCommand.ExecuteNonQuery()
            If res > 0 Then
                sqldata.Dispose()
                'cerrar conexión
                sqlconection.Close()
                Return True
            End If
        Catch ex As SqlException
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        sqldata.Dispose()

        If sqlconection.State = ConnectionState.Open Then
            sqlconection.Close()
        End If
        Return False

    End Function

    ''' <summary>
    ''' Each grade handler acts only when its button becomes checked. It marks its own button and
    ''' clears the other two through CambiarEstadoRadioButton.
    ''' </summary>
    Private Sub rb_Licenciatura_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Licenciatura.CheckedChanged
        If (CType(sender, RadioButton).Checked = True) Then
            CambiarEstadoRadioButton("L", Me.rb_Licenciatura, True)
            CambiarEstadoRadioButton("L", Me.rb_Posgrado, False)
            CambiarEstadoRadioButton("L", Me.rb_tecnica, False)
        End If
    End Sub

    Private Sub rb_Posgrado_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rb_Posgrado.CheckedChanged
        If (CType(sender, RadioButton).Checked = True) Then
            CambiarEstadoRadioButton("PS", Me.rb_Licenciatura, False)
            CambiarEstadoRadioButton("PS", Me.rb_Posgrado, True)
            CambiarEstadoRadioButton("PS", Me.rb_tecnica, False)
        End If
    End Sub

    Private Sub rb_tecnica_CheckedChanged(sender As Object, e As EventArgs) Handles rb_tecnica.CheckedChanged
        If (CType(sender, RadioButton).Checked = True) Then
            CambiarEstadoRadioButton("T", Me.rb_Licenciatura, False)
            CambiarEstadoRadioButton("T", Me.rb_Posgrado, False)
            CambiarEstadoRadioButton("T", Me.rb_tecnica, True)
        End If
    End Sub

    ''' <summary>
    ''' For the chosen button, estado True shows Panel1 and stores the grade key. After Shown, it
    ''' also styles the button and reveals GroupBox1; before Shown it unchecks the button again. For
    ''' the others, estado False unchecks and recolours them, and clave_grado is ignored.
    ''' </summary>
    Private Sub CambiarEstadoRadioButton(ByVal clave_grado As String, ByRef radioButton As RadioButton, ByVal estado As Boolean)
        If estado Then
            Panel1.Visible = True
            Panel1.Refresh()

            If iniciaValidacion = True AndAlso radioButton.Checked = True Then
                radioButton.Font = New Font("Arial", 9, FontStyle.Bold, GraphicsUnit.Point)
                radioButton.ForeColor = Color.Blue
                radioButton.Refresh()

                GroupBox1.Visible = True
                GroupBox1.Enabled = True
            Else
                ' Unchecking raises CheckedChanged again, but with Checked False, so the handler
                ' does nothing.
                radioButton.Checked = False
                radioButton.Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point)
            End If

            ' The key is stored even when the branch above has just unchecked the button.
            Me.clave_grado = clave_grado

        Else
            radioButton.Checked = False
            radioButton.Refresh()
            radioButton.ForeColor = Color.Black
            rb_Licenciatura.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Setting iniciaValidacion here rather than in Load means every event raised during
    ''' construction and loading has already passed before the handlers start to act.
    ''' </summary>
    Private Sub FPromedios_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        iniciaValidacion = True

        MessageBox.Show("Antes de realizar este proceso, es necesario haber calculado el promedio de los alumnos desde el sistema SIAE." & vbCrLf &
                        "Ruta: Alumnos > Calcula Promedios > Promedio normal." & vbCrLf &
                        "Si no ha realizado este paso, el proceso puede generar resultados incorrectos.", "ADVERTENCIA", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Resolves _cicloEscolar from the selected cycle key and reveals GroupBox4. The second
    ''' argument, 6, is passed as is.
    ''' </summary>
    Private Sub cb_ciclo_escolar_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_ciclo_escolar.SelectedIndexChanged
        If Me.cb_ciclo_escolar.SelectedIndex <> -1 AndAlso iniciaValidacion Then
            _cicloEscolar = _ciclosEscolaresFacade.GetCicloEscolarInicial(Me.cb_ciclo_escolar.SelectedValue.ToString, 6)
            cb_ciclo_escolar.ForeColor = Color.Blue
            GroupBox4.Visible = True
            GroupBox4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds cycle text from the generation and resolves _cicloEscolar from it, as the cycle combo
    ''' does from its key, then reveals GroupBox4.
    ''' </summary>
    Private Sub cb_generacion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_generacion.SelectedIndexChanged
        ' The first entry, "XXXX", is no generation and has no cycle to build.
        If Me.cb_generacion.SelectedIndex <> -1 AndAlso iniciaValidacion _
            AndAlso Me.cb_generacion.SelectedValue <> "XXXX" Then
            ' Under Option Strict Off, SelectedValue + 1 converts the text to a number and adds
            ' one, so a generation value of 7 gives "7-8".
            Dim cicloEscolarBuscado = String.Format("{0}-{1}", Me.cb_generacion.SelectedValue, Me.cb_generacion.SelectedValue + 1)
            _cicloEscolar = _ciclosEscolaresFacade.GetCicloEscolarInicial(cicloEscolarBuscado, 6)
            cb_generacion.ForeColor = Color.Blue
            GroupBox4.Visible = True
            GroupBox4.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates the minimum when focus leaves the box. If the value passes
    ''' Validar_Calificacion_Numerica and lies in (0, 10], it is reformatted, promedio_valido is set
    ''' and Generate is enabled. Any other value, or an exception, clears the box, resets the flag
    ''' and refocuses. An empty box is left alone, and the flags keep whatever the last validation
    ''' set.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        Dim comu As New ComunesCalif.Comunes
        Try
            'Validar datos
            If CType(sender, TextBox).Text <> "" Then
                If comu.Validar_Calificacion_Numerica(CType(sender, TextBox).Text) Then
                    ' Examples: "0" is rejected because zero is excluded, "10" is accepted, and
                    ' "10.5" is rejected.
                    If CDbl(CType(sender, TextBox).Text) > 0 AndAlso CDbl(CType(sender, TextBox).Text) <= 10 Then
                        ' The box is overwritten with the formatted text, and the later queries
                        ' use that text as the minimum.
                        CType(sender, TextBox).Text =
                            comu.Formatear_Calificacion_WEB(CType(sender, TextBox).Text, "015", ComunesCalif.Comunes.TIPOSEXAMEN_MEDICINA.MATUTINO, False, False)
                        Me.b_generar.Enabled = True
                        Me.promedio_valido = True
                    Else
                        MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.promedio_valido = False
                        TextBox1.Text = ""
                        TextBox1.Select()
                    End If
                Else
                    MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.promedio_valido = False
                    TextBox1.Text = ""
                    TextBox1.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.promedio_valido = False
            TextBox1.Text = ""
            TextBox1.Select()
        End Try

        comu = Nothing
    End Sub

    ''' <summary>
    ''' Runs the same validation as TextBox1_Leave when Enter is pressed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ControlChars.Cr Then 'Presionó ENTER
            Dim comu As ComunesCalif.Comunes
            comu = New ComunesCalif.Comunes
            'Validar datos
            Try
                If comu.Validar_Calificacion_Numerica(CType(sender, TextBox).Text) Then
                    If CDbl(CType(sender, TextBox).Text) > 0 AndAlso CDbl(CType(sender, TextBox).Text) <= 10 Then
                        CType(sender, TextBox).Text =
                            comu.Formatear_Calificacion_WEB(CType(sender, TextBox).Text, "015", ComunesCalif.Comunes.TIPOSEXAMEN_MEDICINA.MATUTINO, False, False)
                        Me.b_generar.Enabled = True
                        Me.promedio_valido = True
                        ' Sending Tab moves focus away, which raises Leave and validates the
                        ' formatted text a second time.
                        SendKeys.Send("{Tab}")
                    Else
                        MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Me.promedio_valido = False
                        TextBox1.Text = ""
                        TextBox1.Select()
                    End If
                Else
                    MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.promedio_valido = False
                    TextBox1.Text = ""
                    TextBox1.Select()
                End If
            Catch ex As Exception
                MessageBox.Show("Promedio no válido...", "AVISO", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.promedio_valido = False
                TextBox1.Text = ""
                TextBox1.Select()
            End Try
            comu = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Builds the export title from the grade and the mode. Only Licenciatura and Posgrado add a
    ''' grade prefix, so with the technical grade checked the title starts with the mode part. If
    ''' neither mode is checked, only the prefix is returned.
    ''' </summary>
    Private Function RegresarTextoTituloExcel(ByVal generacionTMP As String) As String
        Dim texto_promedio As String = ""
        Try
            If Me.rb_Licenciatura.Checked Then
                texto_promedio = "Promedio de Alumnos de LICENCIATURA"
            ElseIf Me.rb_Posgrado.Checked Then
                texto_promedio = "Promedio de Alumnos de POSGRADO"
            End If

            If Me.rb_1_semestre.Checked Then
                ' SelectedItem is read late-bound, and (0) takes the first column of the selected
                ' cycle row.
                texto_promedio = texto_promedio & " del Ciclo: " & Me.cb_ciclo_escolar.SelectedItem(0).ToString
            ElseIf Me.rb_todos_semestres.Checked Then
                texto_promedio = texto_promedio & " para la generación: " & generacionTMP
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return texto_promedio
    End Function

End Class
