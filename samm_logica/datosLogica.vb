''' <summary>
''' Conversiones comunes de la lógica para los valores que vienen de los formularios y de la base.
''' </summary>
Friend Module datosLogica

    ''' <summary>Fecha que representa "sin fecha".</summary>
    Friend ReadOnly m_dat_sinFecha As New Date(1900, 1, 1)

    ''' <summary>La empresa como valor de parámetro (las columnas empresa son enteras).</summary>
    Friend Function f_obj_empresa(ByVal p_str_empresa As String) As Object
        If IsNumeric(p_str_empresa) Then Return CInt(p_str_empresa)
        Return p_str_empresa
    End Function

    ''' <summary>Entero leído de la base (nulo = 0).</summary>
    Friend Function f_int_valor(ByVal p_obj As Object) As Integer
        If p_obj Is Nothing OrElse p_obj Is DBNull.Value Then Return 0
        Return Convert.ToInt32(p_obj, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Número leído de la base (nulo = 0).</summary>
    Friend Function f_dbl_valor(ByVal p_obj As Object) As Double
        If p_obj Is Nothing OrElse p_obj Is DBNull.Value Then Return 0
        If TypeOf p_obj Is String AndAlso CStr(p_obj).Trim() = "" Then Return 0
        Return Convert.ToDouble(p_obj, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Fecha leída de la base: Date o texto 'yyyy-MM-dd HH:mm:ss' (nulo o ilegible = 1900-01-01).</summary>
    Friend Function f_dat_valor(ByVal p_obj As Object) As Date
        If p_obj Is Nothing OrElse p_obj Is DBNull.Value Then Return m_dat_sinFecha
        If TypeOf p_obj Is Date Then Return CDate(p_obj)
        Dim l_dat As Date
        If Date.TryParse(Convert.ToString(p_obj, Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture,
                         Globalization.DateTimeStyles.None, l_dat) Then Return l_dat
        Return m_dat_sinFecha
    End Function

End Module
