Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test's window: starts the SQL Server stand-in on a free port with the schema and the test
''' data, opens the form as Sub Main does, and closes each message box the form raises, keeping its
''' text in Mensajes (the first is the warning that Shown raises).
''' </summary>
Public NotInheritable Class Ventana
    Implements IDisposable

    Public Const ADVERTENCIA As Integer = 1
    Public ReadOnly Cadena As String
    Public ReadOnly Formulario As Form
    Public ReadOnly Mensajes As New List(Of String)
    Private ReadOnly servidor As Process
    Private ReadOnly reloj As New Timer With {.Interval = 20}

    Public Sub New()
        Dim carpeta = AppDomain.CurrentDomain.BaseDirectory
        Dim argumentos = String.Join(" ", {"ServidorSql.exe", "--puerto", "0", "escolar.sql", "datos_prueba.sql"}.
                                     Select(Function(a) If(a.Contains("."), $"""{Path.Combine(carpeta, a)}""", a)))
        servidor = Process.Start(New ProcessStartInfo("mono", argumentos) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Cadena = "Data Source=" & servidor.StandardOutput.ReadLine().Split(" "c).Last() & ";Initial Catalog=escolar"

        AddHandler reloj.Tick, AddressOf CerrarMensajes
        reloj.Start()
        Formulario = Inicio.CrearFormulario({"015", Cadena})
        Formulario.Show()
        Esperar(Function() Mensajes.Count >= ADVERTENCIA)
    End Sub

    Private Sub CerrarMensajes(sender As Object, e As EventArgs)
        For Each caja In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
            Mensajes.Add(CStr(caja.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(caja)))
            caja.Close()
        Next
    End Sub

    Private Shared Sub Esperar(condicion As Func(Of Boolean))
        Dim limite = DateTime.Now.AddSeconds(20)
        While Not condicion() AndAlso DateTime.Now < limite
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    Public Function Control(Of T As Control)(nombre As String) As T
        Return CType(Formulario.Controls.Find(nombre, True).Single(), T)
    End Function

    ''' <summary>
    ''' Picks the grade and the mode ("rb_1_semestre" or "rb_todos_semestres"), then the cycle or
    ''' generation by its text in the combo the mode shows.
    ''' </summary>
    Public Sub Elegir(grado As String, modo As String, cicloOGeneracion As String)
        Control(Of RadioButton)(grado).Checked = True
        Control(Of RadioButton)(modo).Checked = True
        Dim combo = Control(Of ComboBox)(If(modo = "rb_1_semestre", "cb_ciclo_escolar", "cb_generacion"))
        combo.SelectedIndex = combo.FindStringExact(cicloOGeneracion)
    End Sub

    ''' <summary>
    ''' Types the minimum average and confirms it with Enter.
    ''' </summary>
    Public Sub EscribirPromedio(texto As String)
        Dim caja = Control(Of TextBox)("TextBox1")
        caja.Text = texto
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(caja, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    ''' <summary>
    ''' Picks as Elegir does, types the minimum 8.5 and presses Generar.
    ''' </summary>
    Public Sub Generar(grado As String, modo As String, cicloOGeneracion As String)
        Elegir(grado, modo, cicloOGeneracion)
        EscribirPromedio("8.5")
        Pulsar("b_generar")
    End Sub

    Public Sub Pulsar(boton As String)
        Control(Of Button)(boton).PerformClick()
    End Sub

    ''' <summary>
    ''' The grid's rows as "clave_unica promedio", in the order shown.
    ''' </summary>
    Public Function Filas() As String()
        Return Control(Of DataGridView)("dgv_promedio").Rows.Cast(Of DataGridViewRow).
            Select(Function(r) $"{r.Cells("clave_unica").FormattedValue} {r.Cells("promedio").FormattedValue}").ToArray()
    End Function

    ''' <summary>
    ''' Runs SQL on the stand-in; returns the rows, each as its values joined by spaces.
    ''' </summary>
    Public Function Sql(texto As String) As String()
        Using con As New SqlConnection(Cadena), adaptador As New SqlDataAdapter(texto, con)
            Dim tabla As New DataTable
            adaptador.Fill(tabla)
            Return tabla.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
        End Using
    End Function

    Public Function Guardados() As String()
        Return Sql("SELECT clave_unica, clave_carrera, generacion, ciclo_escolar, promedio FROM AlumnosPromedioTOP10 ORDER BY clave_unica")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        reloj.Dispose()
        Formulario.Dispose()
        servidor.Kill()
        servidor.Dispose()
    End Sub
End Class
