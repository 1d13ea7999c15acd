Imports capadatos.samm_datos

''' <summary>
''' Implementación de Isucursal sobre la entidad ter_sucursal de capadatos.
''' </summary>
Public Class Sucursal
    Implements Isucursal

#Region "Declaraciones"
    ''' <summary>
    ''' User passed to the ter_sucursal constructor, for new and existing branches alike.
    ''' </summary>
    Private ReadOnly m_int_usuario As Integer
    ''' <summary>
    ''' Used only when inserting; the update call does not receive it.
    ''' </summary>
    Private ReadOnly m_str_empresa As String
#End Region

#Region "Constructor"
    ''' <summary>Sucursales guardadas por p_int_usuario en la empresa p_str_empresa.</summary>
    Public Sub New(ByVal p_int_usuario As Integer, ByVal p_str_empresa As String)
        m_int_usuario = p_int_usuario
        m_str_empresa = p_str_empresa
    End Sub
#End Region

#Region "Isucursal"
    Public Function f_str_sucursal(ByVal p_int_id As Integer,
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
                                   ByVal p_int_idVendedor As Integer) As String Implements Isucursal.f_str_sucursal
        Try
            Dim l_ter_sucursal As ter_sucursal
            ' Id 0 means a new branch; any other value selects the existing branch with that id.
            If p_int_id = 0 Then
                l_ter_sucursal = New ter_sucursal(m_int_usuario)
            Else
                l_ter_sucursal = New ter_sucursal(p_int_id, m_int_usuario)
            End If

            ' Every property below is assigned from the arguments, with no check for empty or
            ' unchanged values, so on update the caller must send the full set of current values,
            ' not only the ones that changed.
            l_ter_sucursal.a_int_id_sucursalPadre = p_int_idSucursalPadre
            l_ter_sucursal.a_int_id_tercero = p_int_idTercero
            l_ter_sucursal.a_int_id_zona = p_int_idZona
            l_ter_sucursal.a_int_id_ciudad = p_int_idCiudad
            l_ter_sucursal.a_int_id_estadoTercero = p_int_idEstadoTercero
            l_ter_sucursal.a_str_sucursal = p_str_sucursal
            l_ter_sucursal.a_str_sucursal_nit = p_str_sucursal_nit
            l_ter_sucursal.a_str_contacto = p_str_contacto
            l_ter_sucursal.a_str_telefono = p_str_telefono
            l_ter_sucursal.a_str_fax = p_str_fax
            l_ter_sucursal.a_str_email = p_str_email
            l_ter_sucursal.a_str_direccion = p_str_direccion
            l_ter_sucursal.a_bol_esPrincipal = p_bol_esPrincipal
            l_ter_sucursal.a_bol_esFacturacion = p_bol_esFacturacion
            l_ter_sucursal.a_bol_esEnvio = p_bol_esEnvio
            l_ter_sucursal.a_int_id_listaprecio = p_int_idListaprecio
            l_ter_sucursal.a_int_id_vendedor = p_int_idVendedor

            Dim l_str_error As String
            ' Both calls get Nothing as the transaction, so each runs on its own; only the insert
            ' also takes the license from AppSettings and the company.
            If p_int_id = 0 Then
                l_str_error = l_ter_sucursal.f_strInsertar(ConfigurationManager.AppSettings("licencia"), m_str_empresa, Nothing)
            Else
                l_str_error = l_ter_sucursal.f_strActualizar(Nothing)
            End If
            ' A non-empty text from the entity is returned as is, without the respuesta.A prefix.
            If l_str_error <> "" Then Return l_str_error

            ' After an insert, a_int_id is read as the new id; an id of 37 gives respuesta.A's
            ' text followed by "|37".
            Return respuesta.A.ToString & "|" & l_ter_sucursal.a_int_id
        Catch ex As Exception
            ' Any exception comes back as its message text, through the same string result as
            ' entity errors.
            Return ex.Message
        End Try
    End Function
#End Region

End Class
