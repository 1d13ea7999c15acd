/* Detalle de gasto (detalleGasto.ascx): al cambiar la cantidad en edición, el valor es la cantidad
   por el precio unitario guardado en el campo oculto hid_hidPrecio (en búsqueda son rangos y no se
   tocan). Los campos se buscan por el final de su id. */
(function () {
    if (window.m_bol_gastoCargado) return;
    window.m_bol_gastoCargado = true;

    function f_el_porSufijo(p_sufijo) {
        var l_campos = document.getElementsByTagName('input');
        for (var i = 0; i < l_campos.length; i++) {
            var l_id = l_campos[i].id || '';
            if (l_id.length >= p_sufijo.length && l_id.substr(l_id.length - p_sufijo.length) === p_sufijo) return l_campos[i];
        }
        return null;
    }

    function f_dbl_numero(p_texto) {
        var l_texto = String(p_texto || '').replace(/\s/g, '');
        if (l_texto.indexOf(',') >= 0 && l_texto.indexOf('.') < 0) l_texto = l_texto.replace(',', '.');
        else l_texto = l_texto.replace(/,/g, '');
        var l_num = parseFloat(l_texto);
        return isNaN(l_num) ? null : l_num;
    }

    function s_recalcularValor() {
        var l_cantidad = f_el_porSufijo('txt_cantidad');
        var l_precio = f_el_porSufijo('hid_hidPrecio');
        var l_valor = f_el_porSufijo('txt_valor');
        var l_estado = f_el_porSufijo('hddEstadoFormulario');
        if (!l_cantidad || !l_precio || !l_valor || (l_estado && l_estado.value !== '1')) return;
        var l_dbl_precio = f_dbl_numero(l_precio.value);
        var l_dbl_cantidad = f_dbl_numero(l_cantidad.value);
        if (l_dbl_precio === null || l_precio.value === '') return;
        var l_resultado = (l_dbl_cantidad === null) ? l_dbl_precio : l_dbl_cantidad * l_dbl_precio;
        l_valor.value = String(Math.round(l_resultado * 100) / 100);
    }

    function s_alCambiar(p_evento) {
        var e = p_evento || window.event;
        var l_el = e ? (e.target || e.srcElement) : null;
        var l_id = l_el && l_el.id ? l_el.id : '';
        if (l_id.length >= 12 && l_id.substr(l_id.length - 12) === 'txt_cantidad') s_recalcularValor();
    }

    if (document.addEventListener) {
        document.addEventListener('input', s_alCambiar, false);
        document.addEventListener('change', s_alCambiar, false);
    } else if (document.attachEvent) {
        document.attachEvent('onkeyup', s_alCambiar);
        document.attachEvent('onchange', s_alCambiar);
    }
})();
