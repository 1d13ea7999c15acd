/* Funciones de navegador de los formularios de samm (la página maestra incluye este archivo). */

/* ---- Bocadillo de ayuda (controles_general_bocadillo: tabla tbl_bocadillo) ---- */

/** Llena el bocadillo con el texto y lo muestra junto al campo del evento. */
function s_mostrarBocadillo(p_evento, p_texto) {
    var l_tbl = document.getElementById('tbl_bocadillo');
    if (!l_tbl || !p_texto) return;
    var l_td = document.getElementById('td_bocadilloTexto') || l_tbl.getElementsByTagName('td')[0];
    if (l_td) l_td.innerHTML = p_texto;
    var l_campo = p_evento ? (p_evento.target || p_evento.srcElement) : null;
    var l_x = 0, l_y = 0;
    if (l_campo && l_campo.getBoundingClientRect) {
        var l_rect = l_campo.getBoundingClientRect();
        var l_sx = window.pageXOffset || document.documentElement.scrollLeft || 0;
        var l_sy = window.pageYOffset || document.documentElement.scrollTop || 0;
        l_x = l_rect.right + l_sx + 8;
        l_y = l_rect.top + l_sy;
    } else if (p_evento) {
        l_x = (p_evento.pageX || p_evento.clientX || 0) + 12;
        l_y = (p_evento.pageY || p_evento.clientY || 0);
    }
    l_tbl.style.position = 'absolute';
    l_tbl.style.left = l_x + 'px';
    l_tbl.style.top = l_y + 'px';
    l_tbl.style.display = '';
}

/** Oculta el elemento de ese id. */
function ocultar(p_id) {
    var l_el = document.getElementById(p_id);
    if (l_el) l_el.style.display = 'none';
}

/** Oculta el bocadillo cuando se hace clic fuera de él (manejador de document.onmousedown). */
function ocultar_bocadillo(p_evento) {
    var l_tbl = document.getElementById('tbl_bocadillo');
    if (!l_tbl) return;
    var l_el = p_evento ? (p_evento.target || p_evento.srcElement) : (window.event ? window.event.srcElement : null);
    while (l_el) {
        if (l_el === l_tbl) return;
        l_el = l_el.parentNode;
    }
    l_tbl.style.display = 'none';
}
document.onmousedown = ocultar_bocadillo;

/* ---- Campos numéricos ---- */

/**
 * Deja pasar solo dígitos, las teclas de control y los caracteres permitidos. Llamada:
 * pulsaNumero(event, id[, negativos, decimales, permitidos]); negativos deja '-', decimales (sí si se
 * omite) deja '.' y ','; permitidos es una cadena de caracteres más. Si la tecla no vale, la anula y
 * responde false.
 */
function pulsaNumero(p_evento, p_id, p_negativos, p_decimales, p_permitidos) {
    var e = p_evento || window.event;
    if (!e) return true;
    var l_k = (e.charCode != null) ? e.charCode : e.keyCode;
    if (!l_k || l_k < 32 || e.ctrlKey || e.metaKey || e.altKey) return true;
    var c = String.fromCharCode(l_k);
    var l_validos = '0123456789' + (p_permitidos || '');
    if (p_negativos) l_validos += '-';
    if (p_decimales || p_decimales === undefined) l_validos += '.,';
    if (l_validos.indexOf(c) >= 0) return true;
    if (e.preventDefault) e.preventDefault();
    e.returnValue = false;
    return false;
}

/* ---- Recordatorios (seg_doc_documentoComentario) ---- */

/** Muestra la fila de la opción de recordar cuando en la lista se elige "no" (valor 0); si no, la oculta. */
function verRecordar(p_lista, p_fila) {
    var l_fila = document.getElementById(p_fila);
    if (!l_fila) return;
    var l_valor = f_str_valorLista(p_lista);
    if (l_valor === '') return;
    l_fila.style.display = (l_valor === '0') ? '' : 'none';
}

/** El valor elegido de una lista de opciones (RadioButtonList) o de un select; '' si ninguno. */
function f_str_valorLista(p_id) {
    var l_el = document.getElementById(p_id);
    if (!l_el) return '';
    if (l_el.tagName && l_el.tagName.toLowerCase() === 'select') return l_el.value;
    var l_opciones = l_el.getElementsByTagName('input');
    for (var i = 0; i < l_opciones.length; i++) {
        if (l_opciones[i].checked) return l_opciones[i].value;
    }
    return '';
}

