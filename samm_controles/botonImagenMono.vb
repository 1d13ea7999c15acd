''' <summary>
''' El ImageButton de los formularios tal como lo dibuja este sitio en Mono (web.config lo pone en
''' lugar de cada asp:ImageButton con tagMapping): su texto alternativo dice su acción (por ejemplo
''' "Guardar"), de modo que se ve y se usa aunque no tenga imagen. Click llega con ImageClickEventArgs.
''' </summary>
Public Class botonImagenMono
    Inherits ImageButton

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        If AlternateText = "" Then AlternateText = If(CommandName <> "", CommandName, "Aceptar")
        If ToolTip = "" Then ToolTip = AlternateText
        If CssClass = "" Then CssClass = "btn_imagen"
    End Sub

    ''' <summary>
    ''' La imagen envía el formulario por sí misma, después de la validación del navegador; sin
    ''' esto Mono la envía también por script aunque la validación falle.
    ''' </summary>
    Protected Overrides Function GetPostBackOptions() As PostBackOptions
        Dim l_pbo As PostBackOptions = MyBase.GetPostBackOptions()
        l_pbo.ClientSubmit = False
        Return l_pbo
    End Function

    ''' <summary>
    ''' Sin imagen no se escribe src (un src vacío haría que el navegador pidiera la página
    ''' misma como imagen); el navegador muestra entonces el texto alternativo.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        If ImageUrl <> "" Then
            MyBase.Render(writer)
            Return
        End If
        Using l_sw As New IO.StringWriter()
            Using l_htw As New HtmlTextWriter(l_sw)
                MyBase.Render(l_htw)
            End Using
            writer.Write(l_sw.ToString().Replace(" src=""""", ""))
        End Using
    End Sub

End Class
