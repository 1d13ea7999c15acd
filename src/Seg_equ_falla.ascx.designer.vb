Option Strict On
Option Explicit On


Partial Public Class controles_seg_equ_falla
	
	'''<summary>
	'''ToggleButtonExtender1 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents ToggleButtonExtender1 As Global.AjaxControlToolkit.ToggleButtonExtender
	
	'''<summary>
	'''lbl_estadoFormulario control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_estadoFormulario As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''chb_ayudaCampo control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents chb_ayudaCampo As Global.System.Web.UI.WebControls.CheckBox
	
	'''<summary>
	'''lbl_falla control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_falla As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''txt_falla control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txt_falla As Global.System.Web.UI.WebControls.TextBox
	
	'''<summary>
	'''rfv_falla control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents rfv_falla As Global.System.Web.UI.WebControls.RequiredFieldValidator
	
	'''<summary>
	'''lbl_falla_codigo control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_falla_codigo As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''txt_falla_codigo control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txt_falla_codigo As Global.System.Web.UI.WebControls.TextBox
	
	'''<summary>
	'''lbl_id_fallaPadre control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_id_fallaPadre As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''bus_fallaPadre control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents bus_fallaPadre As Global.samm_controles.controles_busquedaAvanzada
	
	'''<summary>
	'''lbl_procedimiento control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_procedimiento As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''txt_procedimiento control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents txt_procedimiento As Global.samm_controles.controles_general_textoAvanzado
	
	'''<summary>
	'''vlsFormulario control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents vlsFormulario As Global.System.Web.UI.WebControls.ValidationSummary
	
	'''<summary>
	'''lblMensaje control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lblMensaje As Global.System.Web.UI.WebControls.Label
	
	'''<summary>
	'''imbGuardar control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents imbGuardar As Global.System.Web.UI.WebControls.ImageButton
	
	'''<summary>
	'''pan_formulario control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents pan_formulario As Global.System.Web.UI.WebControls.Panel
	
	'''<summary>
	'''hddEstadoFormulario control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hddEstadoFormulario As Global.System.Web.UI.WebControls.HiddenField
	
	'''<summary>
	'''Bocadillo control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents Bocadillo As Global.samm_componentes.controles_general_bocadillo
End Class
