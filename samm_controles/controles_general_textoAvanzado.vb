''' <summary>
''' Texto de varias líneas (txt_texto) con ayuda en el bocadillo.
''' </summary>
Public Class controles_general_textoAvanzado
    Inherits controlCompuesto

#Region "Campos"
    Protected txt_texto As TextBox
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El texto escrito.
    ''' </summary>
    Public Property Texto() As String
        Get
            EnsureChildControls()
            Return txt_texto.Text
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            txt_texto.Text = value
        End Set
    End Property

    ''' <summary>
    ''' La clase de estilo del cuadro de texto.
    ''' </summary>
    Public Overrides Property CssClass() As String
        Get
            EnsureChildControls()
            Return txt_texto.CssClass
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            txt_texto.CssClass = value
        End Set
    End Property
#End Region

#Region "Ciclo de vida"
    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        txt_texto = New TextBox With {.ID = "txt_texto", .TextMode = TextBoxMode.MultiLine, .Rows = 4}
        Controls.Add(txt_texto)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        s_ponerBocadillo(txt_texto.Attributes, TextoBocadillo)
    End Sub

    ''' <summary>
    ''' Sin sangría: Mono escribe la del escritor tras el salto de línea con que abre el texto de
    ''' un textarea, y el navegador la tomaría como parte del texto.
    ''' </summary>
    Protected Overrides Sub RenderContents(ByVal writer As HtmlTextWriter)
        Dim l_int_sangria As Integer = writer.Indent
        writer.Indent = 0
        MyBase.RenderContents(writer)
        writer.Indent = l_int_sangria
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
    End Sub
#End Region

End Class