/* ---- Terceros (seg_ter_tercero) ---- */

/** Activa o apaga un validador de ASP.NET en el navegador. */
function s_activarValidador(p_id, p_activo) {
    var v = document.getElementById(p_id);
    if (!v) return;
    v.enabled = p_activo;
    v._enabled = p_activo;
    if (!p_activo) {
        v.isvalid = true;
        v._isvalid = true;
        v.style.display = 'none';
    }
}

/** Cambia la clase de una etiqueta. */
function s_claseEtiqueta(p_id, p_clase) {
    var l_el = document.getElementById(p_id);
    if (l_el) l_el.className = p_clase;
}

/**
 * El lado del navegador de s_cambiarEstilo: un prospecto puro (ningún papel cliente, proveedor,
 * fabricante o transportador en "1" y prospecto en "1") solo exige el contacto; cualquier otra
 * combinación vuelve a exigir NIT, nombre corto, dirección, zona, estado, naturaleza y papeles.
 * Con prospecto en "1" se muestra la fila de crear documento. Los argumentos siguen el orden de
 * s_funcionJavascriptRBL.
 */
function obligatoriosTipoTercero(rblCliente, rblProveedor, rblFabricante, rblTransportador, rblProspecto,
    rfvNombreCorto, rfvDireccion, rfvEsCliente, rfvEsProveedor, rfvEsTransportador, rfvEsFabricante, rfvNit,
    valZona, valEstado, valNaturaleza, rfvContacto,
    lblNombreCorto, lblNit, lblZona, lblEstado, lblNaturaleza, lblDireccion, lblContacto,
    lblEsCliente, lblEsFabricante, lblEsProveedor, lblEsTransportador,
    revNit, trCrearDocumento, rfvZona, rfvEstado, rfvNaturaleza) {
    function noEs(p_id) { var v = f_str_valorLista(p_id); return v === '0' || v === ''; }
    var l_prospecto = f_str_valorLista(rblProspecto) === '1';
    var l_puro = noEs(rblCliente) && noEs(rblProveedor) && noEs(rblFabricante) && noEs(rblTransportador) && l_prospecto;
    var l_exigir = !l_puro;
    var l_clase = l_exigir ? 'lblobligatorio' : 'lbl';

    s_claseEtiqueta(lblNombreCorto, l_clase);
    s_claseEtiqueta(lblNit, l_clase);
    s_claseEtiqueta(lblZona, l_clase);
    s_claseEtiqueta(lblEstado, l_clase);
    s_claseEtiqueta(lblNaturaleza, l_clase);
    s_claseEtiqueta(lblDireccion, l_clase);
    s_claseEtiqueta(lblEsCliente, l_clase);
    s_claseEtiqueta(lblEsFabricante, l_clase);
    s_claseEtiqueta(lblEsProveedor, l_clase);
    s_claseEtiqueta(lblEsTransportador, l_clase);
    s_claseEtiqueta(lblContacto, l_exigir ? 'lbl' : 'lblobligatorio');

    var l_validadores = [rfvNombreCorto, rfvNit, rfvDireccion, revNit, rfvEsCliente, rfvEsProveedor, rfvEsTransportador,
        rfvEsFabricante, valZona, valEstado, valNaturaleza, rfvZona, rfvEstado, rfvNaturaleza];
    for (var i = 0; i < l_validadores.length; i++) s_activarValidador(l_validadores[i], l_exigir);
    s_activarValidador(rfvContacto, !l_exigir);

    var l_fila = document.getElementById(trCrearDocumento);
    if (l_fila) l_fila.style.display = l_prospecto ? '' : 'none';
}

/* ---- Búsquedas (samm_controles): alta de un registro desde otra ventana ---- */

/**
 * La llama el formulario abierto desde el enlace de una búsqueda, tras guardar
 * (window.opener.capturarNuevoID): deja el id nuevo para la búsqueda y ejecuta su función
 * s_busquedaAvanzada_<ID>(), que la vuelve a cargar con ese registro elegido.
 */
function capturarNuevoID(p_id, p_funcion) {
    window.m_str_nuevoIDBusqueda = String(p_id);
    if (!p_funcion) return;
    var l_nombre = String(p_funcion).replace(/\(\s*\)\s*;?\s*$/, '');
    if (typeof window[l_nombre] === 'function') {
        window[l_nombre]();
    } else {
        (new Function(p_funcion))();
    }
}
