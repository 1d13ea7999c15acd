''' <summary>
''' Conversiones entre listas separadas por comas y datos.
''' </summary>
Public NotInheritable Class Miscelanea

    Private Sub New()
    End Sub

    ''' <summary>Los valores de la columna p_str_campo unidos con p_str_separador ("5,9"); sin filas "".</summary>
    Public Shared Function f_str_campoToComas(ByVal p_dtt As DataTable, ByVal p_str_campo As String, ByVal p_str_separador As String) As String
        If p_dtt Is Nothing Then Return ""
        Dim l_lst As New List(Of String)
        For Each l_dtr As DataRow In p_dtt.Rows
            l_lst.Add(Convert.ToString(l_dtr(p_str_campo), Globalization.CultureInfo.InvariantCulture))
        Next
        Return String.Join(p_str_separador, l_lst)
    End Function

    ''' <summary>Los enteros de una lista separada por comas ("" no da ninguno).</summary>
    Public Shared Function f_intV_crearLista(ByVal p_str_texto As String) As List(Of Integer)
        Dim l_lst As New List(Of Integer)
        If String.IsNullOrEmpty(p_str_texto) Then Return l_lst
        For Each l_str As String In p_str_texto.Split(","c)
            If l_str.Trim() = "" Then Continue For
            l_lst.Add(CInt(l_str.Trim()))
        Next
        Return l_lst
    End Function

End Class
