''' <summary>
''' Crea el servicio de comentarios para el usuario y la empresa dados.
''' </summary>
Public NotInheritable Class FabricaComentario

    Private Sub New()
    End Sub

    ''' <summary>El IComentario con el que p_int_usuario crea comentarios en p_str_empresa.</summary>
    Public Shared Function f_str_crearComentario(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As IComentario
        Return New Comentario(p_int_usuario, p_str_empresa)
    End Function

End Class

''' <summary>
''' Crea el servicio de sucursales para el usuario y la empresa dados.
''' </summary>
Public NotInheritable Class FabricaSucursal

    Private Sub New()
    End Sub

    ''' <summary>El Isucursal con el que p_int_usuario guarda sucursales en p_str_empresa.</summary>
    Public Shared Function obtenerSucursal(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String) As Isucursal
        Return New Sucursal(p_int_usuario, p_str_empresa)
    End Function

End Class
