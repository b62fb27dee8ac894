' Stand-in for the ComunesCalif library: the two grade helpers that the form calls.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace ComunesCalif
    Public Class Comunes
        Public Enum TIPOSEXAMEN_MEDICINA
            MATUTINO
        End Enum

        ''' <summary>
        ''' True only for a plain number: digits with an optional decimal part.
        ''' </summary>
        Public Function Validar_Calificacion_Numerica(texto As String) As Boolean
            Return Regex.IsMatch(texto, "^[0-9]+(\.[0-9]+)?$")
        End Function

        ''' <summary>
        ''' The grade written with two decimals: "8.5" gives "8.50", "10" gives "10.00". The faculty,
        ''' exam type and options do not change that.
        ''' </summary>
        Public Function Formatear_Calificacion_WEB(calificacion As String, dependencia As String, tipo As TIPOSEXAMEN_MEDICINA,
                                                   ParamArray opciones As Boolean()) As String
            Return Decimal.Parse(calificacion, CultureInfo.InvariantCulture).ToString("0.00", CultureInfo.InvariantCulture)
        End Function
    End Class
End Namespace
