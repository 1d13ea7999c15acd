Imports System.Data.Common
Imports capadatos.samm_datos

''' <summary>
''' Reglas de los gastos y su reparto sobre las órdenes de trabajo.
''' </summary>
Public Class Gasto

    ''' <summary>
    ''' Reparte el valor de la línea de gasto p_int_idDetalleGasto en partes iguales entre sus enlaces
    ''' activos con OTs (gas_documento_ot_detalleGasto) y guarda la parte en la columna valor de cada
    ''' enlace. p_int_idOt 0 = todas las OTs de la línea; otro valor = solo el enlace de esa OT (la parte
    ''' se calcula igual, sobre todos los enlaces activos). p_int_idGasto no cambia el resultado.
    ''' Devuelve "" o el texto del error.
    ''' </summary>
    Public Function f_str_ajustarGastosOtsReporte(ByVal p_int_idOt As Integer, ByVal p_int_idDetalleGasto As Integer, ByVal p_int_idGasto As Integer,
                                                  ByVal p_int_usuario As Integer, ByVal p_str_empresa As String, ByVal p_str_licencia As String) As String
        Try
            Using l_cnn As DbConnection = tablas.f_cnn_abrir()
                Using l_tx As DbTransaction = l_cnn.BeginTransaction()
                    Dim l_dbl_valor As Double = CDbl(entidadBase.f_obj_convertir(GetType(Double), tablas.f_obj_escalar("select valor from gas_detalleGasto where id=@p0", l_tx, p_int_idDetalleGasto)))
                    Dim l_dtt As DataTable = tablas.f_dtt_consultarEnTx("select id, id_documento_ot from gas_documento_ot_detalleGasto where active=1 and id_detallegasto=@p0 order by id",
                                                                        l_tx, p_int_idDetalleGasto)
                    If l_dtt.Rows.Count > 0 Then
                        Dim l_dbl_parte As Double = l_dbl_valor / l_dtt.Rows.Count
                        For Each l_dtr As DataRow In l_dtt.Rows
                            If p_int_idOt <> 0 AndAlso CInt(entidadBase.f_obj_convertir(GetType(Integer), l_dtr("id_documento_ot"))) <> p_int_idOt Then Continue For
                            tablas.f_int_ejecutar("update gas_documento_ot_detalleGasto set valor=@p0, id_usuario_modifico=@p1, fechaModificacion=@p2 where id=@p3",
                                                  l_tx, l_dbl_parte, p_int_usuario, Now, CInt(entidadBase.f_obj_convertir(GetType(Integer), l_dtr("id"))))
                        Next
                    End If
                    l_tx.Commit()
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

End Class
