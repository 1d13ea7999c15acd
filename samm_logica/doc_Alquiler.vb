Imports System.Data.Common
Imports capadatos.samm_datos

''' <summary>
''' Reglas de los documentos de alquiler y sus pagos.
''' </summary>
Public NotInheritable Class doc_Alquiler

    Private Sub New()
    End Sub

#Region "Claves de res_mensajes"
    ''' <summary>No hay otros pagos sin facturar del alquiler que absorban la diferencia.</summary>
    Private Const m_str_sinPagosPendientes As String = "sinPagosPendientes"
    ''' <summary>Algún pago pendiente quedaría con valor por cobrar negativo.</summary>
    Private Const m_str_pagoNegativo As String = "pagoNegativo"
#End Region

    ''' <summary>
    ''' El valor por cobrar del pago p_obj_pago cambió de p_dbl_valorPorCobrarAnterior al actual: los demás
    ''' pagos del mismo alquiler aún sin facturar (fecha_factura_ff 1900-01-01) absorben la diferencia en
    ''' partes iguales, así el total del alquiler no cambia. Si ninguno puede absorberla o alguno quedaría
    ''' negativo, el pago vuelve a su valor anterior, los demás no cambian y devuelve la clave de
    ''' res_mensajes que dice por qué; si no, "".
    ''' </summary>
    Public Shared Function f_str_recalcularDetallePagos(ByVal p_obj_pago As equ_pagoAlquiler, ByVal p_dbl_valorPorCobrarAnterior As Double,
                                                        ByVal p_str_empresa As String, ByVal p_str_licencia As String, ByVal p_int_usuario As Integer) As String
        Try
            Dim l_dbl_diferencia As Double = p_obj_pago.a_dbl_valorPorCobrar - p_dbl_valorPorCobrarAnterior
            If l_dbl_diferencia = 0 Then Return ""

            Using l_cnn As DbConnection = tablas.f_cnn_abrir()
                Using l_tx As DbTransaction = l_cnn.BeginTransaction()
                    Dim l_dtt As DataTable = tablas.f_dtt_consultarEnTx("select id, valorPorCobrar, fecha_factura_ff from equ_pagoAlquiler where active=1 and id_documento_alquiler=@p0 and id<>@p1 order by id",
                                                                        l_tx, p_obj_pago.a_int_id_documento_alquiler, p_obj_pago.a_int_id)
                    ' Pagos pendientes: sin fecha de factura
                    Dim l_lst_pendientes As New List(Of DataRow)
                    For Each l_dtr As DataRow In l_dtt.Rows
                        If CDate(entidadBase.f_obj_convertir(GetType(Date), l_dtr("fecha_factura_ff"))).Date = entidadBase.m_dat_sinFecha Then l_lst_pendientes.Add(l_dtr)
                    Next
                    If l_lst_pendientes.Count = 0 Then Return f_str_rechazar(p_obj_pago, p_dbl_valorPorCobrarAnterior, m_str_sinPagosPendientes, l_tx)

                    Dim l_dbl_parte As Double = l_dbl_diferencia / l_lst_pendientes.Count
                    Dim l_lst_nuevos As New List(Of Double)
                    For Each l_dtr As DataRow In l_lst_pendientes
                        Dim l_dbl_nuevo As Double = Math.Round(CDbl(entidadBase.f_obj_convertir(GetType(Double), l_dtr("valorPorCobrar"))) - l_dbl_parte, 10)
                        If l_dbl_nuevo < 0 Then Return f_str_rechazar(p_obj_pago, p_dbl_valorPorCobrarAnterior, m_str_pagoNegativo, l_tx)
                        l_lst_nuevos.Add(l_dbl_nuevo)
                    Next

                    For l_int_i As Integer = 0 To l_lst_pendientes.Count - 1
                        tablas.f_int_ejecutar("update equ_pagoAlquiler set valorPorCobrar=@p0, id_usuario_modifico=@p1, fechaModificacion=@p2 where id=@p3",
                                              l_tx, l_lst_nuevos(l_int_i), p_int_usuario, Now, CInt(entidadBase.f_obj_convertir(GetType(Integer), l_lst_pendientes(l_int_i)("id"))))
                    Next
                    l_tx.Commit()
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' El cambio no se acepta: el pago, ya guardado con el valor nuevo, vuelve al anterior. Devuelve la
    ''' clave de res_mensajes que dice por qué.
    ''' </summary>
    Private Shared Function f_str_rechazar(ByVal p_obj_pago As equ_pagoAlquiler, ByVal p_dbl_valorPorCobrarAnterior As Double,
                                           ByVal p_str_clave As String, ByVal p_tx As DbTransaction) As String
        p_obj_pago.a_dbl_valorPorCobrar = p_dbl_valorPorCobrarAnterior
        tablas.f_int_ejecutar("update equ_pagoAlquiler set valorPorCobrar=@p0 where id=@p1", p_tx, p_dbl_valorPorCobrarAnterior, p_obj_pago.a_int_id)
        p_tx.Commit()
        Return p_str_clave
    End Function

End Class
