''' <summary>
''' Alta y actualización de sucursales de un tercero (ter_sucursal).
''' </summary>
Public Interface Isucursal

    ''' <summary>
    ''' Inserta la sucursal cuando p_int_id es 0; si no, actualiza la sucursal p_int_id.
    ''' Devuelve respuesta.A &amp; "|" &amp; id, o el texto del error.
    ''' </summary>
    Function f_str_sucursal(ByVal p_int_id As Integer,
                            ByVal p_int_idSucursalPadre As Integer,
                            ByVal p_int_idTercero As Integer,
                            ByVal p_int_idZona As Integer,
                            ByVal p_int_idCiudad As Integer,
                            ByVal p_int_idEstadoTercero As Integer,
                            ByVal p_str_sucursal As String,
                            ByVal p_str_sucursal_nit As String,
                            ByVal p_str_contacto As String,
                            ByVal p_str_telefono As String,
                            ByVal p_str_fax As String,
                            ByVal p_str_email As String,
                            ByVal p_str_direccion As String,
                            ByVal p_bol_esPrincipal As Boolean,
                            ByVal p_bol_esFacturacion As Boolean,
                            ByVal p_bol_esEnvio As Boolean,
                            ByVal p_int_idListaprecio As Integer,
                            ByVal p_int_idVendedor As Integer) As String

End Interface
