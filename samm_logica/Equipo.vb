Imports capadatos.samm_datos

''' <summary>
''' Reglas de los equipos y sus fallas.
''' </summary>
Public NotInheritable Class Equipo

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Si la falla p_int_idPadre puede ser el padre de la falla p_int_idRegistro: False cuando es el
    ''' mismo registro o uno de sus descendientes (por id_falla); True en otro caso y para -1 (sin padre).
    ''' </summary>
    Public Shared Function f_bol_validarAgregadoFallaPadre(ByVal p_int_idPadre As Integer, ByVal p_int_idRegistro As Integer, ByVal p_str_empresa As String) As Boolean
        If p_int_idPadre = -1 Then Return True
        If p_int_idPadre = p_int_idRegistro Then Return False

        ' Se sube desde el padre propuesto por sus ancestros: si aparece el registro, el padre es su descendiente.
        Dim l_hs_vistos As New HashSet(Of Integer)
        Dim l_int_actual As Integer = p_int_idPadre
        While l_int_actual > 0 AndAlso l_hs_vistos.Add(l_int_actual)
            Dim l_obj As Object = tablas.f_obj_escalar("select id_falla from equ_falla where id=@p0 and empresa=@p1", Nothing, l_int_actual, tablas.f_obj_empresa(p_str_empresa))
            l_int_actual = CInt(entidadBase.f_obj_convertir(GetType(Integer), l_obj))
            If l_int_actual = p_int_idRegistro AndAlso l_int_actual > 0 Then Return False
        End While
        Return True
    End Function

End Class
