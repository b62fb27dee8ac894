' Stand-in for SQL Server (part of ServidorSql): the database behind the TDS sessions. It keeps the
' data in an in-memory SQLite database. Plain batches run there as they are; a CREATE PROCEDURE
' batch is kept by name, and each call runs its statements with the call's parameters bound by
' name. It holds no table, procedure or row of its own: all it knows comes from the scripts and the
' calls.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class Resultado
    Public Nombres As String()
    Public TiposDeclarados As String()
    Public Filas As New List(Of Object())
End Class

Public Class BaseDatos
    Private ReadOnly conexion As New SqliteConnection("Data Source=:memory:")
    Private ReadOnly procedimientos As New Dictionary(Of String, Procedimiento)(StringComparer.OrdinalIgnoreCase)

    Private Class Procedimiento
        Public Parametros As String()
        Public Cuerpo As String
    End Class

    Public Sub New()
        conexion.Open()
    End Sub

    ''' <summary>
    ''' Runs a script file: its batches are separated by lines that hold only GO.
    ''' </summary>
    Public Sub EjecutarScript(texto As String)
        For Each lote In Regex.Split(texto, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            EjecutarLote(lote, New Dictionary(Of String, Object))
        Next
    End Sub

    ''' <summary>
    ''' Keeps a CREATE PROCEDURE; runs anything else and returns its result sets.
    ''' </summary>
    Public Function EjecutarLote(texto As String, parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        Dim definicion = Regex.Match(texto, "^(?:\s*--[^\n]*)*\s*CREATE\s+PROC(?:EDURE)?\s+([\w\.\[\]]+)(.*?)\bAS\b(.*)$",
                                     RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        If definicion.Success Then
            SyncLock procedimientos
                procedimientos(NombreSimple(definicion.Groups(1).Value)) = New Procedimiento With {
                    .Parametros = Regex.Matches(definicion.Groups(2).Value, "@\w+").Cast(Of Match).Select(Function(m) m.Value).ToArray(),
                    .Cuerpo = definicion.Groups(3).Value}
            End SyncLock
            Return New List(Of Resultado)
        End If
        Return Ejecutar(texto, parametros)
    End Function

    Public Function LlamarProcedimiento(nombre As String, parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        Dim proc As Procedimiento = Nothing
        SyncLock procedimientos
            If Not procedimientos.TryGetValue(NombreSimple(nombre), proc) Then
                Throw New InvalidOperationException($"Could not find stored procedure '{nombre}'.")
            End If
        End SyncLock
        ' A declared parameter that the call leaves out is NULL.
        For Each parametro In proc.Parametros
            If Not parametros.ContainsKey(parametro) Then parametros(parametro) = DBNull.Value
        Next
        Return Ejecutar(proc.Cuerpo, parametros)
    End Function

    Private Shared Function NombreSimple(nombre As String) As String
        Return nombre.Split("."c).Last().Trim("["c, "]"c)
    End Function

    Private Function Ejecutar(texto As String, parametros As Dictionary(Of String, Object)) As List(Of Resultado)
        Dim resultados As New List(Of Resultado)
        If Regex.Replace(texto, "--[^\n]*", "").Trim() = "" Then Return resultados

        SyncLock conexion
            Using cmd = conexion.CreateCommand()
                cmd.CommandText = texto
                For Each parametro In parametros
                    cmd.Parameters.AddWithValue(parametro.Key, parametro.Value)
                Next
                Using lector = cmd.ExecuteReader()
                    Do
                        If lector.FieldCount > 0 Then
                            Dim resultado As New Resultado With {
                                .Nombres = Enumerable.Range(0, lector.FieldCount).Select(Function(i) lector.GetName(i)).ToArray(),
                                .TiposDeclarados = Enumerable.Range(0, lector.FieldCount).Select(Function(i) lector.GetDataTypeName(i)).ToArray()}
                            While lector.Read()
                                Dim fila(lector.FieldCount - 1) As Object
                                lector.GetValues(fila)
                                resultado.Filas.Add(fila)
                            End While
                            resultados.Add(resultado)
                        End If
                    Loop While lector.NextResult()
                End Using
            End Using
        End SyncLock
        Return resultados
    End Function
End Class
