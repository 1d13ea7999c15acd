''' <summary>
''' El bocadillo de ayuda de los formularios: una tabla oculta con id tbl_bocadillo que
''' s_mostrarBocadillo(event, texto) de js/samm.js llena y muestra junto al campo, ocultar(id)
''' oculta, y ocultar_bocadillo oculta con un clic en otra parte.
''' </summary>
Public Class controles_general_bocadillo
    Inherits UserControl
End Class
