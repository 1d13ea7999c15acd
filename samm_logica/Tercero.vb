Imports System.Data.Common
Imports capadatos.samm_datos

''' <summary>
''' Reglas de los terceros: NIT repetido, contactos, listas de precios y el borrador de cotización de un prospecto.
''' </summary>
Public Class Tercero

#Region "Constantes"
    ''' <summary>Tipo de documento cotización.</summary>
    Private Const m_int_tipoCotizacion As Integer = 4
    ''' <summary>Código del estado borrador.</summary>
    Private Const m_str_estadoBorrador As String = "BOR"
#End Region

#Region "NIT"
    ''' <summary>
    ''' "" cuando ningún otro tercero de la empresa (el registro p_int_idTercero excluido) tiene el NIT
    ''' p_str_nit; si no, el nombre de ese tercero. p_bol_incluirInactivos True cuenta también los
    ''' terceros inactivos; False solo los activos.
    ''' </summary>
    Public Shared Function f_str_nitExistente(ByVal p_int_idTercero As Integer, ByVal p_str_nit As String, ByVal p_str_empresa As String,
                                              ByVal p_bol_incluirInactivos As Boolean) As String
        Dim l_str_sql As String = "select tercero from ter_tercero where tercero_nit=@p0 and id<>@p1 and empresa=@p2"
        If Not p_bol_incluirInactivos Then l_str_sql &= " and active=1"
        Dim l_dtt As DataTable = tablas.f_dtt_consultar(l_str_sql & " order by id", p_str_nit, p_int_idTercero, tablas.f_obj_empresa(p_str_empresa))
        If l_dtt.Rows.Count = 0 Then Return ""
        Return Convert.ToString(l_dtt.Rows(0)("tercero"))
    End Function
#End Region

#Region "Contactos"
    ''' <summary>
    ''' Inserta un contacto del tercero con su nombre de contacto, teléfono, fax, correo y dirección.
    ''' Devuelve respuesta.A &amp; "|" &amp; id del contacto, o el texto del error.
    ''' </summary>
    Public Function f_str_asignarcontactoAtercero(ByVal p_obj_tercero As ter_tercero, ByVal p_int_usuario As Integer, ByVal p_str_empresa As String,
                                                  ByVal p_str_licencia As String) As String
        Dim l_ter_contacto As New ter_contacto(p_int_usuario)
        l_ter_contacto.a_int_id_tercero = p_obj_tercero.a_int_id
        l_ter_contacto.a_str_contacto = p_obj_tercero.a_str_contacto
        l_ter_contacto.a_str_telefono = p_obj_tercero.a_str_telefono
        l_ter_contacto.a_str_Fax = p_obj_tercero.a_str_fax
        l_ter_contacto.a_str_Email = p_obj_tercero.a_str_email
        l_ter_contacto.a_str_Direccion = p_obj_tercero.a_str_direccion
        l_ter_contacto.a_bol_active = True
        Dim l_str_error As String = l_ter_contacto.f_strInsertar(p_str_licencia, p_str_empresa, Nothing)
        If l_str_error <> "" Then Return l_str_error
        Return samcore.respuesta.A.ToString & "|" & l_ter_contacto.a_int_id
    End Function

    ''' <summary>
    ''' Agrega al tercero un contacto para el usuario p_obj_usuario (con su nombre), en la empresa y
    ''' licencia del tercero, dentro de p_tx si se da. Devuelve "" o el texto del error.
    ''' </summary>
    Public Shared Function f_str_crearContactoParaCliente(ByVal p_obj_tercero As ter_tercero, ByVal p_obj_usuario As seg_usuario, ByVal p_tx As DbTransaction) As String
        Dim l_ter_contacto As New ter_contacto(p_obj_usuario.a_int_id)
        l_ter_contacto.a_int_id_tercero = p_obj_tercero.a_int_id
        l_ter_contacto.a_int_id_usuario = p_obj_usuario.a_int_id
        l_ter_contacto.a_str_contacto = p_obj_usuario.a_str_nombre
        l_ter_contacto.a_bol_active = True
        Return l_ter_contacto.f_strInsertar(p_obj_tercero.a_str_licencia, p_obj_tercero.a_int_empresa.ToString(), p_tx)
    End Function
#End Region

