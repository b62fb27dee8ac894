Namespace My
    Partial Friend NotInheritable Class MySettings
        ''' <summary>
        ''' Replaces the value of cadena for this run, so that the table adapters, the form's own
        ''' connections and the libraries all use the connection string the form was given.
        ''' </summary>
        Public WriteOnly Property ChangeConnectionString As String
            Set(value As String)
                Me("cadena") = value
            End Set
        End Property
    End Class
End Namespace
