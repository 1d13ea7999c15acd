' Entidades de capadatos.samm_datos: una clase por tabla con sus columnas como propiedades
' a_<tipo>_<columna>. Todo el trabajo lo hace entidadBase; ver la nota sobre valores iniciales allí.

Namespace samm_datos

#Region "cat_versionEquipo"
    ''' <summary>Versión de un equipo del catálogo (filtro por [id_catalogo.equipo] en su vista).</summary>
    Public Class cat_versionEquipo
        Inherits entidadBase

        Public Property a_int_id_catalogo_equipo As Integer
        Public Property a_str_versionEquipo As String
        Public Property a_str_versionEquipo_codigo As String
        Public Property a_str_catalogo_equipo_aux As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("cat_versionEquipo", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("cat_versionEquipo", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "cat_catalogo"
    ''' <summary>Artículo del catálogo (tipo 6 = otro/servicio).</summary>
    Public Class cat_catalogo
        Inherits entidadBase

        Public Property a_str_catalogo As String
        Public Property a_str_catalogo_codigo As String
        Public Property a_int_id_tipoCatalogo As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("cat_catalogo", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("cat_catalogo", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "cat_catalogo_otro"
    ''' <summary>Costo de un artículo de tipo otro/servicio; su id es el del artículo.</summary>
    Public Class cat_catalogo_otro
        Inherits entidadBase

        Public Property a_dbl_costo As Double

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("cat_catalogo_otro", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("cat_catalogo_otro", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "cat_catalogo_bodega"
    ''' <summary>Costo de un artículo en una bodega.</summary>
    Public Class cat_catalogo_bodega
        Inherits entidadBase

        Public Property a_int_id_catalogo As Integer
        Public Property a_int_id_bodega As Integer
        Public Property a_dbl_costo As Double

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("cat_catalogo_bodega", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("cat_catalogo_bodega", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_cat_catalogo_bodega con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttcat_catalogo_bodegas(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("cat_catalogo_bodega", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "equ_falla"
    ''' <summary>Falla (tipo 1) o causa (tipo 2); id_falla es la falla padre.</summary>
    Public Class equ_falla
        Inherits entidadBase

        Public Property a_str_falla As String
        Public Property a_str_falla_codigo As String
        Public Property a_int_id_falla As Integer
        Public Property a_int_id_tipoFalla As Integer
        Public Property a_str_procedimiento As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("equ_falla", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("equ_falla", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "gas_gasto"
    ''' <summary>Gasto.</summary>
    Public Class gas_gasto
        Inherits entidadBase

        Public Property a_str_gasto As String
        Public Property a_str_gasto_codigo As String
        Public Property a_dat_fecha_ff As Date
        Public Property a_int_id_tipogasto As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("gas_gasto", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("gas_gasto", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "gas_tipoGasto"
    ''' <summary>Tipo de gasto (código REG = registro).</summary>
    Public Class gas_tipoGasto
        Inherits entidadBase

        Public Property a_str_tipoGasto As String
        Public Property a_str_tipoGasto_codigo As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("gas_tipoGasto", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("gas_tipoGasto", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "gas_detalleGasto"
    ''' <summary>Línea de detalle de un gasto.</summary>
    Public Class gas_detalleGasto
        Inherits entidadBase

        Public Property a_str_detalleGasto As String
        Public Property a_str_detalleGasto_codigo As String
        Public Property a_dat_fecha_ff As Date
        Public Property a_dbl_valor As Double
        Public Property a_dbl_cantidad As Double
        Public Property a_int_id_gasto As Integer
        Public Property a_int_id_documento_gasto As Integer
        Public Property a_int_id_catalogo As Integer
        Public Property a_str_gasto_aux As String
        Public Property a_str_catalogo_aux As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("gas_detalleGasto", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("gas_detalleGasto", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "equ_pagoAlquiler"
    ''' <summary>Pago de un alquiler (su vista da también id_alquiler = id_documento_alquiler).</summary>
    Public Class equ_pagoAlquiler
        Inherits entidadBase

        Public Property a_str_pagoAlquiler As String
        Public Property a_str_pagoAlquiler_codigo As String
        Public Property a_int_id_documento_alquiler As Integer
        Public Property a_dbl_valorPorCobrar As Double
        Public Property a_dbl_valorFacturado As Double
        Public Property a_str_numeroFactura As String
        Public Property a_dat_fechaEsperadaPago_ff As Date
        Public Property a_dat_fecha_factura_ff As Date
        Public Property a_str_documento_alquiler_aux As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("equ_pagoAlquiler", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("equ_pagoAlquiler", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "doc_documento"
    ''' <summary>Documento (cotización 4, OT 5, alquiler 7, gasto 11).</summary>
    Public Class doc_documento
        Inherits entidadBase

        Public Property a_str_documento_numero As String
        Public Property a_int_id_tipodocumento As Integer
        Public Property a_int_id_subtipoDocumento As Integer
        Public Property a_int_id_estadoTipoDocumento As Integer
        Public Property a_int_id_tercero_cliente As Integer
        Public Property a_dat_fecha_fh As Date
        Public Property a_dat_fecha_ff As Date

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("doc_documento", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("doc_documento", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "doc_documento_gasto"
    ''' <summary>Documento de gasto (tipo 11) de la tabla doc_documento.</summary>
    Public Class doc_documento_gasto
        Inherits entidadBase

        Public Property a_dat_fecha_ff As Date
        Public Property a_int_id_tipodocumento As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("doc_documento", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("doc_documento", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_lng_id.</summary>
        Public Sub New(p_lng_id As Long, p_int_usuario As Integer)
            MyBase.New("doc_documento", p_lng_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "doc_documentoComentario"
    ''' <summary>Comentario de seguimiento de un documento; id_documentoComentario es el principal (0 = es el principal).</summary>
    Public Class doc_documentoComentario
        Inherits entidadBase

        Public Property a_str_documentoComentario As String
        Public Property a_str_documentoComentario_codigo As String
        Public Property a_str_comentario As String
        Public Property a_bol_recordar As Boolean
        Public Property a_bol_cerrada As Boolean
        Public Property a_int_id_documento As Integer
        Public Property a_int_id_contacto As Integer
        Public Property a_int_id_tarea As Integer
        Public Property a_int_id_usuario As Integer
        Public Property a_int_id_usuarioOriginal As Integer
        Public Property a_int_id_documentoComentario As Integer
        Public Property a_int_relevante As Integer
        Public Property a_dat_fechaRecordar_fh As Date
        Public Property a_dat_fechaOrden As Date
        Public Property a_str_documento_aux As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("doc_documentoComentario", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("doc_documentoComentario", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_doc_documentoComentario con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttdoc_documentoComentarios(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("doc_documentoComentario", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "seg_usuario"
    ''' <summary>Usuario del sistema.</summary>
    Public Class seg_usuario
        Inherits entidadBase

        Public Property a_str_usuario As String
        Public Property a_str_nombre As String
        Public Property a_int_id_perfil As Integer
        Public Property a_int_id_rol As Integer
        Public Property a_int_id_cargo As Integer
        Public Property a_bol_habilitado As Boolean
        Public Property a_bol_accesoActivo As Boolean

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("seg_usuario", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("seg_usuario", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_seg_usuario con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttseg_usuarios(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("seg_usuario", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "ter_contacto"
    ''' <summary>Contacto de un tercero (puede tener usuario).</summary>
    Public Class ter_contacto
        Inherits entidadBase

        Public Property a_str_contacto As String
        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_usuario As Integer
        Public Property a_int_id_cargoContacto As Integer
        Public Property a_str_telefono As String
        Public Property a_str_Fax As String
        Public Property a_str_Email As String
        Public Property a_str_Direccion As String
        Public Property a_bol_accesoActivo As Boolean

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_contacto", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_contacto", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_ter_contacto con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttter_contactos(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("ter_contacto", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "ter_contacto_sucursal"
    ''' <summary>Enlace de un contacto con una sucursal.</summary>
    Public Class ter_contacto_sucursal
        Inherits entidadBase

        Public Property a_int_id_contacto As Integer
        Public Property a_int_id_sucursal As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_contacto_sucursal", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_contacto_sucursal", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_ter_contacto_sucursal con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttter_contacto_sucursales(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("ter_contacto_sucursal", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "ter_sucursal"
    ''' <summary>Sucursal de un tercero.</summary>
    Public Class ter_sucursal
        Inherits entidadBase

        Public Property a_str_sucursal As String
        Public Property a_str_sucursal_nit As String
        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_sucursalPadre As Integer
        Public Property a_int_id_zona As Integer
        Public Property a_int_id_ciudad As Integer
        Public Property a_int_id_estadoTercero As Integer
        Public Property a_str_contacto As String
        Public Property a_str_telefono As String
        Public Property a_str_fax As String
        Public Property a_str_email As String
        Public Property a_str_direccion As String
        Public Property a_bol_esPrincipal As Boolean
        Public Property a_bol_esFacturacion As Boolean
        Public Property a_bol_esEnvio As Boolean
        Public Property a_int_id_listaprecio As Integer
        Public Property a_int_id_vendedor As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_sucursal", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_sucursal", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "ter_tercero"
    ''' <summary>Tercero: cliente, proveedor, prospecto, fabricante, transportador o empresa propia.</summary>
    Public Class ter_tercero
        Inherits entidadBase

        Public Property a_str_tercero As String
        Public Property a_str_tercero_codigo As String
        Public Property a_str_tercero_nit As String
        Public Property a_str_tercero_nombreCorto As String
        Public Property a_str_clasificacion As String
        Public Property a_str_contacto As String
        Public Property a_str_direccion As String
        Public Property a_str_email As String
        Public Property a_str_fax As String
        Public Property a_str_telefono As String
        Public Property a_str_website As String
        Public Property a_str_representante As String
        Public Property a_str_notas As String
        Public Property a_int_id_zona As Integer
        Public Property a_int_id_estadoTercero As Integer
        Public Property a_int_id_naturalezaTercero As Integer
        Public Property a_bol_esCliente As Boolean
        Public Property a_bol_esProveedor As Boolean
        Public Property a_bol_esProspecto As Boolean
        Public Property a_bol_esFabricante As Boolean
        Public Property a_bol_esTransportador As Boolean
        Public Property a_bol_esEmpresaPropia As Boolean
        Public Property a_str_zona_aux As String
        Public Property a_str_estadoTercero_aux As String
        Public Property a_str_naturalezaTercero_aux As String

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_tercero", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_tercero", p_int_id, p_int_usuario)
        End Sub
    End Class
#End Region

#Region "ter_tercero_sector"
    ''' <summary>Sector de un tercero.</summary>
    Public Class ter_tercero_sector
        Inherits entidadBase

        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_sector As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_tercero_sector", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_tercero_sector", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_ter_tercero_sector con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttter_tercero_sectores(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("ter_tercero_sector", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function

        ''' <summary>
        ''' Deja activos para el tercero exactamente los sectores de la lista (crea los que faltan y
        ''' desactiva los demás). Devuelve "" o el error.
        ''' </summary>
        Public Function f_str_actualizarXtercero(p_lst_sectores As IEnumerable(Of Integer), p_int_idTercero As Integer, p_str_empresa As String, p_str_licencia As String) As String
            Return f_str_actualizarEnlaces("id_tercero", p_int_idTercero, "id_sector", p_lst_sectores, p_str_empresa, p_str_licencia)
        End Function
    End Class
#End Region

#Region "ter_tercero_listaprecio"
    ''' <summary>Lista de precios de un tercero.</summary>
    Public Class ter_tercero_listaprecio
        Inherits entidadBase

        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_listaprecio As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ter_tercero_listaprecio", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ter_tercero_listaprecio", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_ter_tercero_listaprecio con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttter_tercero_listaprecios(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("ter_tercero_listaprecio", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function

        ''' <summary>
        ''' Deja activas para el tercero exactamente las listas de precios dadas (crea las que faltan y
        ''' desactiva las demás). Devuelve "" o el error.
        ''' </summary>
        Public Function f_str_actualizarXtercero(p_lst_listas As IEnumerable(Of Integer), p_int_idTercero As Integer, p_str_empresa As String, p_str_licencia As String) As String
            Return f_str_actualizarEnlaces("id_tercero", p_int_idTercero, "id_listaprecio", p_lst_listas, p_str_empresa, p_str_licencia)
        End Function
    End Class
#End Region

#Region "ort_programacion"
    ''' <summary>Programación de un técnico (su vista da [id_documento.ot]).</summary>
    Public Class ort_programacion
        Inherits entidadBase

        Public Property a_dat_desde_fh As Date
        Public Property a_dat_hasta_fh As Date
        Public Property a_str_comentario As String
        Public Property a_int_id_usuario As Integer
        Public Property a_int_id_tipoprogramacion As Integer
        Public Property a_int_id_documento_ot As Integer

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("ort_programacion", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("ort_programacion", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_ort_programacion con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttort_programaciones(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("ort_programacion", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function
    End Class
#End Region

#Region "gas_documento_ot_detalleGasto"
    ''' <summary>Enlace de una línea de gasto con una OT (su vista da [id_documento.ot]).</summary>
    Public Class gas_documento_ot_detalleGasto
        Inherits entidadBase

        Public Property a_int_id_documento_ot As Integer
        Public Property a_int_id_detallegasto As Integer
        Public Property a_dbl_valor As Double

        ''' <summary>Registro nuevo.</summary>
        Public Sub New(p_int_usuario As Integer)
            MyBase.New("gas_documento_ot_detalleGasto", p_int_usuario)
        End Sub

        ''' <summary>Carga el registro p_int_id.</summary>
        Public Sub New(p_int_id As Integer, p_int_usuario As Integer)
            MyBase.New("gas_documento_ot_detalleGasto", p_int_id, p_int_usuario)
        End Sub

        ''' <summary>Lee view_gas_documento_ot_detalleGasto con el filtro, orden y campos dados ("" = todos); empresa "" = todas.</summary>
        Public Shared Function f_dttgas_documento_ot_detalleGastos(p_str_filtro As String, p_str_orden As String, p_str_campos As String, p_str_empresa As String) As DataTable
            Return tablas.f_dtt_vista("gas_documento_ot_detalleGasto", p_str_filtro, p_str_orden, p_str_campos, p_str_empresa)
        End Function

        ''' <summary>
        ''' Deja activos para la línea de gasto exactamente los enlaces a las OT de la lista (crea los
        ''' que faltan y desactiva los demás). Devuelve "" o el error.
        ''' </summary>
        Public Function f_str_actualizarXdetalleGasto(p_lst_ots As IEnumerable(Of Integer), p_int_idDetalleGasto As Integer, p_str_empresa As String, p_str_licencia As String) As String
            Return f_str_actualizarEnlaces("id_detallegasto", p_int_idDetalleGasto, "id_documento_ot", p_lst_ots, p_str_empresa, p_str_licencia)
        End Function
    End Class
#End Region

End Namespace
