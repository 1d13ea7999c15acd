Imports System.Globalization

''' <summary>
''' Fecha (txt_fecha, dd/MM/yyyy) y hora (txt_hora, HH:mm) con validadores de formato, de campo
''' obligatorio y, si se pide, de rango.
''' </summary>
Public Class controles_general_fechaAvanzada
    Inherits controlCompuesto

#Region "Campos"
    Private Const c_str_formatoFecha As String = "dd/MM/yyyy"
    Private Const c_str_formatoHora As String = "HH:mm"
    ''' <summary>
    ''' Los validadores de formato y de fecha obligatoria no van en el grupo "form" del botón guardar:
    ''' avisan junto al campo cuando cambia, y el formulario decide al guardar qué hacer con una fecha
    ''' que falta.
    ''' </summary>
    Private Const c_str_grupoValidacion As String = ""
    ''' <summary>
    ''' El de rango sí va en el grupo "form": una fecha fuera del rango no se guarda (una vacía lo pasa).
    ''' </summary>
    Private Const c_str_grupoRango As String = "form"

    ''' <summary>
    ''' Valida en el navegador el rango de un CustomValidator cuyo span lleva data-minimo y
    ''' data-maximo (yyyyMMdd).
    ''' </summary>
    Private Const c_str_scriptRango As String =
        "function fechaAvanzada_validarRango(s,a){var m=/^(\d{1,2})\/(\d{1,2})\/(\d{4})$/.exec(a.Value.replace(/^\s+|\s+$/g,''));" &
        "if(!m){a.IsValid=true;return;}var f=parseInt(m[3],10)*10000+parseInt(m[2],10)*100+parseInt(m[1],10);" &
        "a.IsValid=f>=parseInt(s.getAttribute('data-minimo'),10)&&f<=parseInt(s.getAttribute('data-maximo'),10);}"

    Protected txt_fecha As TextBox
    Protected txt_hora As TextBox
    Protected rfv_fecha As RequiredFieldValidator
    Protected rev_fecha As RegularExpressionValidator
    Protected rev_hora As RegularExpressionValidator
    Protected cv_rango As CustomValidator
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' La fecha y hora escritas; Nothing (la fecha vacía) si no hay fecha o no es válida.
    ''' Asignar Nothing o el 1 de enero de 1900 vacía los campos.
    ''' </summary>
    Public Property FechaSeleccionada() As Date
        Get
            EnsureChildControls()
            Dim l_dat_fecha As Date
            If Not Date.TryParseExact(txt_fecha.Text.Trim(), New String() {c_str_formatoFecha, "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dat_fecha) Then
                Return Nothing
            End If
            Dim l_dat_hora As Date
            If Date.TryParseExact(txt_hora.Text.Trim(), New String() {c_str_formatoHora, "H:mm"}, CultureInfo.InvariantCulture, DateTimeStyles.None, l_dat_hora) Then
                l_dat_fecha = l_dat_fecha.Add(l_dat_hora.TimeOfDay)
            End If
            Return l_dat_fecha
        End Get
        Set(ByVal value As Date)
            EnsureChildControls()
            If value = Nothing OrElse value.Date = New Date(1900, 1, 1) Then
                txt_fecha.Text = ""
                txt_hora.Text = ""
            Else
                txt_fecha.Text = value.ToString(c_str_formatoFecha, CultureInfo.InvariantCulture)
                txt_hora.Text = If(value.TimeOfDay = TimeSpan.Zero, "", value.ToString(c_str_formatoHora, CultureInfo.InvariantCulture))
            End If
        End Set
    End Property

    ''' <summary>
    ''' El texto de la fecha; "" si está vacía.
    ''' </summary>
    Public ReadOnly Property Texto() As String
        Get
            EnsureChildControls()
            Return txt_fecha.Text.Trim()
        End Get
    End Property

    ''' <summary>
    ''' Si la fecha es obligatoria.
    ''' </summary>
    Public Property a_bln_obligatorio() As Boolean
        Get
            EnsureChildControls()
            Return rfv_fecha.Enabled
        End Get
        Set(ByVal value As Boolean)
            EnsureChildControls()
            rfv_fecha.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Si la fecha debe estar entre m_dat_valorMinimo y m_dat_valorMaximo.
    ''' </summary>
    Public Property a_bol_validarRango() As Boolean
        Get
            Return CBool(If(ViewState("a_bol_validarRango"), False))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_validarRango") = value
        End Set
    End Property

    ''' <summary>
    ''' La fecha mínima del rango (sin hora).
    ''' </summary>
    Public Property m_dat_valorMinimo() As Date
        Get
            Return CDate(If(ViewState("m_dat_valorMinimo"), Date.MinValue))
        End Get
        Set(ByVal value As Date)
            ViewState("m_dat_valorMinimo") = value
        End Set
    End Property

    ''' <summary>
    ''' La fecha máxima del rango (sin hora).
    ''' </summary>
    Public Property m_dat_valorMaximo() As Date
        Get
            Return CDate(If(ViewState("m_dat_valorMaximo"), Date.MaxValue))
        End Get
        Set(ByVal value As Date)
            ViewState("m_dat_valorMaximo") = value
        End Set
    End Property

    ''' <summary>
    ''' El mensaje del validador de rango.
    ''' </summary>
    Public Property a_str_mensaje() As String
        Get
            EnsureChildControls()
            Return cv_rango.ErrorMessage
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            cv_rango.ErrorMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Si el usuario no puede cambiar la fecha.
    ''' </summary>
    Public Property a_bol_deshabilitar() As Boolean
        Get
            Return CBool(If(ViewState("a_bol_deshabilitar"), False))
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_deshabilitar") = value
        End Set
    End Property

    ''' <summary>
    ''' La clase de estilo de txt_fecha.
    ''' </summary>
    Public Overrides Property CssClass() As String
        Get
            EnsureChildControls()
            Return txt_fecha.CssClass
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            txt_fecha.CssClass = value
        End Set
    End Property

    ''' <summary>
    ''' La clase de estilo de txt_hora.
    ''' </summary>
    Public Property CssClassHora() As String
        Get
            EnsureChildControls()
            Return txt_hora.CssClass
        End Get
        Set(ByVal value As String)
            EnsureChildControls()
            txt_hora.CssClass = value
        End Set
    End Property
#End Region

#Region "Ciclo de vida"
    Protected Overrides Sub CreateChildControls()
        Controls.Clear()
        txt_fecha = New TextBox With {.ID = "txt_fecha", .MaxLength = 10, .Columns = 10, .CssClass = "txt_fecha", .ToolTip = "dd/mm/aaaa"}
        txt_hora = New TextBox With {.ID = "txt_hora", .MaxLength = 5, .Columns = 5, .CssClass = "txt_hora", .ToolTip = "hh:mm"}
        rfv_fecha = New RequiredFieldValidator With {.ID = "rfv_fecha", .ControlToValidate = "txt_fecha", .Display = ValidatorDisplay.Dynamic,
            .Text = "*", .ErrorMessage = "Debe escribir la fecha.", .ValidationGroup = c_str_grupoValidacion, .CssClass = "validador", .Enabled = False}
        rev_fecha = New RegularExpressionValidator With {.ID = "rev_fecha", .ControlToValidate = "txt_fecha", .Display = ValidatorDisplay.Dynamic,
            .Text = "*", .ErrorMessage = "La fecha debe tener la forma dd/mm/aaaa.", .ValidationGroup = c_str_grupoValidacion, .CssClass = "validador",
            .ValidationExpression = "^\s*(0?[1-9]|[12][0-9]|3[01])/(0?[1-9]|1[0-2])/\d{4}\s*$"}
        rev_hora = New RegularExpressionValidator With {.ID = "rev_hora", .ControlToValidate = "txt_hora", .Display = ValidatorDisplay.Dynamic,
            .Text = "*", .ErrorMessage = "La hora debe tener la forma hh:mm.", .ValidationGroup = c_str_grupoValidacion, .CssClass = "validador",
            .ValidationExpression = "^\s*([01]?[0-9]|2[0-3]):[0-5][0-9]\s*$"}
        cv_rango = New CustomValidator With {.ID = "cv_rango", .ControlToValidate = "txt_fecha", .Display = ValidatorDisplay.Dynamic,
            .ErrorMessage = "La fecha está fuera del rango permitido.", .ValidationGroup = c_str_grupoRango, .CssClass = "validador",
            .ClientValidationFunction = "fechaAvanzada_validarRango", .Enabled = False}
        AddHandler cv_rango.ServerValidate, AddressOf s_cv_rango_ServerValidate
        Controls.Add(txt_fecha)
        Controls.Add(txt_hora)
        Controls.Add(rfv_fecha)
        Controls.Add(rev_fecha)
        Controls.Add(rev_hora)
        Controls.Add(cv_rango)
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        txt_fecha.Enabled = Not a_bol_deshabilitar
        txt_hora.Enabled = Not a_bol_deshabilitar
        s_ponerBocadillo(txt_fecha.Attributes, TextoBocadillo)
        s_ponerBocadillo(txt_hora.Attributes, TextoBocadillo)
        cv_rango.Enabled = a_bol_validarRango
        cv_rango.Attributes("data-minimo") = m_dat_valorMinimo.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        cv_rango.Attributes("data-maximo") = m_dat_valorMaximo.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        If a_bol_validarRango Then
            ScriptManager.RegisterClientScriptBlock(Me, GetType(controles_general_fechaAvanzada), "samm_fechaAvanzada", c_str_scriptRango, True)
        End If
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
        writer.AddAttribute(HtmlTextWriterAttribute.Class, "fechaAvanzada")
    End Sub
#End Region

#Region "Validación"
    ''' <summary>
    ''' La fecha (sin hora) debe estar entre m_dat_valorMinimo y m_dat_valorMaximo.
    ''' </summary>
    Private Sub s_cv_rango_ServerValidate(ByVal source As Object, ByVal args As ServerValidateEventArgs)
        Dim l_dat_fecha As Date = FechaSeleccionada
        If l_dat_fecha = Nothing Then
            args.IsValid = True
            Return
        End If
        args.IsValid = l_dat_fecha.Date >= m_dat_valorMinimo.Date AndAlso l_dat_fecha.Date <= m_dat_valorMaximo.Date
    End Sub
#End Region

End Class
