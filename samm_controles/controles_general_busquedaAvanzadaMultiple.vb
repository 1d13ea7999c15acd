''' <summary>
''' Búsqueda de varias filas: el cuadro de texto acota la lista (de selección múltiple) y las
''' filas elegidas son ValorSeleccionado, sus ids separados por comas ("" ninguna). Validador
''' interno rfv_buscado.
''' </summary>
Public Class controles_general_busquedaAvanzadaMultiple
    Inherits busquedaBase

#Region "Propiedades"
    ''' <summary>
    ''' Los ids elegidos separados por comas, por ejemplo "3,5"; "" ninguno. Asignar 0 o "" quita
    ''' la elección.
    ''' </summary>
    Public Property ValorSeleccionado() As String
        Get
            EnsureChildControls()
            Return lst_listado.a_str_valor
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            lst_listado.a_str_valor = value
        End Set
    End Property

    Protected Overrides ReadOnly Property a_bol_multiple() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "Métodos"
    Protected Overrides Sub s_elegirNuevo(ByVal p_int_id As Integer)
        lst_listado.a_str_valor = lst_listado.a_str_valor & "," & p_int_id
    End Sub
#End Region

End Class
