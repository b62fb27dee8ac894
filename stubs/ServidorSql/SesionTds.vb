' Stand-in for SQL Server (part of ServidorSql): one client connection, spoken in TDS 7.4 as
' SqlClient speaks it (MS-TDS): prelogin without encryption, a login that is always accepted, SQL
' batches, and RPC calls of procedures and of sp_executesql. Results go back as columns and rows;
' a failing statement goes back as an error token, so the client raises SqlException.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text

Public Class SesionTds
    Private Const TIPO_LOTE As Byte = &H1, TIPO_RPC As Byte = &H3, TIPO_RESPUESTA As Byte = &H4,
                  TIPO_ATENCION As Byte = &H6, TIPO_LOGIN As Byte = &H10, TIPO_PRELOGIN As Byte = &H12
    Private Const DONE_MAS As UShort = &H1, DONE_ERROR As UShort = &H2, DONE_CUENTA As UShort = &H10, DONE_ATENCION As UShort = &H20
    ' SQL_Latin1_General_CP1_CI_AS: varchar parameters arrive in code page 1252.
    Friend Shared ReadOnly COLACION As Byte() = {&H9, &H4, &HD0, &H0, &H34}
    Private Shared ReadOnly CP1252 As Encoding = Encoding.GetEncoding(1252)

    Private ReadOnly cliente As TcpClient
    Private ReadOnly flujo As NetworkStream
    Private ReadOnly baseDatos As BaseDatos
    Private tamanoPaquete As Integer = 4096

    Public Sub New(cliente As TcpClient, baseDatos As BaseDatos)
        Me.cliente = cliente
        Me.flujo = cliente.GetStream()
        Me.baseDatos = baseDatos
    End Sub

    Public Sub Atender()
        Try
            Dim tipo As Byte
            Dim datos As Byte() = Nothing
            While LeerMensaje(tipo, datos)
                Select Case tipo
                    Case TIPO_PRELOGIN : EnviarPrelogin()
                    Case TIPO_LOGIN : EnviarLogin(datos)
                    Case TIPO_LOTE : EjecutarLote(datos)
                    Case TIPO_RPC : EjecutarRpc(datos)
                    ' An attention is answered at once with DONE and its attention flag. Nothing
                    ' is cancelled, because each request has already run to its end before the
                    ' next message is read.
                    Case TIPO_ATENCION : Enviar(Fin(&HFD, DONE_ATENCION, 0))
                    Case Else : Enviar(ErrorTds($"Unsupported TDS message type {tipo}.", &HFD))
                End Select
            End While
        Catch ex As IOException
        Finally
            cliente.Close()
        End Try
    End Sub

    ' ---- Messages in and out ----

    Private Function LeerMensaje(ByRef tipo As Byte, ByRef datos As Byte()) As Boolean
        Dim mensaje As New MemoryStream
        Dim cabecera(7) As Byte
        Do
            If Not LeerExacto(cabecera) Then Return False
            tipo = cabecera(0)
            Dim cuerpo((cabecera(2) * 256 + cabecera(3)) - 8 - 1) As Byte
            If Not LeerExacto(cuerpo) Then Return False
            mensaje.Write(cuerpo, 0, cuerpo.Length)
        Loop Until (cabecera(1) And 1) = 1
        datos = mensaje.ToArray()
        Return True
    End Function

    Private Function LeerExacto(buffer As Byte()) As Boolean
        Dim leidos = 0
        While leidos < buffer.Length
            Dim n = flujo.Read(buffer, leidos, buffer.Length - leidos)
            If n = 0 Then Return False
            leidos += n
        End While
        Return True
    End Function

    Private Sub Enviar(datos As Byte())
        Dim maximo = tamanoPaquete - 8
        Dim posicion = 0
        Dim numero As Byte = 1
        Do
            Dim parte = Math.Min(maximo, datos.Length - posicion)
            Dim total = parte + 8
            Dim ultimo = posicion + parte >= datos.Length
            Dim paquete(total - 1) As Byte
            paquete(0) = TIPO_RESPUESTA
            paquete(1) = If(ultimo, CByte(1), CByte(0))
            paquete(2) = CByte(total >> 8)
            paquete(3) = CByte(total And &HFF)
            paquete(6) = numero
            Buffer.BlockCopy(datos, posicion, paquete, 8, parte)
            flujo.Write(paquete, 0, total)
            posicion += parte
            numero = CByte((numero + 1) Mod 256)
        Loop Until posicion >= datos.Length
    End Sub

    ' ---- Prelogin and login ----

    Private Sub EnviarPrelogin()
        ' Options VERSION, ENCRYPTION (2: not supported), INSTOPT and MARS, then the terminator.
        Enviar(New Byte() {
            &H0, &H0, 21, &H0, 6,
            &H1, &H0, 27, &H0, 1,
            &H2, &H0, 28, &H0, 1,
            &H4, &H0, 29, &H0, 1,
            &HFF,
            15, 0, &H7, &HD0, 0, 0,
            2,
            0,
            0})
    End Sub

    Private Sub EnviarLogin(login As Byte())
        Dim lector As New BinaryReader(New MemoryStream(login))
        lector.BaseStream.Position = 8
        tamanoPaquete = Math.Max(512, Math.Min(32767, lector.ReadInt32()))
        lector.BaseStream.Position = 68
        Dim posicionBase As Integer = lector.ReadUInt16()
        Dim baseSolicitada = Encoding.Unicode.GetString(login, posicionBase, lector.ReadUInt16() * 2)

        Dim salida As New EscritorTds
        ' Any database name is accepted and echoed back, or master when none is asked for, whereas
        ' SQL Server refuses a login to a database it does not have.
        salida.CambioEntorno(1, BVarchar(If(baseSolicitada = "", "master", baseSolicitada)))
        salida.CambioEntorno(7, BVarbyte(COLACION))
        salida.CambioEntorno(4, BVarchar(tamanoPaquete.ToString()))
        Dim nombre = BVarchar("ServidorSql")
        salida.Write(CByte(&HAD))
        salida.Write(CUShort(1 + 4 + nombre.Length + 4))
        salida.Write(CByte(1))
        salida.Write(New Byte() {&H74, 0, 0, &H4})
        salida.Write(nombre)
        salida.Write(New Byte() {15, 0, &H7, &HD0})
        salida.Write(Fin(&HFD, 0, 0))
        Enviar(salida.Bytes())
    End Sub

    ' ---- Requests ----

    Private Sub EjecutarLote(datos As Byte())
        Dim cabeceras = BitConverter.ToInt32(datos, 0)
        Dim texto = Encoding.Unicode.GetString(datos, cabeceras, datos.Length - cabeceras)
        Responder(Function() baseDatos.EjecutarLote(texto, New Dictionary(Of String, Object)), False)
    End Sub

    Private Sub EjecutarRpc(datos As Byte())
        Dim lector As New BinaryReader(New MemoryStream(datos))
        lector.BaseStream.Position = lector.ReadInt32()
        Dim nombre As String
        Dim largo = lector.ReadUInt16()
        If largo = &HFFFF Then
            Dim idProcedimiento = lector.ReadUInt16()
            ' Only procedure id 10 is recognised here. Other ids, such as 11 for sp_prepare,
            ' become a name like "#11" that no kept procedure has, so the call ends in an error.
            nombre = If(idProcedimiento = 10, "sp_executesql", "#" & idProcedimiento)
        Else
            nombre = Encoding.Unicode.GetString(lector.ReadBytes(largo * 2))
        End If
        lector.ReadUInt16()

        Dim valores As New List(Of KeyValuePair(Of String, Object))
        Try
            While lector.BaseStream.Position < datos.Length
                Dim parametro = Encoding.Unicode.GetString(lector.ReadBytes(lector.ReadByte() * 2))
                ' The status flags are skipped, so output parameters are never sent back as SQL
                ' Server would send them.
                lector.ReadByte()
                valores.Add(New KeyValuePair(Of String, Object)(parametro, LeerValor(lector)))
            End While
        Catch ex As NotSupportedException
            Enviar(ErrorTds(ex.Message, &HFE))
            Return
        End Try

        If nombre.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            ' @stmt, then the declarations, then the values bound by name.
            Dim parametros = valores.Skip(2).ToDictionary(Function(p) p.Key, Function(p) p.Value)
            ' The declaration string is ignored: values are bound only by their names, without the
            ' types it declares.
            Responder(Function() baseDatos.EjecutarLote(CStr(valores(0).Value), parametros), True)
        Else
            Dim parametros = valores.ToDictionary(Function(p) p.Key, Function(p) p.Value)
            Responder(Function() baseDatos.LlamarProcedimiento(nombre, parametros), True)
        End If
    End Sub

    ''' <summary>
    ''' Reads one parameter's TYPE_INFO and value, as the binding for SQLite: text, whole number,
    ''' real number, bytes or DBNull.
    ''' </summary>
    Private Shared Function LeerValor(lector As BinaryReader) As Object
        Dim tipo = lector.ReadByte()
        Select Case tipo
            Case &H26, &H68 ' INTN, BITN
                lector.ReadByte()
                Select Case lector.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 1 : Return CLng(lector.ReadByte())
                    Case 2 : Return CLng(lector.ReadInt16())
                    Case 4 : Return CLng(lector.ReadInt32())
                    Case Else : Return lector.ReadInt64()
                End Select
            Case &H6D ' FLTN
                lector.ReadByte()
                Select Case lector.ReadByte()
                    Case 0 : Return DBNull.Value
                    Case 4 : Return CDbl(lector.ReadSingle())
                    Case Else : Return lector.ReadDouble()
                End Select
            Case &H6A, &H6C ' DECIMALN, NUMERICN
                lector.ReadByte()
                lector.ReadByte()
                Dim escala = lector.ReadByte()
                Dim largo = lector.ReadByte()
                If largo = 0 Then Return DBNull.Value
                Dim positivo = lector.ReadByte() = 1
                Dim entero(15) As Byte
                lector.ReadBytes(largo - 1).CopyTo(entero, 0)
                Dim valor As New Decimal(BitConverter.ToInt32(entero, 0), BitConverter.ToInt32(entero, 4),
                                         BitConverter.ToInt32(entero, 8), Not positivo, escala)
                ' A DECIMAL or NUMERIC parameter becomes a Long or a Double for SQLite, so a
                ' fraction loses its exact decimal value.
                If valor = Decimal.Truncate(valor) Then Return CLng(valor)
                Return CDbl(valor)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' NVARCHAR, NCHAR, VARCHAR, CHAR, VARBINARY, BINARY
                Dim maximo = lector.ReadUInt16()
                If tipo <> &HA5 AndAlso tipo <> &HAD Then lector.ReadBytes(5)
                Dim bytes As Byte()
                If maximo = &HFFFF Then
                    bytes = LeerPlp(lector)
                Else
                    Dim largo = lector.ReadUInt16()
                    bytes = If(largo = &HFFFF, Nothing, lector.ReadBytes(largo))
                End If
                If bytes Is Nothing Then Return DBNull.Value
                If tipo = &HE7 OrElse tipo = &HEF Then Return Encoding.Unicode.GetString(bytes)
                If tipo = &HA7 OrElse tipo = &HAF Then Return CP1252.GetString(bytes)
                Return bytes
            Case Else
                ' Parameters of types such as DATETIME, DATE or UNIQUEIDENTIFIER are refused here,
                ' though SQL Server takes them.
                Throw New NotSupportedException($"Unsupported parameter type 0x{tipo:X2}.")
        End Select
    End Function

    Private Shared Function LeerPlp(lector As BinaryReader) As Byte()
        If lector.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
        Dim bytes As New MemoryStream
        Do
            Dim parte = lector.ReadInt32()
            If parte = 0 Then Return bytes.ToArray()
            bytes.Write(lector.ReadBytes(parte), 0, parte)
        Loop
    End Function

    ''' <summary>
    ''' Runs the work and sends its result sets, each closed by DONE (or DONEINPROC inside a
    ''' procedure call), or the error it raised.
    ''' </summary>
    Private Sub Responder(trabajo As Func(Of List(Of Resultado)), esProcedimiento As Boolean)
        Dim tokenFinal As Byte = If(esProcedimiento, &HFE, &HFD)
        Dim resultados As List(Of Resultado)
        Try
            resultados = trabajo()
        Catch ex As Exception
            Enviar(ErrorTds(ex.Message, tokenFinal))
            Return
        End Try

        Dim salida As New EscritorTds
        For Each resultado In resultados
            salida.Resultado(resultado)
            salida.Write(Fin(If(esProcedimiento, &HFF, &HFD), DONE_MAS Or DONE_CUENTA, resultado.Filas.Count))
        Next
        If esProcedimiento Then
            ' The return status is always 0 rather than the procedure's RETURN value.
            salida.Write(CByte(&H79))
            salida.Write(0)
        End If
        salida.Write(Fin(tokenFinal, 0, 0))
        Enviar(salida.Bytes())
    End Sub

    ' ---- Tokens ----

    Private Shared Function Fin(token As Byte, estado As UShort, filas As Long) As Byte()
        Dim salida As New EscritorTds
        salida.Write(token)
        salida.Write(estado)
        salida.Write(CUShort(&HC1))
        salida.Write(filas)
        Return salida.Bytes()
    End Function

    Private Shared Function ErrorTds(mensaje As String, tokenFinal As Byte) As Byte()
        Dim texto = Encoding.Unicode.GetBytes(mensaje)
        Dim servidor = BVarchar("ServidorSql")
        Dim salida As New EscritorTds
        salida.Write(CByte(&HAA))
        salida.Write(CUShort(4 + 1 + 1 + 2 + texto.Length + servidor.Length + 1 + 4))
        ' Every error goes out as number 50000, state 1 and severity 16 with the exception's
        ' message, rather than SQL Server's own number and text.
        salida.Write(50000)
        salida.Write(CByte(1))
        salida.Write(CByte(16))
        salida.Write(CUShort(mensaje.Length))
        salida.Write(texto)
        salida.Write(servidor)
        salida.Write(CByte(0))
        salida.Write(1)
        salida.Write(Fin(tokenFinal, DONE_ERROR, 0))
        Return salida.Bytes()
    End Function

    Friend Shared Function BVarchar(texto As String) As Byte()
        Return New Byte() {CByte(texto.Length)}.Concat(Encoding.Unicode.GetBytes(texto)).ToArray()
    End Function

    Private Shared Function BVarbyte(bytes As Byte()) As Byte()
        Return New Byte() {CByte(bytes.Length)}.Concat(bytes).ToArray()
    End Function
End Class
