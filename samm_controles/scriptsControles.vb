''' <summary>
''' Funciones de navegador que comparten las búsquedas; cada página las recibe una vez.
''' </summary>
Friend Module scriptsControles

    ''' <summary>
    ''' busquedaAvanzada_filtrar deja en la lista solo las filas cuyo texto contiene lo escrito
    ''' (más las elegidas); busquedaAvanzada_elegir copia el texto de la fila elegida al cuadro de
    ''' texto de una búsqueda simple.
    ''' </summary>
    Private Const c_str_busqueda As String =
        "function busquedaAvanzada_filtrar(p_idTexto,p_idLista){" &
        "var t=document.getElementById(p_idTexto),l=document.getElementById(p_idLista),i;if(!t||!l)return;" &
        "if(!l.m_opciones){l.m_opciones=[];for(i=0;i<l.options.length;i++)l.m_opciones.push({v:l.options[i].value,t:l.options[i].text});}" &
        "var e={};for(i=0;i<l.options.length;i++)if(l.options[i].selected&&l.options[i].value!=='')e[l.options[i].value]=true;" &
        "var b=t.value.toLowerCase();l.options.length=0;" &
        "for(i=0;i<l.m_opciones.length;i++){var o=l.m_opciones[i];" &
        "if(o.v===''||b===''||e[o.v]||o.t.toLowerCase().indexOf(b)>=0){var n=new Option(o.t,o.v);n.selected=!!e[o.v];l.options[l.options.length]=n;}}}" &
        "function busquedaAvanzada_elegir(p_idTexto,p_idLista){" &
        "var t=document.getElementById(p_idTexto),l=document.getElementById(p_idLista);if(!t||!l||l.multiple)return;" &
        "t.value=(l.selectedIndex>=0&&l.options[l.selectedIndex].value!=='')?l.options[l.selectedIndex].text:'';}"

    ''' <summary>
    ''' Registra en la página las funciones de las búsquedas (una sola vez).
    ''' </summary>
    Public Sub s_registrarBusqueda(ByVal p_ctl_control As Control)
        ScriptManager.RegisterClientScriptBlock(p_ctl_control, GetType(scriptsControles), "samm_busquedaAvanzada", c_str_busqueda, True)
    End Sub

    ''' <summary>
    ''' Los atributos de un campo con ayuda: clic y foco muestran el bocadillo, salir lo oculta.
    ''' Sin texto se quitan los que lo muestran.
    ''' </summary>
    Public Sub s_ponerBocadillo(ByVal p_col_atributos As AttributeCollection, ByVal p_str_texto As String)
        If String.IsNullOrEmpty(p_str_texto) Then
            p_col_atributos.Remove("onclick")
            p_col_atributos.Remove("onfocus")
        Else
            Dim l_str_mostrar As String = "javascript:s_mostrarBocadillo(event,'" & HttpUtility.JavaScriptStringEncode(p_str_texto) & "')"
            p_col_atributos("onclick") = l_str_mostrar
            p_col_atributos("onfocus") = l_str_mostrar
            p_col_atributos("onblur") = "javascript: ocultar('tbl_bocadillo');"
        End If
    End Sub

End Module
