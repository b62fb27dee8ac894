' Stand-in for SQL Server (part of ServidorSql): writes TDS tokens. A result set goes out as
' COLMETADATA and ROW tokens; each column takes the type of its values: whole numbers as INT or
' BIGINT, decimals as NUMERIC (the scale of a declared DECIMAL(p,s), else of the values), real
' numbers as FLOAT, bytes as VARBINARY, and anything else as NVARCHAR.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Public Class EscritorTds
    Inherits BinaryWriter

    Private Enum TipoColumna
        Entero
        Real
        Numerico
        Binario
        Texto
    End Enum

    Public Sub New()
        MyBase.New(New MemoryStream())
    End Sub

    Public Function Bytes() As Byte()
        Return CType(BaseStream, MemoryStream).ToArray()
    End Function

    Public Sub CambioEntorno(tipo As Byte, valorNuevo As Byte())
        Write(CByte(&HE3))
        Write(CUShort(1 + valorNuevo.Length + 1))
        Write(tipo)
        Write(valorNuevo)
        Write(CByte(0))
    End Sub

    Public Sub Resultado(resultado As Resultado)
        Dim columnas = resultado.Nombres.Length
        Dim tipos(columnas - 1) As TipoColumna
        Dim tamanos(columnas - 1) As Byte
        Write(CByte(&H81))
        Write(CUShort(columnas))
        For i = 0 To columnas - 1
            Dim columna = i
            Dim valores = resultado.Filas.Select(Function(f) f(columna)).Where(Function(v) Not TypeOf v Is DBNull).ToList()
            Dim enteros = valores.All(AddressOf EsEntero)
            Dim numeros = valores.All(Function(v) (EsEntero(v) AndAlso Not TypeOf v Is Boolean) OrElse
                                               TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single)
            Write(0)
            Write(CUShort(1))
            ' Each column's type comes from its non-null values, whereas SQL Server sends the
            ' declared column type. A column with no non-null values goes out as NVARCHAR, and
            ' Booleans go out as INT rather than BIT.
            If valores.Count > 0 AndAlso enteros Then
                tipos(i) = TipoColumna.Entero
                tamanos(i) = If(valores.Any(Function(v) TypeOf v Is Long), CByte(8), CByte(4))
                Write(New Byte() {&H26, tamanos(i)})
            ElseIf valores.Count > 0 AndAlso numeros AndAlso valores.Any(Function(v) TypeOf v Is Double OrElse TypeOf v Is Single) Then
                tipos(i) = TipoColumna.Real
                Write(New Byte() {&H6D, 8})
            ElseIf valores.Count > 0 AndAlso numeros Then
                tipos(i) = TipoColumna.Numerico
                Dim declarada = Regex.Match(If(resultado.TiposDeclarados(i), ""), "\(\s*\d+\s*,\s*(\d+)\s*\)")
                tamanos(i) = If(declarada.Success, CByte(declarada.Groups(1).Value),
                                valores.Max(Function(v) CByte((Decimal.GetBits(Convert.ToDecimal(v))(3) >> 16) And &HFF)))
                ' Precision is always sent as 38, whereas SQL Server sends the column's own
                ' precision.
                Write(New Byte() {&H6C, 17, 38, tamanos(i)})
            ElseIf valores.Count > 0 AndAlso valores.All(Function(v) TypeOf v Is Byte()) Then
                tipos(i) = TipoColumna.Binario
                Write(CByte(&HA5))
                Write(CUShort(8000))
            Else
                tipos(i) = TipoColumna.Texto
                Write(CByte(&HE7))
                ' Every text column is described as NVARCHAR(4000) with this one collation,
                ' whatever its declared type or length.
                Write(CUShort(8000))
                Write(SesionTds.COLACION)
            End If
            Write(SesionTds.BVarchar(resultado.Nombres(i)))
        Next

        For Each fila In resultado.Filas
            Write(CByte(&HD1))
            For i = 0 To columnas - 1
                EscribirValor(fila(i), tipos(i), tamanos(i))
            Next
        Next
    End Sub

    Private Shared Function EsEntero(valor As Object) As Boolean
        Return TypeOf valor Is Byte OrElse TypeOf valor Is Short OrElse TypeOf valor Is Integer OrElse TypeOf valor Is Long OrElse TypeOf valor Is Boolean
    End Function

    Private Sub EscribirValor(valor As Object, tipo As TipoColumna, tamano As Byte)
        Dim nulo = TypeOf valor Is DBNull
        Select Case tipo
            Case TipoColumna.Entero
                If nulo Then
                    Write(CByte(0))
                ElseIf tamano = 8 Then
                    Write(CByte(8))
                    Write(Convert.ToInt64(valor))
                Else
                    Write(CByte(4))
                    Write(Convert.ToInt32(valor))
                End If
            Case TipoColumna.Real
                If nulo Then
                    Write(CByte(0))
                Else
                    Write(CByte(8))
                    Write(Convert.ToDouble(valor))
                End If
            Case TipoColumna.Numerico
                If nulo Then
                    Write(CByte(0))
                Else
                    ' The value times 10^scale, as a 128-bit whole number after the sign.
                    Dim numero = Convert.ToDecimal(valor)
                    Dim entero = Decimal.Truncate(Math.Abs(numero) * CDec(10 ^ tamano))
                    Dim partes = Decimal.GetBits(entero)
                    Write(CByte(17))
                    Write(If(numero < 0, CByte(0), CByte(1)))
                    Write(partes(0))
                    Write(partes(1))
                    Write(partes(2))
                    Write(0)
                End If
            Case Else
                If nulo Then
                    Write(CUShort(&HFFFF))
                Else
                    Dim bytes = If(tipo = TipoColumna.Binario, CType(valor, Byte()),
                                   Encoding.Unicode.GetBytes(Convert.ToString(valor, CultureInfo.InvariantCulture)))
                    Write(CUShort(bytes.Length))
                    Write(bytes)
                End If
        End Select
    End Sub
End Class
