<%@ Control Inherits="samm_componentes.controles_general_bocadillo" %>
<table id="tbl_bocadillo" class="tbl_bocadillo" style="display:none; position:absolute; z-index:1000;" cellpadding="0" cellspacing="0">
    <tr>
        <td class="td_bocadilloTexto" id="td_bocadilloTexto"></td>
        <td class="td_bocadilloCerrar"><a href="#" onclick="ocultar('tbl_bocadillo'); return false;" title="Cerrar">x</a></td>
    </tr>
</table>
