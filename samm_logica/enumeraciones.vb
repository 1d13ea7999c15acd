''' <summary>
''' Estado de un formulario. Cada formulario nombra los estados a su manera; los nombres de un
''' mismo estado son alias del mismo valor:
''' edición (insertando, Insercion, Nuevo, guardar, edicion, duplicando),
''' búsqueda (buscando, Busqueda, buscar) y
''' solo lectura (editando, Visualizacion, LECTURA, actualizar, Detallar, consulta).
''' </summary>
Public Enum enu_estadoFormulario
#Region "Edición"
    edicion = 1
    insertando = edicion
    Insercion = edicion
    Nuevo = edicion
    guardar = edicion
    ''' <summary>Edición de un registro nuevo copiado de otro (a_int_idRegistroDuplicar).</summary>
    duplicando = edicion
#End Region

#Region "Búsqueda"
    Busqueda = 2
    buscando = Busqueda
    buscar = Busqueda
#End Region

#Region "Solo lectura"
    consulta = 3
    editando = consulta
    Visualizacion = consulta
    LECTURA = consulta
    actualizar = consulta
    Detallar = consulta
#End Region
End Enum

''' <summary>
''' Valores de las listas Sí/No de los formularios.
''' </summary>
Public Enum enu_siNoGen
    no = 0
    si = 1
End Enum

''' <summary>
''' Parámetros de configuración (gen_config): ToString da el nombre del parámetro.
''' </summary>
Public Enum enu_config
    ''' <summary>Parámetro general_ValidarNit de la sección "general".</summary>
    general_ValidarNit = 1
End Enum