#Region "Listas de precios"
    ''' <summary>
    ''' Deja activas para el tercero exactamente las listas de precios de la lista separada por comas
    ''' p_str_lista: activa las que ya tiene, desactiva las demás y crea las que faltan.
    ''' Devuelve "" o el texto del error.
    ''' </summary>
    Public Function f_str_asignarListasTercero(ByVal p_int_idTercero As Integer, ByVal p_str_lista As String, ByVal p_int_usuario As Integer,
                                               ByVal p_str_empresa As String, ByVal p_str_licencia As String) As String
        Return New ter_tercero_listaprecio(p_int_usuario).f_str_actualizarXtercero(Miscelanea.f_intV_crearLista(p_str_lista), p_int_idTercero, p_str_empresa, p_str_licencia)
    End Function
#End Region

#Region "Documentos"
    ''' <summary>
    ''' Inserta un borrador de cotización (doc_documento tipo 4, el subtipo dado, el estado BOR del tipo 4,
    ''' el tercero como cliente y un documento_numero nuevo) y devuelve su id; 0 si no puede.
    ''' </summary>
    Public Shared Function f_str_crearDocumento(ByVal p_obj_tercero As ter_tercero, ByVal p_int_idSubtipo As Integer, ByVal p_int_usuario As Integer,
                                                ByVal p_str_licencia As String, ByVal p_str_empresa As String) As Integer
        Try
            Dim l_obj_empresa As Object = tablas.f_obj_empresa(p_str_empresa)
            Dim l_obj_estado As Object = tablas.f_obj_escalar("select id from doc_estadoTipoDocumento where active=1 and id_tipoDocumento=@p0 and estadoTipoDocumento_codigo=@p1 and empresa=@p2 order by id",
                                                              Nothing, m_int_tipoCotizacion, m_str_estadoBorrador, l_obj_empresa)
            If l_obj_estado Is Nothing Then Return 0

            Dim l_dat_ahora As Date = Now
            Dim l_doc_documento As New doc_documento(p_int_usuario)
            l_doc_documento.a_int_id_tipodocumento = m_int_tipoCotizacion
            l_doc_documento.a_int_id_subtipoDocumento = p_int_idSubtipo
            l_doc_documento.a_int_id_estadoTipoDocumento = CInt(entidadBase.f_obj_convertir(GetType(Integer), l_obj_estado))
            l_doc_documento.a_int_id_tercero_cliente = p_obj_tercero.a_int_id
            l_doc_documento.a_str_documento_numero = f_str_siguienteNumero(m_int_tipoCotizacion, l_obj_empresa)
            l_doc_documento.a_dat_fecha_fh = l_dat_ahora
            l_doc_documento.a_dat_fecha_ff = l_dat_ahora.Date
            l_doc_documento.a_bol_active = True
            If l_doc_documento.f_strInsertar(p_str_licencia, p_str_empresa, Nothing) <> "" Then Return 0
            Return l_doc_documento.a_int_id
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Número siguiente de los documentos del tipo en la empresa: el mayor número final existente más 1,
    ''' con el mismo prefijo y el mismo ancho ("COT-0001" -&gt; "COT-0002"); sin documentos, "1".
    ''' </summary>
    Private Shared Function f_str_siguienteNumero(ByVal p_int_tipo As Integer, ByVal p_obj_empresa As Object) As String
        Dim l_dtt As DataTable = tablas.f_dtt_consultar("select documento_numero from doc_documento where id_tipodocumento=@p0 and empresa=@p1",
                                                        p_int_tipo, p_obj_empresa)
        Dim l_rgx As New Regex("^(.*?)(\d+)$")
        Dim l_lng_mayor As Long = 0
        Dim l_str_prefijo As String = ""
        Dim l_int_ancho As Integer = 1
        For Each l_dtr As DataRow In l_dtt.Rows
            Dim l_mat As Match = l_rgx.Match(Convert.ToString(l_dtr("documento_numero")).Trim())
            If Not l_mat.Success Then Continue For
            Dim l_lng As Long
            If Not Long.TryParse(l_mat.Groups(2).Value, l_lng) Then Continue For
            If l_lng >= l_lng_mayor Then
                l_lng_mayor = l_lng
                l_str_prefijo = l_mat.Groups(1).Value
                l_int_ancho = l_mat.Groups(2).Value.Length
            End If
        Next
        Return l_str_prefijo & (l_lng_mayor + 1).ToString().PadLeft(l_int_ancho, "0"c)
    End Function
#End Region

End Class
