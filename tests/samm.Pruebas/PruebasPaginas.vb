Imports Xunit
Imports capadatos.samm_datos

''' <summary>
''' The pages every form stands on: the state the base gives by the user's rights, and the page's
''' Nuevo, Buscar and grid.
''' </summary>
Public Class PruebasPaginas
    ''' <summary>
    ''' Some pages need their query string to open. Each page must act the same way for both users.
    ''' </summary>
    Private Shared ReadOnly m_str_paginas As String() = {"/forms/cat/cat_versionEquipo.aspx", "/forms/equ/equ_falla.aspx?f=f",
        "/forms/equ/equ_pagoAlquiler.aspx", "/forms/gas/gas_detalleGasto.aspx", "/forms/doc/doc_documentoComentario.aspx?d=1",
        "/forms/ter/ter_tercero.aspx"}

    Private Shared Function f_str_estado(ByVal p_cli As ClienteWeb) As String
        ' Reads the visible state label's text; gives "" when the label is missing.
        Return Regex.Match(p_cli.a_str_html, "lbl_estadoFormulario""[^>]*>([^<]*)<").Groups(1).Value
    End Function

    <Fact>
    Public Sub s_paginas_abrenEnEdicionOBusquedaSegunDerechos()
        Dim l_cli_admin As New ClienteWeb("admin")
        Dim l_cli_consulta As New ClienteWeb("consulta")
        For Each l_str_pagina As String In m_str_paginas
            l_cli_admin.f_str_abrir(l_str_pagina)
            ' The page path is the failure message, so a failing run names the page.
            Assert.True("Edición" = f_str_estado(l_cli_admin), l_str_pagina)
            Assert.Contains("btn_nuevo", l_cli_admin.a_str_html)
            l_cli_consulta.f_str_abrir(l_str_pagina)
            ' The user without edit rights gets the search state and no Nuevo button.
            Assert.True("Búsqueda" = f_str_estado(l_cli_consulta), l_str_pagina)
            Assert.DoesNotContain("btn_nuevo", l_cli_consulta.a_str_html)
        Next
    End Sub

    <Fact>
    Public Sub s_buscarFilaDeLaGrillaYNuevo()
        Dim l_fal As New equ_falla(1)
        l_fal.a_str_falla = "grilla-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        l_fal.a_int_id_tipoFalla = 1
        Assert.Equal("", l_fal.f_strInsertar("DEMO", "1"))

        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir("/forms/equ/equ_falla.aspx?f=f")
        l_cli.f_str_pulsar("btn_buscar")
        Assert.Equal("Búsqueda", f_str_estado(l_cli))
        l_cli.s_poner("txt_falla", l_fal.a_str_falla)
        l_cli.f_str_pulsarImagen("imbGuardar")
        ' Takes the link to the stored row from the grid. Its href may hold &amp;, so it is
        ' decoded before it is opened.
        Dim l_str_enlace As String = Regex.Match(l_cli.a_str_html, "href=""([^""]*id=" & l_fal.a_int_id & ")""").Groups(1).Value
        Assert.Contains(l_fal.a_str_falla, l_cli.a_str_html)
        ' Counts links whose query has id= after ? or after ; (the end of an encoded &amp;), so
        ' exactly one grid row matched the unique name.
        Assert.Equal(1, Regex.Matches(l_cli.a_str_html, "href=""[^""]*[?;]id=\d+").Count)

        l_cli.f_str_abrir(System.Net.WebUtility.HtmlDecode(l_str_enlace))
        Assert.Equal(l_fal.a_str_falla, l_cli.f_str_valor("txt_falla"))
        ' Nuevo leaves the loaded row and returns an empty form in the edit state.
        l_cli.f_str_pulsar("btn_nuevo")
        Assert.Equal("Edición", f_str_estado(l_cli))
        Assert.Equal("", l_cli.f_str_valor("txt_falla"))
    End Sub

    <Fact>
    Public Sub s_cotizacion_muestraNumeroClienteYSubtipo()
        Dim l_cli As New ClienteWeb()
        l_cli.f_str_abrir("/forms/doc/doc_documento_cotizacion.aspx?id=1")
        Assert.Contains("COT-0001", l_cli.a_str_html)
        ' The page must show the client's name as loaded from ter_tercero row 1.
        Assert.Contains(New ter_tercero(1, -1).a_str_tercero, l_cli.a_str_html)
    End Sub
End Class
