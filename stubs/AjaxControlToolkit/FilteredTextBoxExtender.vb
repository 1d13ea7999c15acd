' Stand-in for the AjaxControlToolkit FilteredTextBoxExtender (the toolkit is not available here):
' lets only digits and the characters of ValidChars be typed in its target text box, through an
' onkeypress script it puts on the target at PreRender.

''' <summary>
''' Filtro de teclas de un cuadro de texto: solo dígitos y los caracteres de ValidChars.
''' </summary>
Public Class FilteredTextBoxExtender
    Inherits Control

#Region "Campos"
    ''' <summary>
    ''' Marca con que empieza el script del filtro, para no ponerlo dos veces sobre el mismo
    ''' onkeypress (los atributos del destino se guardan en su ViewState).
    ''' </summary>
    Private Const c_str_marca As String = "/*ftb*/"
#End Region

#Region "Propiedades"
    ''' <summary>
    ''' El ID del cuadro de texto que filtra.
    ''' </summary>
    Public Property TargetControlID() As String
        Get
            Return If(CStr(ViewState("TargetControlID")), "")
        End Get
        Set(ByVal value As String)
            ViewState("TargetControlID") = value
        End Set
    End Property

    ''' <summary>
    ''' Los caracteres que se dejan escribir además de los dígitos.
    ''' </summary>
    Public Property ValidChars() As String
        Get
            Return If(CStr(ViewState("ValidChars")), "")
        End Get
        Set(ByVal value As String)
            ViewState("ValidChars") = value
        End Set
    End Property
#End Region

#Region "Ciclo de vida"
    ''' <summary>
    ''' Pone el filtro delante del onkeypress que el destino ya tenga.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim l_ctl_destino As WebControl = Nothing
        If NamingContainer IsNot Nothing AndAlso TargetControlID <> "" Then
            l_ctl_destino = TryCast(NamingContainer.FindControl(TargetControlID), WebControl)
        End If
        If l_ctl_destino Is Nothing Then Return

        Dim l_str_actual As String = If(l_ctl_destino.Attributes("onkeypress"), "")
        If l_str_actual.StartsWith(c_str_marca) Then
            Dim l_int_fin As Integer = l_str_actual.IndexOf(c_str_marca, c_str_marca.Length)
            l_str_actual = If(l_int_fin >= 0, l_str_actual.Substring(l_int_fin + c_str_marca.Length), "")
        End If
        Dim l_str_filtro As String = c_str_marca &
            "if(!(function(e,v){var k=(e.charCode!=null)?e.charCode:e.keyCode;if(!k||k<32||e.ctrlKey||e.metaKey||e.altKey)return true;" &
            "var c=String.fromCharCode(k);return '0123456789'.indexOf(c)>=0||v.indexOf(c)>=0;})(event,'" &
            HttpUtility.JavaScriptStringEncode(ValidChars) & "'))return false;" & c_str_marca
        l_ctl_destino.Attributes("onkeypress") = l_str_filtro & l_str_actual
    End Sub
#End Region

End Class
